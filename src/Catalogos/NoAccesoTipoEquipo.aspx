<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.NoAccesoTipoEquipo" %>
<html>
<head><title>No acceso por tipo de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDTipoEquipo" HeaderText="IDTipoEquipo" SortExpression="IDTipoEquipo" />
            <asp:BoundColumn DataField="NombreTipoEquipo" HeaderText="NombreTipoEquipo" SortExpression="NombreTipoEquipo" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="NTE.IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="NTE.IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="NTE.IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="NTE.IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="NTE.IDLado" />
            <asp:BoundColumn DataField="PosXI" HeaderText="PosXI" SortExpression="PosXI" />
            <asp:BoundColumn DataField="PosXF" HeaderText="PosXF" SortExpression="PosXF" />
            <asp:BoundColumn DataField="PosYI" HeaderText="PosYI" SortExpression="PosYI" />
            <asp:BoundColumn DataField="PosYF" HeaderText="PosYF" SortExpression="PosYF" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
</form>
</body>
</html>
