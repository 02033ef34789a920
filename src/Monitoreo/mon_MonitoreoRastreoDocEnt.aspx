<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoRastreoDocEnt" %>
<html>
<head><title>Rastreo de documentos de entrada</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Origen', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="..." id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Documento de ingreso <asp:TextBox id="txtDocumentoIngresoID" runat="server" />
    <input type="button" value="Documento referencia" id="cmdDocumentoReferencia" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:ButtonColumn Text="Partidas" CommandName="Select" HeaderText="Detalle" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    Partidas del documento <asp:TextBox id="txtIDDocumentoIngreso" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDetalleIngreso">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDetalleIngreso") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoRastreoDocEntSurtido.aspx?IDDocumentoIngreso=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso").ToString()) + "&IDDetalleIngreso=" + DataBinder.Eval(Container.DataItem, "IDDetalleIngreso") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
