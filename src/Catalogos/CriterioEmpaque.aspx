<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioEmpaque" %>
<html>
<head><title>Criterios de empaque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioEmpaque_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoEmpaque=0&IDProducto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTipoEmpaque" HeaderText="IDTipoEmpaque" SortExpression="IDTipoEmpaque" />
            <asp:BoundColumn DataField="NombreTipoEmpaque" HeaderText="NombreTipoEmpaque" SortExpression="NombreTipoEmpaque" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkCriterio" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CriterioEmpaque_ABC.aspx?IDTipoEmpaque=" + DataBinder.Eval(Container.DataItem, "IDTipoEmpaque") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="MezclarProducto" HeaderText="MezclarProducto" SortExpression="MezclarProducto" />
            <asp:BoundColumn DataField="MezclarLote" HeaderText="MezclarLote" SortExpression="MezclarLote" />
            <asp:BoundColumn DataField="MezclarEstadoCalidad" HeaderText="MezclarEstadoCalidad" SortExpression="MezclarEstadoCalidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
