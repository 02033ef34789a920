<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_trans_Embarque" %>
<html>
<head><title>Embarques</title></head>
<body>
<form id="Form1" runat="server">
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgArmadoEmbarque" runat="server" />
    <asp:ImageButton id="ImgLiberacionPresurtido" runat="server" />
    <asp:ImageButton id="ImgLiberacionSurtido" runat="server" />
    <asp:ImageButton id="ImgCierreEmbarque" runat="server" AlternateText="Cierre de embarques" />
</form>
</body>
</html>
