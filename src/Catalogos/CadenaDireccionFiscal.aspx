<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CadenaDireccionFiscal" %>
<html>
<head><title>Cadena y dirección fiscal</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDestino" SortExpression="IDDestino">
                <ItemTemplate><asp:HyperLink id="lnkIDDestino" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CadenaDireccionFiscal_ABC.aspx?IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDCadena" HeaderText="IDCadena" />
            <asp:BoundColumn DataField="NombreCadena" HeaderText="NombreCadena" />
            <asp:BoundColumn DataField="IDDireccionFiscal" HeaderText="IDDireccionFiscal" />
            <asp:BoundColumn DataField="NombreDireccionFiscal" HeaderText="NombreDireccionFiscal" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CadenaDireccionFiscal_ABC.aspx?IDDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
