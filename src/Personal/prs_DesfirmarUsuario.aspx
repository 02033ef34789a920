<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_DesfirmarUsuario" %>
<html>
<head><title>prs_DesfirmarUsuario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkAsigAll" runat="server" />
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
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdDesconectar" id="cmdDesconectar" runat="server" />
</form>
</body>
</html>
