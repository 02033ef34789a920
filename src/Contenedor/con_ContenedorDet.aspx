<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_ContenedorDet" %>
<html>
<head><title>Lotes del contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Textbox1 <asp:TextBox id="Textbox1" runat="server" />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Documento ingreso <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Conjunto <asp:TextBox id="txtIDConjunto" runat="server" />
    Url <asp:TextBox id="txtUrl" runat="server" />
    U r l origen <asp:TextBox id="txtURLOrigen" runat="server" />
    Nombre forma <asp:TextBox id="txtNombreForma" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" PageSize="10">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate><asp:HyperLink id="lnkConjunto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Contenedor/con_ConjuntoDet.aspx?IDConjunto=" + DataBinder.Eval(Container.DataItem, "IDConjunto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" SortExpression="LoteInterno" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
