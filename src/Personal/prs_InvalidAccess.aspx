<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_InvalidAccess" %>
<html>
<head><title>Acceso no válido</title></head>
<body>
<form id="Form1" runat="server">

</form>
</body>
</html>
