<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoContenedor" %>
<html>
<head><title>Tipos de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTitulo" runat="server" Text="Tipos de contenedor" />
    <asp:Label id="lblSubtitulo" runat="server" Text="Tipo de contenedor" />
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="UnidadPorCaja" HeaderText="UnidadPorCaja" />
            <asp:BoundColumn DataField="CajaXContenedor" HeaderText="CajaXContenedor" />
            <asp:BoundColumn DataField="IDUbicacionInicial" HeaderText="IDUbicacionInicial" />
            <asp:BoundColumn DataField="IDUbicacionFinal" HeaderText="IDUbicacionFinal" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:HyperLink id="hlModifica" runat="server" Text="Modificar" NavigateUrl='<%# "TipoContenedor_ABC.aspx" + "?IDTipoContenedor=" + Eval("IDTipoContenedor") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='TipoContenedor_ABC.aspx?IDTipoContenedor=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
