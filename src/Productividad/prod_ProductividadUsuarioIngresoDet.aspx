<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioIngresoDet" %>
<html>
<head><title>Productividad de usuario en recibo por tipo de transacción</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" />
    Total <asp:TextBox id="txtTotal" runat="server" />
    Porcentaje <asp:TextBox id="txtPorcentaje" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ProductividadUsuarioIngreso.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUsuario" SortExpression="IDUsuario">
                <ItemTemplate>
                    <asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUsuario") %>'
                        NavigateUrl='<%# "prod_ProductividadUsuarioTransaccion.aspx?IDUsuario=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDUsuario").ToString()) + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") + "&NombreForma=/LORSANIX/Productividad/prod_ProductividadUsuarioIngreso.aspx&UrlOrigen=prod_ProductividadUsuarioIngresoDet.aspx" %>' />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="ApellidoPaterno" SortExpression="ApellidoPaterno" />
            <asp:BoundColumn DataField="ApellidoMaterno" HeaderText="ApellidoMaterno" SortExpression="ApellidoMaterno" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" SortExpression="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="Unidades" HeaderText="Unidades" SortExpression="Unidades" />
            <asp:TemplateColumn HeaderText="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ProductividadUsuarioIngreso.aspx'" />
</form>
</body>
</html>
