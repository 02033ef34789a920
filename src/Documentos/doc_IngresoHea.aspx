<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_IngresoHea" %>
<html>
<head><title>Documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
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
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Detalles" id="cmdDetalles" runat="server" onclick="location.href='doc_IngresoDet.aspx?IDDocumentoIngreso=' + document.Form1.txtDocto.value" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='doc_DoctosEntrada.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='doc_DoctosEntrada.aspx'" />
</form>
</body>
</html>
