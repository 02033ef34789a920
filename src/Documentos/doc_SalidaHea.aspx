<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_SalidaHea" %>
<html>
<head><title>Documento de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" /> <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" /> <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" /> <asp:TextBox id="txtTipoSalidaDesc" runat="server" />
    <input type="button" value="Tipo de salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida')" />
    <input type="button" value="Tipo de salida" id="cmdTipoSalidaDesc" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida')" />
    <asp:Label id="lblDocumentoReferencia" runat="server" Text="Documento referencia" /> <asp:TextBox id="txtDoctoReferencia" runat="server" />
    <asp:Label id="lblDocumentoAlternativo" runat="server" Text="Documento alternativo" /> <asp:TextBox id="txtDoctoAlternativo" runat="server" />
    <asp:Label id="lblOrigen" runat="server" Text="Origen" /> <asp:TextBox id="txtOrigenID" runat="server" /> <asp:TextBox id="txtOrigenDesc" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" />
    Destino <asp:TextBox id="txtDestinoID" runat="server" /> <asp:TextBox id="txtDestinoDesc" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <asp:Label id="lblClienteDestino" runat="server" Text="Cliente destino" /> <asp:TextBox id="txtClienteDestinoID" runat="server" /> <asp:TextBox id="txtClienteDestinoDesc" runat="server" />
    <input type="button" value="Cliente destino" id="cmdClienteDestino" runat="server" />
    Ruta <asp:TextBox id="txtRutaID" runat="server" />
    <asp:Label id="lblProducto" runat="server" Text="Producto" /> <asp:TextBox id="txtProductoID" runat="server" /> <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx')" />
    <asp:Label id="lblPrioridad" runat="server" Text="Prioridad" /> <asp:TextBox id="txtPrioridadID" runat="server" /> <asp:TextBox id="txtPrioridadDesc" runat="server" />
    <input type="button" value="Prioridad" id="cmdPrioridad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Prioridad')" />
    <asp:Label id="lblCantidad" runat="server" Text="Cantidad" /> <asp:TextBox id="txtCantidad" runat="server" />
    Tipo de backorder <asp:TextBox id="txtTipoBackOrderID" runat="server" /> <asp:TextBox id="txtTipoBackOrderDesc" runat="server" />
    <input type="button" value="Tipo de backorder" id="cmdTipoBack" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoBackOrder')" />
    <asp:Label id="lblFechas" runat="server" Text="Fechas" />
    <asp:Label id="lblFechaDocumento" runat="server" Text="Fecha documento" /> <asp:TextBox id="txtFechaDocto" runat="server" />
    <input type="button" value="Fecha documento" id="cmdFechaDocto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaDocto')" />
    <asp:Label id="lblFechaInicio" runat="server" Text="Fecha inicio" /> <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicio')" />
    <asp:Label id="lblFechaFin" runat="server" Text="Fecha fin" /> <asp:TextBox id="txtFechaFin" runat="server" />
    <input type="button" value="Fecha fin" id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFin')" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha caducidad" /> <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <input type="button" value="Fecha caducidad" id="cmdFechaCaducidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaCaducidad')" />
    <asp:Label id="lblObsNotas" runat="server" Text="Observaciones y notas" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Detalles" id="cmdDetalles" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_SalidaDet.aspx?IDDocumentoSalida=' + document.Form1.txtDocto.value" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_DoctosSalida.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Documentos/doc_DoctosSalida.aspx'" />
</form>
</body>
</html>
