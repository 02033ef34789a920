<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionDoctoSalida" %>
<html>
<head><title>Configuración de documento de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionDoctoSalida_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoSalida=0&Entidad=0&Campo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkConfiguracion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "ConfiguracionDoctoSalida_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoSalida=" + DataBinder.Eval(Container.DataItem, "IDTipoSalida") + "&Entidad=" + DataBinder.Eval(Container.DataItem, "Entidad") + "&Campo=" + DataBinder.Eval(Container.DataItem, "Campo") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="Entidad" HeaderText="Entidad" />
            <asp:BoundColumn DataField="Campo" HeaderText="Campo" />
            <asp:BoundColumn DataField="Visible" HeaderText="Visible" />
            <asp:BoundColumn DataField="Editable" HeaderText="Editable" />
            <asp:BoundColumn DataField="Modificable" HeaderText="Modificable" />
            <asp:BoundColumn DataField="ValorDefault" HeaderText="ValorDefault" />
            <asp:BoundColumn DataField="Obligatorio" HeaderText="Obligatorio" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
