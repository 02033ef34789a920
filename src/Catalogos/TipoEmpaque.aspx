<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoEmpaque" %>
<html>
<head><title>Tipos de empaque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEmpaque_ABC.aspx?IDTipoEmpaque=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoEmpaque" SortExpression="IDTipoEmpaque">
                <ItemTemplate><asp:HyperLink id="lnkTipoEmpaque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoEmpaque") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/TipoEmpaque_ABC.aspx?IDTipoEmpaque=" + DataBinder.Eval(Container.DataItem, "IDTipoEmpaque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Tolerancia" HeaderText="Tolerancia" SortExpression="Tolerancia" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" SortExpression="Peso" />
            <asp:BoundColumn DataField="Largo" HeaderText="Largo" SortExpression="Largo" />
            <asp:BoundColumn DataField="Ancho" HeaderText="Ancho" SortExpression="Ancho" />
            <asp:BoundColumn DataField="Alto" HeaderText="Alto" SortExpression="Alto" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" SortExpression="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
