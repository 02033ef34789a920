<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_SalidaDet" %>
<html>
<head><title>Detalle del documento de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" /> <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" /> <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    BD host <asp:TextBox id="txtBDHost" runat="server" />
    Detalle <asp:TextBox id="txtDetalleSalida" runat="server" />
    Subdetalle <asp:TextBox id="txtSubdetalleSalida" runat="server" Text="0" />
    Producto <asp:TextBox id="txtProductoID" runat="server" /> <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx')" />
    <input type="button" value="Inventario disponible" id="cmdInventarioDisponible" runat="server" onclick="window.open('/LORSANIX/Documentos/doc_SalidaDetInventario.aspx?idCompania=' + document.Form1.txtCompaniaID.value + '&amp;idBodega=' + document.Form1.txtBodegaID.value + '&amp;idDocumentoSalida=' + document.Form1.txtDocto.value + '&amp;idProducto=' + document.Form1.txtProductoID.value, 'Inventario', 'width=700,height=500,scrollbars=yes')" />
    Estado de calidad <asp:TextBox id="txtEstadoCalidadID" runat="server" /> <asp:TextBox id="txtEstadoCalidadDesc" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx')" />
    <asp:Label id="lblTipoContenedor" runat="server" Text="Tipo de contenedor" /> <asp:TextBox id="txtTipoContenedorID" runat="server" /> <asp:TextBox id="txtTipoContenedorDesc" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor')" />
    <asp:Label id="lblTipoLote" runat="server" Text="Tipo de lote" /> <asp:DropDownList id="ddlTipoLote" runat="server" />
    <asp:Label id="lblLote" runat="server" Text="Lote" /> <asp:TextBox id="txtLote" runat="server" />
    <asp:Label id="lblArmado" runat="server" Text="Armado" /> <asp:TextBox id="txtArmadoID" runat="server" />
    <input type="button" value="Armado" id="cmdArmado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Armado.aspx?IDCompania=' + document.Form1.txtCompaniaID.value + '&amp;IDProducto=' + document.Form1.txtProductoID.value)" />
    <asp:Label id="lblCajaXConjunto" runat="server" Text="Cajas por conjunto" /> <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja" /> <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:Label id="lblMotivoCancelacion" runat="server" Text="Motivo de cancelación" /> <asp:TextBox id="txtIDMotivoCancelacion" runat="server" /> <asp:TextBox id="txtMotivoCancelacionDesc" runat="server" />
    <input type="button" value="Motivo de cancelación" id="cmdMotivoCancelacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoCancelacion')" />
    Cantidad requerida <asp:TextBox id="txtCantidadRequerida" runat="server" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Cantidad asignada <asp:TextBox id="txtCantidadAsignada" runat="server" />
    Cantidad por presurtir <asp:TextBox id="txtCantidadXPresurtir" runat="server" />
    Cantidad presurtida <asp:TextBox id="txtCantidadPresurtida" runat="server" />
    Cantidad surtida <asp:TextBox id="txtCantidadSurtida" runat="server" />
    Cantidad empacada <asp:TextBox id="txtCantidadEmpacada" runat="server" />
    Cantidad cargada <asp:TextBox id="txtCantidadCargada" runat="server" />
    Estado de asignación <asp:TextBox id="txtEstadoAsignacion" runat="server" />
    Estado de surtido <asp:TextBox id="txtEstadoSurtido" runat="server" />
    Estado de empaque <asp:TextBox id="txtEstadoEmpaque" runat="server" />
    Estado de carga <asp:TextBox id="txtEstadoCarga" runat="server" />
    Procedencia <asp:TextBox id="txtIDProcedencia" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    Secuencia de carga <asp:TextBox id="txtSecuenciaCarga" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_DoctosSalida.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" SortExpression="IDSubDetalleSalida" />
            <asp:ButtonColumn Text="Seleccionar" CommandName="Select" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Documentos/doc_SalidaDetDetalle.aspx?IDDocumentoSalida=" + DataBinder.Eval(Container.DataItem, "IDDocumentoSalida") + "&DetalleID=" + DataBinder.Eval(Container.DataItem, "IDDetalleSalida") + "&SubDetalleID=" + DataBinder.Eval(Container.DataItem, "IDSubDetalleSalida") + "&Url=/LORSANIX/Documentos/doc_SalidaDet.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="Lote" HeaderText="Lote" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" SortExpression="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="NombreEstadoAsignacion" HeaderText="NombreEstadoAsignacion" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_DoctosSalida.aspx'" />
</form>
</body>
</html>
