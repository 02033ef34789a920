<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoEtiquetaMaestra" %>
<html>
<head><title>Tipos de etiqueta maestra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEtiquetaMaestra_ABC.aspx?IDTipoEtiquetaMaestra=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoEtiquetaMaestra" SortExpression="IDTipoEtiquetaMaestra">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoEtiquetaMaestra" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoEtiquetaMaestra") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/TipoEtiquetaMaestra_ABC.aspx?IDTipoEtiquetaMaestra=" + DataBinder.Eval(Container.DataItem, "IDTipoEtiquetaMaestra") %>' /></ItemTemplate>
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
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
