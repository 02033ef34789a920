<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionProductoIngreso" %>
<html>
<head><title>Configuración de ingreso de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionProductoIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionProductoIngreso_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="IDNivelImpresion" HeaderText="IDNivelImpresion" />
            <asp:BoundColumn DataField="NombreNivelImpresion" HeaderText="NombreNivelImpresion" />
            <asp:BoundColumn DataField="IDCondicionIngreso" HeaderText="IDCondicionIngreso" />
            <asp:BoundColumn DataField="NombreCondicionIngreso" HeaderText="NombreCondicionIngreso" />
            <asp:BoundColumn DataField="IDEtiqueta" HeaderText="IDEtiqueta" />
            <asp:BoundColumn DataField="NombreEtiqueta" HeaderText="NombreEtiqueta" />
            <asp:BoundColumn DataField="AplicaModuloCitas" HeaderText="AplicaModuloCitas" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
            <asp:BoundColumn DataField="PorcentajeReciboAdicional" HeaderText="PorcentajeReciboAdicional" />
            <asp:BoundColumn DataField="SolicitaEstadoCalidad" HeaderText="SolicitaEstadoCalidad" />
            <asp:BoundColumn DataField="SolicitaTipoContenedor" HeaderText="SolicitaTipoContenedor" />
            <asp:BoundColumn DataField="SolicitaArmado" HeaderText="SolicitaArmado" />
            <asp:BoundColumn DataField="SolicitaLoteFabricante" HeaderText="SolicitaLoteFabricante" />
            <asp:BoundColumn DataField="SolicitaLoteProveedor" HeaderText="SolicitaLoteProveedor" />
            <asp:BoundColumn DataField="SolicitaFechaCaducidad" HeaderText="SolicitaFechaCaducidad" />
            <asp:BoundColumn DataField="VerificacionAutomatica" HeaderText="VerificacionAutomatica" />
            <asp:BoundColumn DataField="UbicacionAutomatica" HeaderText="UbicacionAutomatica" />
            <asp:BoundColumn DataField="DiasCaducidad" HeaderText="DiasCaducidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
