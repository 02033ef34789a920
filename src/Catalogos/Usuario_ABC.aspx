<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Usuario_ABC" %>
<html>
<head><title>Usuario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    Estado <asp:TextBox id="txtIDEstadoUsuario" runat="server" /> <asp:TextBox id="txtNombreEstado" runat="server" />
    <input type="button" value="..." id="cmdEstado" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=EstadoUsuario')" />
    <asp:TextBox id="txtIDEdoUsuario" runat="server" style="display:none" />
    Tipo <asp:TextBox id="txtIDTipoUsuario" runat="server" /> <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="..." id="cmdTipo" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=TipoUsuario')" />
    Fecha Caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <input type="button" value="Fecha Caducidad" id="cmdFechaCaducidad" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Apellido Paterno <asp:TextBox id="txtApellidoPaterno" runat="server" />
    Apellido Materno <asp:TextBox id="txtApellidoMaterno" runat="server" />
    Sexo <asp:DropDownList id="ddlSexo" runat="server" />
    Fecha Nacimiento <asp:TextBox id="txtFechaNacimiento" runat="server" />
    <input type="button" value="Fecha Nacimiento" id="cmdFechaNacimiento" runat="server" />
    RFC <asp:TextBox id="txtRFC" runat="server" />
    CURP <asp:TextBox id="txtCURP" runat="server" />
    Correo Electrónico <asp:TextBox id="txtCorreoElectronico" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    <asp:CheckBox id="chkUsuarioBodegaCompania" runat="server" Text="Usuario Bodega Compañía" AutoPostBack="True" Enabled="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Usuario.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Usuario.aspx'" />
</form>
</body>
</html>
