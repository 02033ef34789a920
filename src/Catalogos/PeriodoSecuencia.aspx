<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PeriodoSecuencia" %>
<html>
<head><title>Periodos de secuencia</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/PeriodoSecuencia_ABC.aspx?IDPeriodoSecuencia=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDPeriodoSecuencia" HeaderText="IDPeriodoSecuencia" SortExpression="IDPeriodoSecuencia" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDClasePeriodoSecuencia" HeaderText="IDClasePeriodoSecuencia" SortExpression="IDClasePeriodoSecuencia" />
            <asp:BoundColumn DataField="NombreClase" HeaderText="NombreClase" SortExpression="NombreClase" />
            <asp:BoundColumn DataField="DiasPeriodo" HeaderText="DiasPeriodo" SortExpression="DiasPeriodo" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
