<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_TipoEmbarque" %>
<html>
<head><title>Tipo de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:DropDownList id="ddlBodega" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoEmbarque" SortExpression="IDTipoEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkTipoEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") %>' onclick="this.href += document.Form1.ddlBodega.value" NavigateUrl='<%# "/LORSANIX/Salidas/sld_ArmaEmbarqueHea.aspx?IDEmbarque=0&IDCompania=" + Session["Cia"] + "&IDTipoEmbarque=" + DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") + "&NombreTipoEmbarque=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "Nombre").ToString()) + "&IDBodega=" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
