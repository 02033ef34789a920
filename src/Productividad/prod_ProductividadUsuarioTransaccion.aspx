<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioTransaccion" %>
<html>
<head><title>Transacciones del usuario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtUrl" runat="server" />
    <asp:TextBox id="txtURLOrigen" runat="server" />
    <asp:TextBox id="txtNombreForma" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate>
                    <asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConjunto") %>'
                        NavigateUrl='<%# "prod_ProductividadUsuarioTransaccionDet.aspx?IDConjunto=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDConjunto").ToString()) + "&FechaHora=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "FechaHora", "{0:dd/MM/yyyy HH:mm:ss}")) + "&IDUsuario=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDUsuario").ToString()) + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") + "&Url=prod_ProductividadUsuarioTransaccion.aspx&UrlOrigen=" + Server.UrlEncode(Request.QueryString["UrlOrigen"]) + "&NombreForma=" + Server.UrlEncode(Request.QueryString["NombreForma"]) %>' />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:TemplateColumn HeaderText="Movimientos">
                <ItemTemplate>
                    <asp:HyperLink runat="server" Text="Movimientos"
                        NavigateUrl='<%# "usu_MovimientoUsuarioDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDUsuario=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDUsuario").ToString()) + "&IDProducto=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProducto").ToString()) + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") + "&Tipo=" + Server.UrlEncode("Transacción/Histórico") %>' />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
