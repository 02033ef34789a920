<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_ReimpresionContenedor" %>
<html>
<head><title>Reimpresión de etiquetas de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    Número etiquetas <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDContenedor" HeaderText="IDContenedor" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkSel" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
