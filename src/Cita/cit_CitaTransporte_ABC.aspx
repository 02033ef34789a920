<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_CitaTransporte_ABC" %>
<html>
<head><title>cit_CitaTransporte_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <input type="submit" value="cmdAltaCita" id="cmdAltaCita" runat="server" />
    <asp:Calendar id="Calendario1" runat="server" />
    <asp:DataGrid id="DGHoraroDia" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtURLOrigen" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:TextBox id="txtIDPeriodoCita" runat="server" />
    <asp:TextBox id="txtAsignaAnden" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtPeriodo" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDTipoRecepcion" runat="server" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" />
    <asp:TextBox id="txtFechaCita" runat="server" />
    <asp:TextBox id="txtFechaHoraInicio" runat="server" />
    <asp:TextBox id="txtFechaHoraFin" runat="server" />
    <asp:Label id="lblTransporte" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" />
    <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" />
    <asp:Label id="lblUnidadTransporte" runat="server" />
    <asp:TextBox id="txtIDUnidadTransporte" runat="server" />
    <asp:TextBox id="txtNombreUnidadTransporte" runat="server" />
    <asp:Label id="lblDatosCita" runat="server" />
    <asp:Label id="lblOrigen" runat="server" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <asp:Label id="lblDestino" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:Label id="lblDatosTransporte" runat="server" />
    <asp:Label id="lblPlacaTractor" runat="server" />
    <asp:TextBox id="txtPlacaTractor" runat="server" />
    <asp:TextBox id="txtIDCitaTransporte" runat="server" />
    <asp:TextBox id="txtAsociaDoctoIngreso" runat="server" />
    <asp:TextBox id="txtAsociaDoctoSalida" runat="server" />
    <asp:TextBox id="txtAsociaEmbarque" runat="server" />
    <asp:TextBox id="txtIDEstadoCita" runat="server" />
    <asp:TextBox id="txtModificaIncumplida" runat="server" />
    <asp:Label id="lblNoEcoTractor" runat="server" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" />
    <asp:Label id="lblPlacaRemolque1" runat="server" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" />
    <asp:Label id="lblPlacaRemolque2" runat="server" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" />
    <asp:Label id="lblNombreOperador" runat="server" />
    <asp:TextBox id="txtNombreOperador" runat="server" />
    <asp:Label id="lblObsNotas" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblDocumentos" runat="server" />
    <asp:Label id="lblAndenHorario" runat="server" />
    <asp:Label id="lblDocumento" runat="server" />
    <asp:TextBox id="txtDocumento" runat="server" />
    <asp:TextBox id="txtTipoDocumento" runat="server" />
    <asp:Label id="lblAnden" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdTipoRecepcion" id="cmdTipoRecepcion" runat="server" />
    <input type="submit" value="cmdFechaCita" id="cmdFechaCita" runat="server" />
    <input type="submit" value="cmdTipoTransporte" id="cmdTipoTransporte" runat="server" />
    <input type="button" value="Unidad de transporte" id="cmdUnidadTransporte" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadTransporte.aspx?TipoTransporteID=' + document.Form1.txtIDTipoTransporte.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="cmdOrigen" id="cmdOrigen" runat="server" />
    <input type="submit" value="cmdDestino" id="cmdDestino" runat="server" />
    <input type="submit" value="cmdDoctoEntrada" id="cmdDoctoEntrada" runat="server" />
    <input type="submit" value="cmdDoctoSalida" id="cmdDoctoSalida" runat="server" />
    <input type="submit" value="cmdEmbarque" id="cmdEmbarque" runat="server" />
    <input type="submit" value="cmdAnden" id="cmdAnden" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdMandaMail" id="cmdMandaMail" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <asp:TextBox id="txtEliminaIncumplida" runat="server" />
    <asp:Label id="lblCitaTransporte" runat="server" />
</form>
</body>
</html>
