<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.rec_RecepcionDet" %>
<html>
<head><title>Detalle de la recepción de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    <asp:TextBox id="txtIDRecepcionTransporteFiltro" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Observación <asp:TextBox id="txtObservacion" runat="server" ReadOnly="True" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" ReadOnly="True" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcionTransporte" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" ReadOnly="True" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoRecepcionTransporte" runat="server" ReadOnly="True" />
    Área de cajón <asp:TextBox id="txtIDAreaCajonCajon" runat="server" ReadOnly="True" />
    Pasillo de cajón <asp:TextBox id="txtIDPasilloCajonCajon" runat="server" ReadOnly="True" />
    Lado de cajón <asp:TextBox id="txtIDLadoCajonCajon" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreSubtipoRecepcion" runat="server" ReadOnly="True" />
    Subtipo de recepción <asp:TextBox id="txtIDSubtipoRecepcion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoRecepcion" runat="server" ReadOnly="True" />
    Estado de recepción <asp:TextBox id="txtIDEstadoRecepcion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoOperacion" runat="server" ReadOnly="True" />
    Estado de operación <asp:TextBox id="txtIDEstadoOperacion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUnidadTransporte" runat="server" ReadOnly="True" />
    Unidad de transporte <asp:TextBox id="txtIDUnidadTransporte" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAreaCajonCajon" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombrePasilloCajonCajon" runat="server" ReadOnly="True" />
    Placa tractor <asp:TextBox id="txtPlacaTractor" runat="server" ReadOnly="True" />
    Placa remolque 1 <asp:TextBox id="txtPlacaRemolque1" runat="server" ReadOnly="True" />
    Placa remolque 2 <asp:TextBox id="txtPlacaRemolque2" runat="server" ReadOnly="True" />
    No. económico tractor <asp:TextBox id="txtNoEcoTractor" runat="server" ReadOnly="True" />
    No. económico remolque 1 <asp:TextBox id="txtNoEcoRemolque1" runat="server" ReadOnly="True" />
    No. económico remolque 2 <asp:TextBox id="txtNoEcoRemolque2" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    Área de cajón <asp:TextBox id="txtIDAreaCajon" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAreaCajon" runat="server" ReadOnly="True" />
    Pasillo de cajón <asp:TextBox id="txtIDPasilloCajon" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombrePasilloCajon" runat="server" ReadOnly="True" />
    Lado de cajón <asp:TextBox id="txtIDLadoCajon" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Cita <asp:TextBox id="txtIDCitaTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Cajón <asp:TextBox id="txtIDCajon" runat="server" ReadOnly="True" />
    Nombre del operador <asp:TextBox id="txtNombreOperador" runat="server" ReadOnly="True" />
    Peso <asp:TextBox id="txtPeso" runat="server" ReadOnly="True" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Recepcion/rec_SalidaRecepcion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Recepcion/rec_SalidaRecepcion.aspx'" />
</form>
</body>
</html>
