<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionContenedorUbica" %>
<html>
<head><title>Configuración de contenedor por uso de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionContenedorUbicaUbica_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0&IDUsoUbicacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkConfiguracion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "ConfiguracionContenedorUbicaUbica_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="IDUsoUbicacion" HeaderText="IDUsoUbicacion" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreUsoUbicacion" HeaderText="NombreUsoUbicacion" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "ConfiguracionContenedorUbicaUbica_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
