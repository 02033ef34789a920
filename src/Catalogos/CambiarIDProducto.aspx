<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CambiarIDProducto" %>
<html>
<head><title>CambiarIDProducto</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
    <input type="file" id="File1" runat="server" />
    <asp:Button id="cmdEjecuta" runat="server" Text="Ejecutar" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
