<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CostoRuta" %>
<html>
<head><title>Costos de ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CostoRuta_ABC.aspx?IDCostoRuta=0&Url=/LORSANIX/Catalogos/CostoRuta.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDCostoRuta" DataNavigateUrlField="IDCostoRuta" DataNavigateUrlFormatString="/LORSANIX/Catalogos/CostoRuta_ABC.aspx?IDCostoRuta={0}&Url=/LORSANIX/Catalogos/CostoRuta.aspx" HeaderText="IDCostoRuta" SortExpression="CR.IDCostoRuta" />
            <asp:BoundColumn DataField="IDRuta" HeaderText="IDRuta" SortExpression="CR.IDRuta" />
            <asp:BoundColumn DataField="NombreRuta" HeaderText="NombreRuta" SortExpression="R.Nombre" />
            <asp:BoundColumn DataField="Costo" HeaderText="Costo" SortExpression="Costo" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" SortExpression="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" SortExpression="Volumen" />
            <asp:BoundColumn DataField="PesoInicial" HeaderText="PesoInicial" SortExpression="PesoInicial" />
            <asp:BoundColumn DataField="PesoFinal" HeaderText="PesoFinal" SortExpression="PesoFinal" />
            <asp:BoundColumn DataField="VolumenInicial" HeaderText="VolumenInicial" SortExpression="VolumenInicial" />
            <asp:BoundColumn DataField="VolumenFinal" HeaderText="VolumenFinal" SortExpression="VolumenFinal" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
