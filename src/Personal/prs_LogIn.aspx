<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_LogIn" %>
<html>
<head><title>prs_LogIn</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtUser" runat="server" />
    <asp:TextBox id="txtPassword" runat="server" TextMode="Password" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <asp:Label id="lblMsg" runat="server" />
    <asp:Label id="lblMsg2" runat="server" />
    <asp:TextBox id="txtUsrRa" runat="server" />
    <asp:TextBox id="txtPwdRa" runat="server" TextMode="Password" />
    <input type="submit" value="cmdAceptarRA" id="cmdAceptarRA" runat="server" />
    <asp:Label id="lblErrorRa" runat="server" />
    <asp:Label id="lblCompania" runat="server" />
    <asp:DropDownList id="ddlCompania" runat="server" />
    <asp:Label id="lblPassword" runat="server" />
    <asp:TextBox id="txtNewPassword1" runat="server" TextMode="Password" />
    <asp:TextBox id="txtNewPassword2" runat="server" TextMode="Password" />
    <asp:Label id="lblNewPassword1" runat="server" />
    <asp:Label id="lblNewPassword2" runat="server" />
    <asp:DropDownList id="ddlPerfil" runat="server" />
    <asp:Label id="lblPerfil" runat="server" />
</form>
</body>
</html>
