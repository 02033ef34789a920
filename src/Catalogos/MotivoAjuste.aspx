<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.MotivoAjuste" %>
<html>
<head><title>Motivos de ajuste</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/MotivoAjuste_ABC.aspx?IDMotivoAjuste=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDMotivoAjuste" SortExpression="IDMotivoAjuste">
                <ItemTemplate><asp:HyperLink id="lnkIDMotivoAjuste" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDMotivoAjuste") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/MotivoAjuste_ABC.aspx?IDMotivoAjuste=" + DataBinder.Eval(Container.DataItem, "IDMotivoAjuste") + "&IDClaseMotivoAjuste=" + DataBinder.Eval(Container.DataItem, "IDClaseMotivoAjuste") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDClaseMotivoAjuste" HeaderText="IDClaseMotivoAjuste" SortExpression="IDClaseMotivoAjuste" />
            <asp:BoundColumn DataField="NombreClaseMotivoAjuste" HeaderText="NombreClaseMotivoAjuste" SortExpression="ClaseMotivoAjuste" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
