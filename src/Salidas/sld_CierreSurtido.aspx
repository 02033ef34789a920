<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierreSurtido" %>
<html>
<head><title>Cierre de surtido</title>
<script type="text/javascript">
function _ingresaObservacionEmbarque(IDEmbarque) {
    window.open('/LORSANIX/Salidas/sld_AcuseSalidaObservaciones.aspx?IDEmbarque=' + encodeURIComponent(IDEmbarque), 'Observaciones', 'width=500,height=400,scrollbars=yes');
    return false;
}
</script>
</head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    Tipo de agrupación <asp:DropDownList id="ddlTipoAgrupacion" runat="server" />
    Tipo de secuencia de carga <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" Text="Peso / Volumen" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" Text="/" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" Text="Tipo de transporte" />
    <asp:TextBox id="txtTipoUnidadID" runat="server" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:TextBox id="txtTipoUnidadIDAnt" runat="server" />
    <input type="button" value="Tipo de transporte" id="cmdTipoUnidadID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTransporte')" />
    <asp:Label id="lblUnidadTransporte" runat="server" Text="Unidad de transporte" />
    <asp:TextBox id="txtUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadDesc" runat="server" />
    <asp:TextBox id="txtUnidadIDAnt" runat="server" />
    <input type="button" value="Unidad de transporte" id="cmdUnidadID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadTransporte.aspx?TipoTransporteID=' + document.Form1.txtTipoUnidadID.value)" />
    Base de datos del host <asp:TextBox id="txtBDHost" runat="server" />
    <asp:RadioButtonList id="rblTipo" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Cierre" id="cmdCierre" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" />
    <input type="button" value="Guía" id="cmdGuia" runat="server" onclick="window.open('/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=' + encodeURIComponent(document.Form1.txtEmbarque.value) + '&IDDetalleEmbarque=' + document.Form1.txtDetEmbarque.value, 'Guia', 'width=800,height=600,scrollbars=yes')" />
    <input type="button" value="Generar surtido" id="cmdGenerarSurtido" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_CierreEmbarques.aspx?BodegaID=' + document.Form1.txtBodegaID.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
</form>
</body>
</html>
