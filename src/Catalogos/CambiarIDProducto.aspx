<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CambiarIDProducto" %>
<html>
<head><title>Cambiar ID de producto</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Archivo CSV <input type="file" id="File1" runat="server" />
    <asp:Button id="cmdEjecuta" runat="server" Text="Ejecutar" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
