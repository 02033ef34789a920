<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_CitaTransporteDet" %>
<html>
<head><title>Detalle de la cita de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Cita <asp:TextBox id="txtIDCitaTransporte" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Estado de cita <asp:TextBox id="txtIDEstadoCita" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoCita" runat="server" ReadOnly="True" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    Unidad de transporte <asp:TextBox id="txtIDUnidadTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUnidadTransporte" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Periodo <asp:TextBox id="txtIDPeriodoCita" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombrePeriodoCita" runat="server" ReadOnly="True" />
    Fecha hora inicio <asp:TextBox id="txtFechaHoraInicio" runat="server" ReadOnly="True" />
    Fecha hora fin <asp:TextBox id="txtFechaHoraFin" runat="server" ReadOnly="True" />
    Fecha hora entrada <asp:TextBox id="txtFechaHoraEntrada" runat="server" ReadOnly="True" />
    Unidad de tiempo <asp:TextBox id="txtIDUnidadTiempo" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUnidadTiempo" runat="server" ReadOnly="True" />
    Tiempo de tolerancia <asp:TextBox id="txtTiempoTolerancia" runat="server" ReadOnly="True" />
    Nombre del operador <asp:TextBox id="txtNombreOperador" runat="server" ReadOnly="True" />
    Placa tractor <asp:TextBox id="txtPlacaTractor" runat="server" ReadOnly="True" />
    No. económico tractor <asp:TextBox id="txtNoEcoTractor" runat="server" ReadOnly="True" />
    Placa remolque 1 <asp:TextBox id="txtPlacaRemolque1" runat="server" ReadOnly="True" />
    No. económico remolque 1 <asp:TextBox id="txtNoEcoRemolque1" runat="server" ReadOnly="True" />
    Placa remolque 2 <asp:TextBox id="txtPlacaRemolque2" runat="server" ReadOnly="True" />
    No. económico remolque 2 <asp:TextBox id="txtNoEcoRemolque2" runat="server" ReadOnly="True" />
    Observación <asp:TextBox id="txtObservacion" runat="server" ReadOnly="True" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" ReadOnly="True" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" ReadOnly="True" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Cita/cit_CitaTransporte.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Cita/cit_CitaTransporte.aspx'" />
</form>
</body>
</html>
