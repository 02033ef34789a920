<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoTransporteCajon" %>
<html>
<head><title>Tipos de transporte por cajón</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTipoTransporte" HeaderText="IDTipoTransporte" SortExpression="IDTipoTransporte" />
            <asp:BoundColumn DataField="NombreTipoTransporte" HeaderText="NombreTipoTransporte" SortExpression="TT.Nombre" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="B.Nombre" />
            <asp:BoundColumn DataField="IDAreaCajon" HeaderText="IDAreaCajon" SortExpression="IDAreaCajon" />
            <asp:BoundColumn DataField="NombreAreaCajon" HeaderText="NombreAreaCajon" SortExpression="A.Nombre" />
            <asp:BoundColumn DataField="IDPasilloCajon" HeaderText="IDPasilloCajon" SortExpression="IDPasilloCajon" />
            <asp:BoundColumn DataField="NombrePasilloCajon" HeaderText="NombrePasilloCajon" SortExpression="P.Nombre" />
            <asp:BoundColumn DataField="IDLadoCajon" HeaderText="IDLadoCajon" SortExpression="IDLadoCajon" />
            <asp:BoundColumn DataField="IDCajon" HeaderText="IDCajon" SortExpression="IDCajon" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
