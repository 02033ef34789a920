<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_DetalleEmbarqueDet" %>
<html>
<head><title>Consulta de detalle de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Estado del embarque <asp:TextBox id="txtEstadoEmbarqueID" runat="server" />
    Tipo de agrupación <asp:TextBox id="txtTipoAgrupacionID" runat="server" />
    <asp:TextBox id="txtNombreTipoAgrupacion" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    <asp:Label id="lblPlacas" runat="server" />
    Placas <asp:TextBox id="txtPlacas" runat="server" />
    <asp:Label id="lblNumeroEconomico" runat="server" />
    Número económico <asp:TextBox id="txtNumeroEconomico" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    Observación <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Nombre del estado del embarque <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    Tipo de transporte <asp:TextBox id="txtTipoTransporteID" runat="server" />
    Unidad de transporte <asp:TextBox id="txtUnidadTransporteID" runat="server" />
    <asp:TextBox id="txtNombreUnidadTransporte" runat="server" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    Tipo de secuencia de carga <asp:TextBox id="txtIDTipoSecuenciaCarga" runat="server" />
    <asp:TextBox id="txtNombreTipoSecuenciaCarga" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    Posición X <asp:TextBox id="txtPosX" runat="server" />
    Posición Y <asp:TextBox id="txtPosY" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoSurtido" runat="server" />
    Estado de surtido <asp:TextBox id="txtIDEstadoSurtido" runat="server" />
    <asp:TextBox id="txtNombreEstadoPresurtido" runat="server" />
    <asp:TextBox id="txtNombreEstadoCarga" runat="server" />
    Estado de carga <asp:TextBox id="txtIDEstadoCarga" runat="server" />
    <asp:TextBox id="txtNombreEstadoEmpaque" runat="server" />
    Estado de empaque <asp:TextBox id="txtIDEstadoEmpaque" runat="server" />
    Múltiple andén <asp:DropDownList id="ddlMultipleAnden" runat="server" />
    Tipo de embarque <asp:TextBox id="txtTipoEmbarqueID" runat="server" />
    Estado de presurtido <asp:TextBox id="txtIDEstadoPresurtido" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Factor volumen <asp:TextBox id="txtFactorVolumen" runat="server" />
    Factor peso <asp:TextBox id="txtFactorPeso" runat="server" />
    Aplica surtido consolidado <asp:DropDownList id="ddlAplicaSurtidoConsolidado" runat="server" />
    Carga en camión <asp:DropDownList id="ddlCargaCamion" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Carga en piso <asp:DropDownList id="ddlCargaPiso" runat="server" />
    <asp:TextBox id="txtNombreTipoCargaCamion" runat="server" />
    Tipo de carga de camión <asp:TextBox id="txtIDTipoCargaCamion" runat="server" />
    Cierra embarque automático <asp:DropDownList id="ddlCierraEmbarqueAutomatico" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
