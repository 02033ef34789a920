<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_VerificaConjunto" %>
<html>
<head><title>Verificación de pallet</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblVerificacion" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Documento <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" AutoPostBack="True" />
    Producto <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Pallets por verificar <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    Pallets verificados <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <input type="submit" value="Libera andén" id="cmdLiberaAnden" runat="server" />
    <input type="submit" value="Cancela" id="cmdCancela" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:TextBox id="txtConfirma" runat="server" style="display:none" />
</form>
</body>
</html>
