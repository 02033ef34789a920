<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_VerificaConjunto" %>
<html>
<head><title>ent_VerificaConjunto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblVerificacion" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <input type="submit" value="cmdLiberaAnden" id="cmdLiberaAnden" runat="server" />
    <input type="submit" value="cmdCancela" id="cmdCancela" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtConfirma" runat="server" />
</form>
</body>
</html>
