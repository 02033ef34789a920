<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Secuencia" %>
<html>
<head><title>Secuencias</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTitulo" runat="server" /><br />
    <asp:Label id="lblSubtitulo" runat="server" /><br />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblNombreTabla" runat="server" Visible="False" />
    <asp:TextBox id="txtNombreTabla" runat="server" style="display:none" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Secuencia_ABC.aspx' + location.search + '&IDBodega=0&IDCompania=0'" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDPeriodoSecuencia" HeaderText="IDPeriodoSecuencia" SortExpression="IDPeriodoSecuencia" />
            <asp:BoundColumn DataField="NombrePeriodo" HeaderText="NombrePeriodo" />
            <asp:BoundColumn DataField="Secuencia" HeaderText="Secuencia" SortExpression="Secuencia" />
            <asp:BoundColumn DataField="FechaInicioSecuencia" HeaderText="FechaInicioSecuencia" SortExpression="FechaInicioSecuencia" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:TemplateColumn HeaderText="Prefijo" SortExpression="Prefijo">
                <ItemTemplate><asp:HyperLink id="lnkPrefijo" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Prefijo") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Secuencia_ABC.aspx?Entidad=" + Request.QueryString["Entidad"] + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="ValorInicial" HeaderText="ValorInicial" SortExpression="ValorInicial" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
