<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSistema" %>
<html>
<head><title>Configuración del sistema</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSistema_ABC.aspx?IDSistema=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDSistema" SortExpression="IDSistema">
                <ItemTemplate><asp:HyperLink id="lnkIDSistema" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDSistema") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionSistema_ABC.aspx?IDSistema=" + DataBinder.Eval(Container.DataItem, "IDSistema") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreSistema" HeaderText="NombreSistema" SortExpression="NombreSistema" />
            <asp:BoundColumn DataField="DiasVigenciaPassword" HeaderText="DiasVigenciaPassword" SortExpression="DiasVigenciaPassword" />
            <asp:BoundColumn DataField="AnioInicioCalendario" HeaderText="AnioInicioCalendario" />
            <asp:BoundColumn DataField="MaxAnioCalendario" HeaderText="MaxAnioCalendario" />
            <asp:BoundColumn DataField="PaginacionMinima1" HeaderText="PaginacionMinima1" />
            <asp:BoundColumn DataField="PaginacionMinima2" HeaderText="PaginacionMinima2" />
            <asp:BoundColumn DataField="PaginacionMaxima" HeaderText="PaginacionMaxima" />
            <asp:BoundColumn DataField="NumeroDecimales" HeaderText="NumeroDecimales" />
            <asp:BoundColumn DataField="MenuAyuda" HeaderText="MenuAyuda" SortExpression="MenuAyuda" />
            <asp:BoundColumn DataField="ServidorSMTP" HeaderText="ServidorSMTP" />
            <asp:BoundColumn DataField="PuertoSMTP" HeaderText="PuertoSMTP" />
            <asp:BoundColumn DataField="UsuarioSMTP" HeaderText="UsuarioSMTP" />
            <asp:BoundColumn DataField="CorreoElectronico" HeaderText="CorreoElectronico" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionSistema_ABC.aspx?Detalle=SI&IDSistema=" + DataBinder.Eval(Container.DataItem, "IDSistema") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
