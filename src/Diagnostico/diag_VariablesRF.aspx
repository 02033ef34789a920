<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_VariablesRF" %>
<html>
<head><title>Variables de RF por usuario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    <asp:TextBox id="txtNombreUsuario" runat="server" />
    <input type="button" value="Usuario" id="cmdUsuario" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Usuario.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Reiniciar" id="cmdReiniciar" runat="server" />
    <input type="button" value="Aceptar" id="cmdAceptar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="NombreVariable" HeaderText="NombreVariable" SortExpression="NombreVariable" />
            <asp:BoundColumn DataField="Valor" HeaderText="Valor" SortExpression="Valor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
