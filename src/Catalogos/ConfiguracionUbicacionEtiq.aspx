<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionUbicacionEtiq" %>
<html>
<head><title>Configuración de etiquetas de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq_ABC.aspx?IDBodega=0&IDUsoUbicacion=0&IDTipoUbicacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkConfiguracion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "ConfiguracionUbicacionEtiq_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUsoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUsoUbicacion") + "&IDTipoUbicacion=" + DataBinder.Eval(Container.DataItem, "IDTipoUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDUsoUbicacion" HeaderText="IDUsoUbicacion" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreUsoUbicacion" HeaderText="NombreUsoUbicacion" />
            <asp:BoundColumn DataField="IDTipoUbicacion" HeaderText="IDTipoUbicacion" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreTipoUbicacion" HeaderText="NombreTipoUbicacion" />
            <asp:BoundColumn DataField="IDEtiqueta" HeaderText="IDEtiqueta" SortExpression="IDEtiqueta" />
            <asp:BoundColumn DataField="NombreEtiqueta" HeaderText="NombreEtiqueta" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
