<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoEmbarqueDetDocumento" %>
<html>
<head><title>Documentos y tareas de surtido del embarque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoEmbarque" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoSurtido" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoCarga" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRequerida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAsignada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadSurtida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadCargada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRequeridaDTS" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadSurtidaDTS" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadSurtidaRS" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle de embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Estado del embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" ReadOnly="True" />
    Estado de surtido <asp:TextBox id="txtIDEstadoSurtido" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoSurtido" runat="server" ReadOnly="True" />
    Estado de carga <asp:TextBox id="txtIDEstadoCarga" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoCarga" runat="server" ReadOnly="True" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Revisa estado" id="cmdRevisaEstado" runat="server" />
    <input type="submit" value="Cancela surtido" id="cmdCancelaSurtido" runat="server" />
    <input type="button" value="Estado del sorter" id="cmdRevisaEstadoSorter" runat="server" onclick="window.open('mon_MonitoreoSorterGalvarel.aspx?IDEmbarque=' + document.getElementById('txtIDEmbarque').value)" />
    <input type="button" value="Reporte de surtido" id="cmdReporteSurtido" runat="server" onclick="window.open('/LORSANIX/Salidas/sld_ReporteSurtido.aspx?EmbarqueID=' + encodeURIComponent(document.Form1.txtIDEmbarque.value) + '&amp;DetalleEmbarqueID=' + encodeURIComponent(document.Form1.txtIDDetalleEmbarque.value) + '&amp;BodegaID=' + encodeURIComponent(document.Form1.txtIDBodega.value), 'Reporte', 'width=900,height=600,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />

    Documentos de salida
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:ButtonColumn Text="Partidas" CommandName="Select" HeaderText="Detalle" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
        </Columns>
    </asp:DataGrid>

    Partidas
    <asp:CheckBox id="chkVisible2" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkDetalleSalida" runat="server" AutoPostBack="True" Text="Todas las partidas del embarque" />
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:ButtonColumn Text="Tareas" CommandName="Select" HeaderText="Detalle" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoSurtido" HeaderText="NombreEstadoSurtido" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:BoundColumn DataField="NombreEstadoCarga" HeaderText="NombreEstadoCarga" />
        </Columns>
    </asp:DataGrid>

    Desglose de tareas de surtido
    <asp:CheckBox id="chkVisible3" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkDesgloseDetalleTareaSurtido" runat="server" AutoPostBack="True" Text="Todo el embarque" />
    <asp:CheckBox id="chkPaginacion3" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:TextBox id="txtIDDetalleSalida" runat="server" style="display:none" />
    <asp:TextBox id="txtIDSubdetalleSalida" runat="server" style="display:none" />
    <asp:TextBox id="txtIDDocumentoSalida" runat="server" style="display:none" />
    <asp:DataGrid id="DGDatos3" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTarea" HeaderText="IDTarea" SortExpression="IDTarea" />
            <asp:ButtonColumn Text="Tarea" CommandName="Select" HeaderText="Detalle" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
        </Columns>
    </asp:DataGrid>

    Tareas
    <asp:TextBox id="txtIDTarea" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkVisible4" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkTarea" runat="server" AutoPostBack="True" Text="Todas las tareas del embarque" />
    <asp:CheckBox id="chkPaginacion4" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos4" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTarea" HeaderText="IDTarea" SortExpression="IDTarea" />
            <asp:BoundColumn DataField="NombreTipoTarea" HeaderText="NombreTipoTarea" />
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="NombreEstadoTarea" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreEstacion" HeaderText="NombreEstacion" />
        </Columns>
    </asp:DataGrid>

    Detalle de la tarea
    <asp:CheckBox id="chkVisible5" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkDetalleTarea" runat="server" AutoPostBack="True" Text="Todo el embarque" />
    <asp:CheckBox id="chkPaginacion5" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos5" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTarea" HeaderText="IDTarea" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="NombreEstadoTarea" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="IDUbicacionOrigen" HeaderText="IDUbicacionOrigen" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" />
        </Columns>
    </asp:DataGrid>

    Registro de surtido
    <asp:CheckBox id="chkVisible6" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkRegistroSurtido" runat="server" AutoPostBack="True" Text="Todo el embarque" />
    <asp:CheckBox id="chkPaginacion6" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos6" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="FechaHoraSurtido" HeaderText="FechaHoraSurtido" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="EstadoRegistroSurtido" HeaderText="EstadoRegistroSurtido" SortExpression="IDEstadoRegistroSurtido" />
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
