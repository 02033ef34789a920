<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.DiasCaducidadDestino" %>
<html>
<head><title>Días de caducidad por destino</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/DiasCaducidadDestino_ABC.aspx?IDDestino=0&IDTipoSalida=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:TemplateColumn HeaderText="IDTipoSalida" SortExpression="IDTipoSalida">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoSalida" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoSalida") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/DiasCaducidadDestino_ABC.aspx?IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") + "&IDTipoSalida=" + DataBinder.Eval(Container.DataItem, "IDTipoSalida") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="DiasCaducidad" HeaderText="DiasCaducidad" SortExpression="DiasCaducidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
