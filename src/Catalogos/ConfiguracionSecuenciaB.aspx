<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSecuenciaB" %>
<html>
<head><title>Configuración de secuencias por bodega</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSecuenciaB_ABC.aspx?IDBodega=0&IDTipoSecuenciaB=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDTipoSecuenciaB" SortExpression="IDTipoSecuenciaB">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoSecuenciaB" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoSecuenciaB") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionSecuenciaB_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDTipoSecuenciaB=" + DataBinder.Eval(Container.DataItem, "IDTipoSecuenciaB") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoSecuenciaB" HeaderText="NombreTipoSecuenciaB" />
            <asp:BoundColumn DataField="Anio" HeaderText="Anio" SortExpression="Anio" />
            <asp:BoundColumn DataField="Mes" HeaderText="Mes" SortExpression="Mes" />
            <asp:BoundColumn DataField="Dia" HeaderText="Dia" SortExpression="Dia" />
            <asp:BoundColumn DataField="NmonicoBodega" HeaderText="NmonicoBodega" SortExpression="NmonicoBodega" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
