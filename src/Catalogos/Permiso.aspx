<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Permiso" %>
<html>
<head><title>Permisos a rol</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort1" runat="server" Visible="False" />
    <asp:Label id="lblSort2" runat="server" Visible="False" />
    <br />Rol: <asp:TextBox id="txtRol" runat="server" />
    <input type="button" value="..." id="cmdRol" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Rol', 'Rol', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreRol" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <h3>Procesos sin permiso</h3>
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Filtro" id="cmdFiltro" runat="server" />
    <input type="submit" value="Agrega" id="cmdAgrega" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDModulo" HeaderText="IDModulo" SortExpression="IDModulo" />
            <asp:BoundColumn DataField="NombreModulo" HeaderText="NombreModulo" />
            <asp:BoundColumn DataField="IDSubModulo" HeaderText="IDSubModulo" SortExpression="IDSubModulo" />
            <asp:BoundColumn DataField="NombreSubModulo" HeaderText="NombreSubModulo" />
            <asp:BoundColumn DataField="IDProceso" HeaderText="IDProceso" SortExpression="IDProceso" />
            <asp:BoundColumn DataField="NombreProceso" HeaderText="NombreProceso" />
            <asp:TemplateColumn HeaderText="Agrega">
                <ItemTemplate> <input type="checkbox" id="chkAgrega" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <h3>Procesos con permiso</h3>
    Buscar por: <asp:DropDownList id="ddlBusqueda1" runat="server" />
    <asp:TextBox id="txtBusqueda1" runat="server" />
    <input type="submit" value="Filtro" id="cmdFiltro1" runat="server" />
    <input type="submit" value="Elimina" id="cmdElimina" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDModulo" HeaderText="IDModulo" SortExpression="IDModulo" />
            <asp:BoundColumn DataField="NombreModulo" HeaderText="NombreModulo" />
            <asp:BoundColumn DataField="IDSubModulo" HeaderText="IDSubModulo" SortExpression="IDSubModulo" />
            <asp:BoundColumn DataField="NombreSubModulo" HeaderText="NombreSubModulo" />
            <asp:BoundColumn DataField="IDProceso" HeaderText="IDProceso" SortExpression="IDProceso" />
            <asp:BoundColumn DataField="NombreProceso" HeaderText="NombreProceso" />
            <asp:TemplateColumn HeaderText="Elimina">
                <ItemTemplate> <input type="checkbox" id="chkElimina" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
