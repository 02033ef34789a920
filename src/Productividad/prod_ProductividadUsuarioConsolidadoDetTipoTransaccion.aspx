<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioConsolidadoDetTipoTransaccion" %>
<html>
<head><title>Productividad de usuario por tipo de transacción</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Clase de transacción <asp:TextBox id="txtClaseTransaccion" runat="server" />
    <asp:TextBox id="txtNombreClaseTransaccion" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    <asp:TextBox id="txtNombreUsuario" runat="server" />
    Total <asp:TextBox id="txtTotal" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoTransaccion" SortExpression="IDTipoTransaccion">
                <ItemTemplate>
                    <asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") %>'
                        NavigateUrl='<%# "prod_ProductividadUsuarioTransaccion.aspx?IDUsuario=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDUsuario").ToString()) + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") + "&NombreForma=/LORSANIX/Productividad/prod_ProductividadUsuarioConsolidado.aspx&UrlOrigen=prod_ProductividadUsuarioConsolidadoDetTipoTransaccion.aspx" %>' />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" SortExpression="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="Unidades" HeaderText="Unidades" SortExpression="Unidades" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidadoDet.aspx'" />
</form>
</body>
</html>
