<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX._default" %>
<html>
<head><title>_default</title></head>
<body>
<form id="Form1" runat="server">

</form>
</body>
</html>
