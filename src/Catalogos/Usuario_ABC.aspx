<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Usuario_ABC" %>
<html>
<head><title>Usuario_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtNombre" runat="server" />
    <asp:TextBox id="txtCorreoElectronico" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDUsuario" runat="server" />
    <asp:TextBox id="txtIDEstadoUsuario" runat="server" />
    <asp:TextBox id="txtApellidoPaterno" runat="server" />
    <asp:TextBox id="txtIDTipoUsuario" runat="server" />
    <asp:TextBox id="txtNombreEstado" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <asp:TextBox id="txtCURP" runat="server" />
    <asp:TextBox id="txtApellidoMaterno" runat="server" />
    <asp:TextBox id="txtFechaNacimiento" runat="server" />
    <asp:TextBox id="txtRFC" runat="server" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <input type="submit" value="cmdFechaCaducidad" id="cmdFechaCaducidad" runat="server" />
    <input type="submit" value="cmdFechaNacimiento" id="cmdFechaNacimiento" runat="server" />
    <asp:DropDownList id="ddlSexo" runat="server" />
    <input type="submit" value="cmdEstado" id="cmdEstado" runat="server" />
    <input type="submit" value="cmdTipo" id="cmdTipo" runat="server" />
    <asp:TextBox id="txtIDEdoUsuario" runat="server" />
    <asp:CheckBox id="chkUsuarioBodegaCompania" runat="server" AutoPostBack="True" />
</form>
</body>
</html>
