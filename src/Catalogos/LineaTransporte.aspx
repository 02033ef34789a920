<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.LineaTransporte" %>
<html>
<head><title>Líneas de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDLineaTransporte" SortExpression="IDLineaTransporte">
                <ItemTemplate><asp:HyperLink id="lnkIDLineaTransporte" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDLineaTransporte") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/LineaTransporte_ABC.aspx?IDLineaTransporte=" + DataBinder.Eval(Container.DataItem, "IDLineaTransporte") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="RazonSocial" HeaderText="RazonSocial" SortExpression="RazonSocial" />
            <asp:BoundColumn DataField="RFC" HeaderText="RFC" SortExpression="RFC" />
            <asp:BoundColumn DataField="Telefono1" HeaderText="Telefono1" />
            <asp:BoundColumn DataField="CorreoElectronico" HeaderText="CorreoElectronico" SortExpression="CorreoElectronico" />
            <asp:BoundColumn DataField="Contacto" HeaderText="Contacto" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/LineaTransporte_ABC.aspx?IDLineaTransporte=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
