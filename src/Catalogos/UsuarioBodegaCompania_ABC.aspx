<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UsuarioBodegaCompania_ABC" %>
<html>
<head><title>Usuario Bodega Compañía</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" /> <asp:TextBox id="txtNombreUsuario" runat="server" />
    <input type="button" value="..." id="cmdUsuario" runat="server" onclick="window.open('comm_Usuario.aspx')" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" />
    <input type="button" value="..." id="cmdCompania" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Compania')" />
    Es Supervisor <asp:DropDownList id="ddlEsSupervisor" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='UsuarioBodegaCompania.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='UsuarioBodegaCompania.aspx'" />
</form>
</body>
</html>
