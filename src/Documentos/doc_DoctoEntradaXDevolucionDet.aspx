<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctoEntradaXDevolucionDet" %>
<html>
<head><title>Documento de entrada por devolución</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Documento de salida <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Bodega de ingreso <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" />
    Compañía de ingreso <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtTipoIngresoDesc" runat="server" />
    <input type="button" value="..." id="cmdTipoingreso" runat="server" />
    Estado de ingreso <asp:TextBox id="txtIDEstadoIngreso" runat="server" />
    <asp:TextBox id="txtNombreEstadoIngreso" runat="server" />
    <input type="button" value="..." id="cmdEstadoIngreso" runat="server" />
    Procedencia <asp:TextBox id="txtProcedenciaID" runat="server" />
    <asp:TextBox id="txtProcedenciaDesc" runat="server" />
    Origen <asp:TextBox id="txtOrigenID" runat="server" />
    <asp:TextBox id="txtOrigenDesc" runat="server" />
    <input type="button" value="..." id="cmdOrigen" runat="server" />
    Condición de ingreso <asp:TextBox id="txtIDCondicionIngreso" runat="server" />
    <asp:TextBox id="txtNombreCondicionIngreso" runat="server" />
    <asp:Label id="lblDocumentoReferencia" runat="server" Text="Documento de referencia" />
    <asp:TextBox id="txtDoctoReferencia" runat="server" />
    <asp:Label id="lblDestino" runat="server" Text="Destino" />
    <asp:TextBox id="txtDestinoID" runat="server" />
    <asp:TextBox id="txtDestinoDesc" runat="server" />
    <input type="button" value="..." id="cmdDestino" runat="server" />
    <asp:Label id="lblFechas" runat="server" Text="Fechas" />
    <asp:Label id="lblFechaDocumento" runat="server" Text="Fecha del documento" />
    <asp:TextBox id="txtFechaDocto" runat="server" />
    <input type="button" value="..." id="cmdFechaDocto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaDocto', 'Calendario', 'width=400,height=300')" />
    <asp:Label id="lblFechaInicio" runat="server" Text="Fecha de inicio" />
    <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="..." id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicio', 'Calendario', 'width=400,height=300')" />
    <asp:Label id="lblFechaFin" runat="server" Text="Fecha fin" />
    <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="..." id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFin', 'Calendario', 'width=400,height=300')" />
    <asp:Label id="lblObsNotas" runat="server" Text="Observaciones y notas" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" SortExpression="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Lote" HeaderText="Lote" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate> <asp:TextBox id="txtCantidad" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="chkSelecciona" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='doc_DoctoEntradaXDevolucion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='doc_DoctoEntradaXDevolucion.aspx'" />
</form>
</body>
</html>
