<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ImpresionEtiquetaEnvioPDF" %>
<html>
<head><title>Etiqueta de envío</title></head>
<body>
<form id="form1" runat="server">

</form>
</body>
</html>
