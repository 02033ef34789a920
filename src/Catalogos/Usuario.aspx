<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Usuario" %>
<html>
<head><title>Usuarios</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="button" value="Fecha Caducidad" id="cmdFechaCaducidad" runat="server" />
    <input type="submit" value="Aplicar Filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:HyperLinkColumn HeaderText="Usuario" DataTextField="IDUsuario" DataNavigateUrlField="IDUsuario" DataNavigateUrlFormatString="Usuario_ABC.aspx?IDUsuario={0}" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="Apellido Paterno" SortExpression="ApellidoPaterno" />
            <asp:BoundColumn DataField="ApellidoMaterno" HeaderText="Apellido Materno" SortExpression="ApellidoMaterno" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" SortExpression="IDEstadoUsuario" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="Tipo" SortExpression="IDTipoUsuario" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="Fecha Caducidad" SortExpression="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Usuario_ABC.aspx?IDUsuario=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
