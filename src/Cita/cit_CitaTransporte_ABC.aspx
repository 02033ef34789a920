<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_CitaTransporte_ABC" %>
<html>
<head><title>Cita de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblCitaTransporte" runat="server" Visible="False" />
    Cita <asp:TextBox id="txtIDCitaTransporte" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" />
    <input type="button" value="Tipo de recepción" id="cmdTipoRecepcion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoRecepcion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Fecha de cita <asp:TextBox id="txtFechaCita" runat="server" />
    <input type="button" value="Fecha de cita" id="cmdFechaCita" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaCita', 'Calendario', 'width=400,height=300')" />
    <asp:Calendar id="Calendario1" runat="server" Visible="False" />
    <asp:Label id="lblAndenHorario" runat="server" Text="Andén y horario" />
    <asp:Label id="lblAnden" runat="server" Text="Andén" />
    <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <input type="submit" value="Andén" id="cmdAnden" runat="server" />
    Periodo <asp:TextBox id="txtIDPeriodoCita" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtPeriodo" runat="server" ReadOnly="True" />
    Fecha hora inicio <asp:TextBox id="txtFechaHoraInicio" runat="server" ReadOnly="True" />
    Fecha hora fin <asp:TextBox id="txtFechaHoraFin" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGHoraroDia" runat="server" AutoGenerateColumns="True" Visible="False"></asp:DataGrid>
    <asp:Label id="lblTransporte" runat="server" Text="Transporte" />
    <asp:Label id="lblTipoTransporte" runat="server" Text="Tipo de transporte" />
    <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    <input type="button" value="Tipo de transporte" id="cmdTipoTransporte" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTransporte', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    <asp:Label id="lblUnidadTransporte" runat="server" Text="Unidad de transporte" />
    <asp:TextBox id="txtIDUnidadTransporte" runat="server" />
    <input type="button" value="Unidad de transporte" id="cmdUnidadTransporte" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadTransporte.aspx?TipoTransporteID=' + document.Form1.txtIDTipoTransporte.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreUnidadTransporte" runat="server" ReadOnly="True" />
    <asp:Label id="lblDatosCita" runat="server" Text="Datos de la cita" />
    <asp:Label id="lblOrigen" runat="server" Text="Origen" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    <asp:Label id="lblDestino" runat="server" Text="Destino" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <asp:Label id="lblDatosTransporte" runat="server" Text="Datos del transporte" />
    <asp:Label id="lblPlacaTractor" runat="server" Text="Placa tractor" />
    <asp:TextBox id="txtPlacaTractor" runat="server" />
    <asp:Label id="lblNoEcoTractor" runat="server" Text="No. económico tractor" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" />
    <asp:Label id="lblPlacaRemolque1" runat="server" Text="Placa remolque 1" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" Text="No. económico remolque 1" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" />
    <asp:Label id="lblPlacaRemolque2" runat="server" Text="Placa remolque 2" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" Text="No. económico remolque 2" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" />
    <asp:Label id="lblNombreOperador" runat="server" Text="Nombre del operador" />
    <asp:TextBox id="txtNombreOperador" runat="server" />
    <asp:Label id="lblObsNotas" runat="server" Text="Observación y notas" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblDocumentos" runat="server" Text="Documentos" />
    <asp:Label id="lblDocumento" runat="server" Text="Documento" />
    <asp:TextBox id="txtDocumento" runat="server" ReadOnly="True" />
    <input type="submit" value="Documento de entrada" id="cmdDoctoEntrada" runat="server" />
    <input type="submit" value="Documento de salida" id="cmdDoctoSalida" runat="server" />
    <input type="submit" value="Embarque" id="cmdEmbarque" runat="server" />
    <asp:TextBox id="txtTipoDocumento" runat="server" style="display:none" />
    <asp:TextBox id="txtURLOrigen" runat="server" style="display:none" />
    <asp:TextBox id="txtAsignaAnden" runat="server" style="display:none" />
    <asp:TextBox id="txtAsociaDoctoIngreso" runat="server" style="display:none" />
    <asp:TextBox id="txtAsociaDoctoSalida" runat="server" style="display:none" />
    <asp:TextBox id="txtAsociaEmbarque" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEstadoCita" runat="server" style="display:none" />
    <asp:TextBox id="txtModificaIncumplida" runat="server" style="display:none" />
    <asp:TextBox id="txtEliminaIncumplida" runat="server" style="display:none" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Manda mail" id="cmdMandaMail" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Alta cita" id="cmdAltaCita" runat="server" onclick="location.href='/LORSANIX/Cita/cit_TipoRecepcion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Cita/cit_CitaTransporte.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Cita/cit_CitaTransporte.aspx'" />
</form>
</body>
</html>
