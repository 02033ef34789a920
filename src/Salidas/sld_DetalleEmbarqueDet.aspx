<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_DetalleEmbarqueDet" %>
<html>
<head><title>Consulta de detalle de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Estado embarque <asp:TextBox id="txtEstadoEmbarqueID" runat="server" />
    Tipo agrupacion <asp:TextBox id="txtTipoAgrupacionID" runat="server" />
    Nombre tipo agrupacion <asp:TextBox id="txtNombreTipoAgrupacion" runat="server" />
    Detalle embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    <asp:Label id="lblPlacas" runat="server" />
    Placas <asp:TextBox id="txtPlacas" runat="server" />
    <asp:Label id="lblNumeroEconomico" runat="server" />
    Numero economico <asp:TextBox id="txtNumeroEconomico" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    Observación <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Nombre estado embarque <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    Tipo transporte <asp:TextBox id="txtTipoTransporteID" runat="server" />
    Unidad transporte <asp:TextBox id="txtUnidadTransporteID" runat="server" />
    Nombre unidad transporte <asp:TextBox id="txtNombreUnidadTransporte" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    Tipo secuencia carga <asp:TextBox id="txtIDTipoSecuenciaCarga" runat="server" />
    Nombre tipo secuencia carga <asp:TextBox id="txtNombreTipoSecuenciaCarga" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Area <asp:TextBox id="txtIDArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    Pos x <asp:TextBox id="txtPosX" runat="server" />
    Pos y <asp:TextBox id="txtPosY" runat="server" />
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    Nombre tipo transporte <asp:TextBox id="txtNombreTipoTransporte" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    Nombre estado surtido <asp:TextBox id="txtNombreEstadoSurtido" runat="server" />
    Estado surtido <asp:TextBox id="txtIDEstadoSurtido" runat="server" />
    Nombre estado presurtido <asp:TextBox id="txtNombreEstadoPresurtido" runat="server" />
    Nombre estado carga <asp:TextBox id="txtNombreEstadoCarga" runat="server" />
    Estado carga <asp:TextBox id="txtIDEstadoCarga" runat="server" />
    Nombre estado empaque <asp:TextBox id="txtNombreEstadoEmpaque" runat="server" />
    Estado empaque <asp:TextBox id="txtIDEstadoEmpaque" runat="server" />
    Multiple anden <asp:DropDownList id="ddlMultipleAnden" runat="server" />
    Tipo embarque <asp:TextBox id="txtTipoEmbarqueID" runat="server" />
    Estado presurtido <asp:TextBox id="txtIDEstadoPresurtido" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Factor volumen <asp:TextBox id="txtFactorVolumen" runat="server" />
    Factor peso <asp:TextBox id="txtFactorPeso" runat="server" />
    Aplica surtido consolidado <asp:DropDownList id="ddlAplicaSurtidoConsolidado" runat="server" />
    Carga camion <asp:DropDownList id="ddlCargaCamion" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Carga piso <asp:DropDownList id="ddlCargaPiso" runat="server" />
    Nombre tipo carga camion <asp:TextBox id="txtNombreTipoCargaCamion" runat="server" />
    Tipo carga camion <asp:TextBox id="txtIDTipoCargaCamion" runat="server" />
    Cierra embarque automatico <asp:DropDownList id="ddlCierraEmbarqueAutomatico" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
