<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Nave_ABC" %>
<html>
<head><title>Nave</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    Nombre de bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Nave.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Nave.aspx'" />
</form>
</body>
</html>
