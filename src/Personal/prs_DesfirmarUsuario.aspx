<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_DesfirmarUsuario" %>
<html>
<head><title>Desconectar usuarios</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkAsigAll" runat="server" Text="Todos" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDUsuario" HeaderText="Usuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" SortExpression="IDEstadoUsuario" />
            <asp:TemplateColumn HeaderText="Desconectar"><ItemTemplate> <asp:CheckBox id="chkBorrar" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar2" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar3" runat="server" />
    <input type="submit" value="Desconectar" id="cmdDesconectar" runat="server" />
</form>
</body>
</html>
