<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSecuencia" %>
<html>
<head><title>Configuración de secuencias</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuencia_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoSecuencia=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDTipoSecuencia" SortExpression="IDTipoSecuencia">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoSecuencia" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoSecuencia") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionSecuencia_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoSecuencia=" + DataBinder.Eval(Container.DataItem, "IDTipoSecuencia") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoSecuencia" HeaderText="NombreTipoSecuencia" />
            <asp:BoundColumn DataField="Anio" HeaderText="Anio" SortExpression="Anio" />
            <asp:BoundColumn DataField="Mes" HeaderText="Mes" SortExpression="Mes" />
            <asp:BoundColumn DataField="Dia" HeaderText="Dia" SortExpression="Dia" />
            <asp:BoundColumn DataField="NmonicoBodega" HeaderText="NmonicoBodega" SortExpression="NmonicoBodega" />
            <asp:BoundColumn DataField="NmonicoCompania" HeaderText="NmonicoCompania" SortExpression="NmonicoCompania" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
