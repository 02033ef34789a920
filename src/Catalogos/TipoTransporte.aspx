<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoTransporte" %>
<html>
<head><title>Tipos de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTipoTransporte" HeaderText="IDTipoTransporte" SortExpression="IDTipoTransporte" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDClaseTipoTransporte" HeaderText="IDClaseTipoTransporte" SortExpression="IDClaseTipoTransporte" />
            <asp:BoundColumn DataField="NombreClase" HeaderText="NombreClase" SortExpression="NombreClase" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Largo" HeaderText="Largo" />
            <asp:BoundColumn DataField="Ancho" HeaderText="Ancho" />
            <asp:BoundColumn DataField="Alto" HeaderText="Alto" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="CostoMaximoCarga" HeaderText="CostoMaximoCarga" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
