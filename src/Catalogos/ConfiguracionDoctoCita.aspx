<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionDoctoCita" %>
<html>
<head><title>Configuración de documentos de citas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoCita_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoRecepcion=0&Entidad=0&Campo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" />
            <asp:BoundColumn DataField="Entidad" HeaderText="Entidad" SortExpression="Entidad" />
            <asp:TemplateColumn HeaderText="Campo" SortExpression="Campo">
                <ItemTemplate><asp:HyperLink id="lnkCampo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Campo") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionDoctoCita_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoRecepcion=" + DataBinder.Eval(Container.DataItem, "IDTipoRecepcion") + "&Entidad=" + DataBinder.Eval(Container.DataItem, "Entidad") + "&Campo=" + DataBinder.Eval(Container.DataItem, "Campo") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Visible" HeaderText="Visible" SortExpression="Visible" />
            <asp:BoundColumn DataField="Editable" HeaderText="Editable" SortExpression="Editable" />
            <asp:BoundColumn DataField="Modificable" HeaderText="Modificable" SortExpression="Modificable" />
            <asp:BoundColumn DataField="ValorDefault" HeaderText="ValorDefault" SortExpression="ValorDefault" />
            <asp:BoundColumn DataField="Obligatorio" HeaderText="Obligatorio" SortExpression="Obligatorio" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
