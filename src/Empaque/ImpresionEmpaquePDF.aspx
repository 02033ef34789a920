<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ImpresionEmpaquePDF" %>
<html>
<head><title>Lista de empaque</title></head>
<body>
<form id="form1" runat="server">

</form>
</body>
</html>
