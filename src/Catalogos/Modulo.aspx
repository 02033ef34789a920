<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Modulo" %>
<html>
<head><title>Módulos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Modulo_ABC.aspx?IDSistema=0&IDModulo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <a href="SubModulo.aspx">Submódulos</a>
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDSistema" HeaderText="IDSistema" SortExpression="IDSistema" />
            <asp:BoundColumn DataField="NombreSistema" HeaderText="NombreSistema" />
            <asp:BoundColumn DataField="IDModulo" HeaderText="IDModulo" SortExpression="IDModulo" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Descripcion" HeaderText="Descripcion" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
