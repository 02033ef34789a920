<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionBodegaCompania" %>
<html>
<head><title>Configuración de bodega compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodegaCompania_ABC.aspx?IDBodega=0&IDCompania=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:TemplateColumn HeaderText="NombreBodega" SortExpression="NombreBodega">
                <ItemTemplate><asp:HyperLink id="lnkNombreBodega" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "NombreBodega") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionBodegaCompania_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:BoundColumn DataField="IDSurtidoSeleccion" HeaderText="IDSurtidoSeleccion" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="InventarioInicialAUnConteo" HeaderText="InventarioInicialAUnConteo" />
            <asp:BoundColumn DataField="CancelarDoctoEnCierreEmbarque" HeaderText="CancelarDoctoEnCierreEmbarque" />
            <asp:BoundColumn DataField="DiasVigenciaDocumento" HeaderText="DiasVigenciaDocumento" SortExpression="DiasVigenciaDocumento" />
            <asp:BoundColumn DataField="AplicaModuloCitas" HeaderText="AplicaModuloCitas" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
            <asp:BoundColumn DataField="SurteCjPzaDeAlmacenGral" HeaderText="SurteCjPzaDeAlmacenGral" />
            <asp:BoundColumn DataField="CancelaDocumentosVencidos" HeaderText="CancelaDocumentosVencidos" />
            <asp:BoundColumn DataField="Empaque" HeaderText="Empaque" />
            <asp:BoundColumn DataField="IDEtiquetaEmpaque" HeaderText="IDEtiquetaEmpaque" />
            <asp:BoundColumn DataField="GeneraDoctoAlternativoSal" HeaderText="GeneraDoctoAlternativoSal" />
            <asp:BoundColumn DataField="CambiaUbicacionTarea" HeaderText="CambiaUbicacionTarea" />
            <asp:BoundColumn DataField="LoteAsignaExistencia" HeaderText="LoteAsignaExistencia" />
            <asp:BoundColumn DataField="EstadoCalidadAsignaExistencia" HeaderText="EstadoCalidadAsignaExistencia" />
            <asp:BoundColumn DataField="IDEtiquetaEmpaqueReimpresion" HeaderText="IDEtiquetaEmpaqueReimpresion" />
            <asp:BoundColumn DataField="CapacidadUbicacion" HeaderText="CapacidadUbicacion" />
            <asp:BoundColumn DataField="DevolucionMultipleDestino" HeaderText="DevolucionMultipleDestino" />
            <asp:BoundColumn DataField="ProductoConversionTipoIngreso" HeaderText="ProductoConversionTipoIngreso" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
