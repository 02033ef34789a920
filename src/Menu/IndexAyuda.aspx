<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.IndexAyuda" %>
<html>
<head><title>Menú gráfico</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:HyperLink id="hlModulo1" runat="server" />
    <asp:ImageButton id="ImgModulo1" runat="server" />
    <asp:Label id="lblModulo1" runat="server" />
    <asp:ImageButton id="ImgModulo2" runat="server" />
    <asp:HyperLink id="hlModulo2" runat="server" />
    <asp:Label id="lblModulo2" runat="server" />
    <asp:ImageButton id="ImgModulo3" runat="server" />
    <asp:HyperLink id="hlModulo3" runat="server" />
    <asp:Label id="lblModulo3" runat="server" />
    <asp:ImageButton id="ImgModulo4" runat="server" />
    <asp:HyperLink id="hlModulo4" runat="server" />
    <asp:Label id="lblModulo4" runat="server" />
    <asp:ImageButton id="ImgModulo5" runat="server" />
    <asp:HyperLink id="hlModulo5" runat="server" />
    <asp:Label id="lblModulo5" runat="server" />
    <asp:ImageButton id="ImgModulo6" runat="server" />
    <asp:HyperLink id="hlModulo6" runat="server" />
    <asp:Label id="lblModulo6" runat="server" />
    <asp:ImageButton id="ImgModulo7" runat="server" />
    <asp:HyperLink id="hlModulo7" runat="server" />
    <asp:Label id="lblModulo7" runat="server" />
    <asp:ImageButton id="ImgModulo8" runat="server" />
    <asp:HyperLink id="hlModulo8" runat="server" />
    <asp:Label id="lblModulo8" runat="server" />
    <asp:HyperLink id="hlModulo9" runat="server" />
    <asp:Label id="lblModulo9" runat="server" />
    <asp:ImageButton id="ImgModulo9" runat="server" />
    <asp:ImageButton id="ImgModulo0" runat="server" />
    <asp:HyperLink id="hlModulo0" runat="server" />
    <asp:Label id="lblModulo0" runat="server" />
    <asp:TextBox id="txtIDModulo0" runat="server" />
    <asp:TextBox id="txtIDSistema0" runat="server" />
    <asp:TextBox id="txtIDSistema1" runat="server" />
    <asp:TextBox id="txtIDModulo1" runat="server" />
    <asp:TextBox id="txtIDSistema2" runat="server" />
    <asp:TextBox id="txtIDSistema3" runat="server" />
    <asp:TextBox id="txtIDSistema4" runat="server" />
    <asp:TextBox id="txtIDSistema5" runat="server" />
    <asp:TextBox id="txtIDSistema6" runat="server" />
    <asp:TextBox id="txtIDSistema7" runat="server" />
    <asp:TextBox id="txtIDSistema8" runat="server" />
    <asp:TextBox id="txtIDSistema9" runat="server" />
    <asp:TextBox id="txtIDModulo2" runat="server" />
    <asp:TextBox id="txtIDModulo3" runat="server" />
    <asp:TextBox id="txtIDModulo4" runat="server" />
    <asp:TextBox id="txtIDModulo5" runat="server" />
    <asp:TextBox id="txtIDModulo6" runat="server" />
    <asp:TextBox id="txtIDModulo7" runat="server" />
    <asp:TextBox id="txtIDModulo8" runat="server" />
    <asp:TextBox id="txtIDModulo9" runat="server" />
</form>
</body>
</html>
