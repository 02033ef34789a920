<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioAlmacenaje" %>
<html>
<head><title>Criterios de almacenaje</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx?IDBodega=0&IDCompania=0&IDUsoUbicacion=0&IDTipoUbicacion=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioAlmacenaje.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDUsoUbicacion" HeaderText="IDUsoUbicacion" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreUsoUbicacion" HeaderText="NombreUsoUbicacion" />
            <asp:BoundColumn DataField="IDTipoUbicacion" HeaderText="IDTipoUbicacion" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreTipoUbicacion" HeaderText="NombreTipoUbicacion" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CriterioAlmacenaje_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") + "&IDTipoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDTipoUbicacion") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") + "&Url=/LORSANIX/Catalogos/CriterioAlmacenaje.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="MezclarProducto" HeaderText="MezclarProducto" SortExpression="MezclarProducto" />
            <asp:BoundColumn DataField="MezclarLote" HeaderText="MezclarLote" SortExpression="MezclarLote" />
            <asp:BoundColumn DataField="MezclarArmado" HeaderText="MezclarArmado" SortExpression="MezclarArmado" />
            <asp:BoundColumn DataField="MezclarCaducidad" HeaderText="MezclarCaducidad" SortExpression="MezclarCaducidad" />
            <asp:BoundColumn DataField="MezclarEstadoCalidad" HeaderText="MezclarEstadoCalidad" SortExpression="MezclarEstadoCalidad" />
            <asp:BoundColumn DataField="MezclarTipoContenedor" HeaderText="MezclarTipoContenedor" SortExpression="MezclarTipoContenedor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
