<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Etiqueta" %>
<html>
<head><title>Etiquetas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Etiqueta_ABC.aspx?IDEtiqueta=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEtiqueta" SortExpression="IDEtiqueta">
                <ItemTemplate><asp:HyperLink id="lnkIDEtiqueta" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEtiqueta") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Etiqueta_ABC.aspx?IDEtiqueta=" + DataBinder.Eval(Container.DataItem, "IDEtiqueta") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoEtiqueta" HeaderText="IDTipoEtiqueta" SortExpression="IDTipoEtiqueta" />
            <asp:BoundColumn DataField="NombreTipoEtiqueta" HeaderText="NombreTipoEtiqueta" />
            <asp:BoundColumn DataField="IDServidor" HeaderText="IDServidor" SortExpression="IDServidor" />
            <asp:BoundColumn DataField="NombreServidor" HeaderText="NombreServidor" />
            <asp:BoundColumn DataField="IDDirectorioArchivo" HeaderText="IDDirectorioArchivo" SortExpression="IDDirectorioArchivo" />
            <asp:BoundColumn DataField="NombreDirectorioArchivo" HeaderText="NombreDirectorioArchivo" />
            <asp:BoundColumn DataField="Extension" HeaderText="Extension" SortExpression="Extension" />
            <asp:BoundColumn DataField="LineasDetalle" HeaderText="LineasDetalle" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
