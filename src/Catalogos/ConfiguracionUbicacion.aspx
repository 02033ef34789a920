<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionUbicacion" %>
<html>
<head><title>Configuración de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacion_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&IDTipoContenedor=0&IDEstadoArmado=0&IDEstadoCalidad=0&IDUsoUbicacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkConfiguracion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "ConfiguracionUbicacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoIngreso=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDEstadoArmado=" + DataBinder.Eval(Container.DataItem, "IDEstadoArmado") + "&IDEstadoCalidad=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidad") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="IDEstadoArmado" HeaderText="IDEstadoArmado" SortExpression="IDEstadoArmado" />
            <asp:BoundColumn DataField="NombreEstadoArmado" HeaderText="NombreEstadoArmado" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="IDUsoUbicacion" HeaderText="IDUsoUbicacion" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreUsoUbicacion" HeaderText="NombreUsoUbicacion" />
            <asp:BoundColumn DataField="IDTipoRangoUbicacion" HeaderText="IDTipoRangoUbicacion" />
            <asp:BoundColumn DataField="NombreTipoRangoUbicacion" HeaderText="NombreTipoRangoUbicacion" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "ConfiguracionUbicacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoIngreso=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDEstadoArmado=" + DataBinder.Eval(Container.DataItem, "IDEstadoArmado") + "&IDEstadoCalidad=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidad") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
