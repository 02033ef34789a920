<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoCargaEtiquetaMaestra" %>
<html>
<head><title>Monitoreo de carga por etiqueta maestra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle de embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="EtiquetaMaestra" SortExpression="EtiquetaMaestra">
                <ItemTemplate><asp:HyperLink id="lnkEtiqueta" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "EtiquetaMaestra") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoCargaEtiquetaMaestraDet.aspx?IDBodega=" + txtIDBodega.Text + "&IDAnden=" + txtIDAnden.Text + "&IDEmbarque=" + System.Web.HttpUtility.UrlEncode(txtIDEmbarque.Text) + "&IDDetalleEmbarque=" + txtIDDetalleEmbarque.Text + "&EtiquetaMaestra=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "EtiquetaMaestra").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreEstadoRegistroSurtido" HeaderText="NombreEstadoRegistroSurtido" SortExpression="IDEstadoRegistroSurtido" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="SecuenciaCarga" HeaderText="SecuenciaCarga" SortExpression="SecuenciaCarga" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
