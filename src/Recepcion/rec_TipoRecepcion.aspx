<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.rec_TipoRecepcion" %>
<html>
<head><title>Tipo de recepción de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:DropDownList id="ddlBodega" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoRecepcion" SortExpression="IDTipoRecepcion">
                <ItemTemplate><asp:HyperLink id="lnkTipoRecepcion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoRecepcion") %>' onclick="this.href += '&amp;IDBodega=' + document.Form1.ddlBodega.value" NavigateUrl='<%# "/LORSANIX/Recepcion/rec_IngresoRecepcion.aspx?IDTipoRecepcion=" + DataBinder.Eval(Container.DataItem, "IDTipoRecepcion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
