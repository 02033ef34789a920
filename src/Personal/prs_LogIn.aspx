<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_LogIn" %>
<html>
<head><title>Entrada al sistema</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:TextBox id="txtUser" runat="server" />
    Contraseña <asp:TextBox id="txtPassword" runat="server" TextMode="Password" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:Label id="lblMsg" runat="server" />
    <asp:Label id="lblMsg2" runat="server" />
    Usuario <asp:TextBox id="txtUsrRa" runat="server" />
    Contraseña <asp:TextBox id="txtPwdRa" runat="server" TextMode="Password" />
    <input type="submit" value="Aceptar" id="cmdAceptarRA" runat="server" />
    <asp:Label id="lblErrorRa" runat="server" />
    <asp:Label id="lblCompania" runat="server" Text="Compañía" />
    <asp:DropDownList id="ddlCompania" runat="server" />
    <asp:Label id="lblPassword" runat="server" Text="Cambio de contraseña" />
    <asp:Label id="lblNewPassword1" runat="server" Text="Nueva contraseña" />
    <asp:TextBox id="txtNewPassword1" runat="server" TextMode="Password" />
    <asp:Label id="lblNewPassword2" runat="server" Text="Confirmar contraseña" />
    <asp:TextBox id="txtNewPassword2" runat="server" TextMode="Password" />
    <asp:Label id="lblPerfil" runat="server" Text="Perfil" />
    <asp:DropDownList id="ddlPerfil" runat="server" />
</form>
</body>
</html>
