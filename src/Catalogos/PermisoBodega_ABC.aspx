<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PermisoBodega_ABC" %>
<html>
<head><title>Permiso de bodega</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" /> <asp:TextBox id="txtNombreUsuario" runat="server" />
    <input type="button" value="..." id="cmdUsuario" runat="server" onclick="window.open('comm_Usuario.aspx')" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" AutoPostBack="True" /> <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    Impresora <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <input type="submit" value="Actualiza Impresora" id="cmdActualizaImpresora" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='PermisoBodega.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='PermisoBodega.aspx'" />
</form>
</body>
</html>
