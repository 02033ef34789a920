<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UnidadTransporte" %>
<html>
<head><title>Unidades de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDUnidadTransporte" SortExpression="IDUnidadTransporte">
                <ItemTemplate><asp:HyperLink id="lnkIDUnidadTransporte" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUnidadTransporte") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/UnidadTransporte_ABC.aspx?IDUnidadTransporte=" + DataBinder.Eval(Container.DataItem, "IDUnidadTransporte") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoTransporte" HeaderText="IDTipoTransporte" SortExpression="IDTipoTransporte" />
            <asp:BoundColumn DataField="NombreTipoTransporte" HeaderText="NombreTipoTransporte" />
            <asp:BoundColumn DataField="IDEstadoUnidadTransporte" HeaderText="IDEstadoUnidadTransporte" SortExpression="IDEstadoUnidadTransporte" />
            <asp:BoundColumn DataField="NombreEstadoUniTrans" HeaderText="NombreEstadoUniTrans" />
            <asp:BoundColumn DataField="IDLineaTransporte" HeaderText="IDLineaTransporte" SortExpression="IDLineaTransporte" />
            <asp:BoundColumn DataField="NombreLineaTransporte" HeaderText="NombreLineaTransporte" />
            <asp:BoundColumn DataField="IDClaseUnidadTransporte" HeaderText="IDClaseUnidadTransporte" />
            <asp:BoundColumn DataField="NombreClaseUniTrans" HeaderText="NombreClaseUniTrans" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="NumeroEconomico" HeaderText="NumeroEconomico" />
            <asp:BoundColumn DataField="Propietario" HeaderText="Propietario" />
            <asp:BoundColumn DataField="Refrigerador" HeaderText="Refrigerador" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Catalogos/UnidadTransporte_ABC.aspx?IDUnidadTransporte=" + DataBinder.Eval(Container.DataItem, "IDUnidadTransporte") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadTransporte_ABC.aspx?IDUnidadTransporte=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
