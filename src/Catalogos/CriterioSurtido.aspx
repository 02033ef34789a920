<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioSurtido" %>
<html>
<head><title>Criterios de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=0&IDProducto=0&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink id="lnkIDProducto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CriterioSurtido_ABC.aspx?IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProducto=" + DataBinder.Eval(Container.DataItem, "IDProducto") + "&Url=/LORSANIX/Catalogos/CriterioSurtido.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="AplicaTipoContenedor" HeaderText="AplicaTipoContenedor" SortExpression="AplicaTipoContenedor" />
            <asp:BoundColumn DataField="AplicaEstadoCalidad" HeaderText="AplicaEstadoCalidad" SortExpression="AplicaEstadoCalidad" />
            <asp:BoundColumn DataField="AplicaLote" HeaderText="AplicaLote" SortExpression="AplicaLote" />
            <asp:BoundColumn DataField="AplicaArmado" HeaderText="AplicaArmado" SortExpression="AplicaArmado" />
            <asp:BoundColumn DataField="AplicaCaducidad" HeaderText="AplicaCaducidad" SortExpression="AplicaCaducidad" />
            <asp:BoundColumn DataField="DiasCaducidad" HeaderText="DiasCaducidad" SortExpression="DiasCaducidad" />
            <asp:BoundColumn DataField="GeneraMovPiezas" HeaderText="GeneraMovPiezas" SortExpression="GeneraMovPiezas" />
            <asp:BoundColumn DataField="PorcentajeCancelacion" HeaderText="PorcentajeCancelacion" SortExpression="PorcentajeCancelacion" />
            <asp:BoundColumn DataField="PorcentajeSurtidoAdicional" HeaderText="PorcentajeSurtidoAdicional" SortExpression="PorcentajeSurtidoAdicional" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
