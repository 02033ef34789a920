<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Contenedor" %>
<html>
<head><title>Contenedores</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDContenedor" HeaderText="IDContenedor" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" SortExpression="NombreTipoContenedor" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Tolerancia" HeaderText="Tolerancia" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Largo" HeaderText="Largo" />
            <asp:BoundColumn DataField="Ancho" HeaderText="Ancho" />
            <asp:BoundColumn DataField="Alto" HeaderText="Alto" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
