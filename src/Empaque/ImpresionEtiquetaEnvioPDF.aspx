<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ImpresionEtiquetaEnvioPDF" %>
<html>
<head><title>ImpresionEtiquetaEnvioPDF</title></head>
<body>
<form id="form1" runat="server">

</form>
</body>
</html>
