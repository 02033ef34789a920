<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoEmbarqueDet" %>
<html>
<head><title>Embarques por estado</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Estado del embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" ReadOnly="True" />
    Estado de surtido <asp:TextBox id="txtIDEstadoSurtido" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoSurtido" runat="server" ReadOnly="True" />
    Estado de carga <asp:TextBox id="txtIDEstadoCarga" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoCarga" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="window.close()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="window.close()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDetDocumento.aspx?IDBodega=" + txtIDBodega.Text + "&IDEmbarque=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDEmbarque").ToString()) + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&IDEstadoEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEstadoEmbarque") + "&IDEstadoSurtido=" + DataBinder.Eval(Container.DataItem, "IDEstadoSurtido") + "&IDEstadoCarga=" + DataBinder.Eval(Container.DataItem, "IDEstadoCarga") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="NombreEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoSurtido" HeaderText="NombreEstadoSurtido" />
            <asp:BoundColumn DataField="NombreEstadoCarga" HeaderText="NombreEstadoCarga" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" SortExpression="Observacion" />
            <asp:TemplateColumn HeaderText="Carga">
                <ItemTemplate><asp:HyperLink id="lnkCarga" runat="server" Text="Etiquetas maestras" NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoCargaEtiquetaMaestra.aspx?IDBodega=" + txtIDBodega.Text + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") + "&IDEmbarque=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDEmbarque").ToString()) + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
