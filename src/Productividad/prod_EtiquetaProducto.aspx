<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_EtiquetaProducto" %>
<html>
<head><title>Etiquetas de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'TipoProducto')" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <input type="button" value="División" id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'DivisionProducto')" />
    <asp:TextBox id="txtNombreDivision" runat="server" ReadOnly="True" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <input type="button" value="Grupo" id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'GrupoProducto')" />
    <asp:TextBox id="txtNombreGrupo" runat="server" ReadOnly="True" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <input type="button" value="Familia" id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'FamiliaProducto')" />
    <asp:TextBox id="txtNombreFamilia" runat="server" ReadOnly="True" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <input type="button" value="Línea" id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'LineaVenta')" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:TemplateColumn HeaderText="Etiquetas">
                <ItemTemplate> <asp:TextBox id="txtGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
