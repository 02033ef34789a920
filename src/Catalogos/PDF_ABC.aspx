<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PDF_ABC" %>
<html>
<head><title>Plantilla PDF</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    PDF <asp:TextBox id="txtIDPDF" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Tipo de PDF <asp:TextBox id="txtIDTipoPDF" runat="server" />
    <input type="button" value="Tipo de PDF" id="cmdTipoPDF" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoPDF', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoPDF" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <input type="button" value="Compañía" id="cmdCompania" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Compania', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Copias X <asp:TextBox id="txtCopiasX" runat="server" />
    Copias Y <asp:TextBox id="txtCopiasY" runat="server" />
    Líneas de detalle <asp:TextBox id="txtLineasDetalle" runat="server" />
    Consulta <asp:TextBox id="txtConsulta" runat="server" TextMode="MultiLine" Rows="6" Columns="80" />
    <asp:Image id="ImgEtiqueta" runat="server" />
    <asp:Label id="Seleciona" runat="server" Text="SELECT" style="display:none" />
    <asp:Label id="lblCampos" runat="server" style="display:none" />
    <asp:Label id="From" runat="server" Text="FROM" style="display:none" />
    <asp:Label id="Where" runat="server" style="display:none" />
    <asp:Label id="Group" runat="server" Text="GROUP BY" style="display:none" />
    <input type="button" value="Detalles" id="cmdDetalles" runat="server" disabled="disabled" onclick="location.href='/LORSANIX/Catalogos/DetallePDF.aspx?IDPDF=' + document.Form1.txtIDPDF.value + '&IDTipoPDF=' + document.Form1.txtIDTipoPDF.value" />
    <asp:LinkButton id="lnkIng" runat="server" Text="Campos de ingreso" OnClientClick="location.href='/LORSANIX/Catalogos/PDF_CamposIngreso.aspx' + location.search; return false;" />
    <asp:LinkButton id="lnkSal" runat="server" Text="Campos de salida" OnClientClick="location.href='/LORSANIX/Catalogos/PDF_CamposSalida.aspx' + location.search; return false;" />
    Documento <asp:DropDownList id="ddlDocumento" runat="server" AutoPostBack="True">
        <asp:ListItem Value="0" Text="Ingreso" />
        <asp:ListItem Value="1" Text="Salida" />
    </asp:DropDownList>
    Documento <asp:RadioButtonList id="rblDocto" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="Ingreso" Text="Ingreso" Selected="True" />
        <asp:ListItem Value="Salida" Text="Salida" />
    </asp:RadioButtonList>
    <asp:Panel id="pnlIngreso" runat="server">
        <asp:CheckBox id="chkIDDI" runat="server" Text="IDDI" />
        <asp:CheckBox id="chkidBodega" runat="server" Text="idBodega" />
        <asp:CheckBox id="chknombodega" runat="server" Text="nombodega" />
        <asp:CheckBox id="chkidcompania" runat="server" Text="idcompania" />
        <asp:CheckBox id="chknombrecompania" runat="server" Text="nombrecompania" />
        <asp:CheckBox id="chkidtipoingreso" runat="server" Text="idtipoingreso" />
        <asp:CheckBox id="chkNombretipoingreso" runat="server" Text="Nombretipoingreso" />
        <asp:CheckBox id="chkOrigen" runat="server" Text="Origen" />
        <asp:CheckBox id="chkNombreOrigen" runat="server" Text="NombreOrigen" />
        <asp:CheckBox id="chkDoctoRef" runat="server" Text="DoctoRef" />
        <asp:CheckBox id="chkDoctoAlt" runat="server" Text="DoctoAlt" />
        <asp:CheckBox id="chkFechaDocto" runat="server" Text="FechaDocto" />
        <asp:CheckBox id="chkFechaFin" runat="server" Text="FechaFin" />
        <asp:CheckBox id="chkObsCab" runat="server" Text="ObsCab" />
        <asp:CheckBox id="chkNota1Cab" runat="server" Text="Nota1Cab" />
        <asp:CheckBox id="chkNota2Cab" runat="server" Text="Nota2Cab" />
        <asp:CheckBox id="chkIDDetDI" runat="server" Text="IDDetDI" />
        <asp:CheckBox id="chkIDProducto" runat="server" Text="IDProducto" />
        <asp:CheckBox id="chkNombreProd" runat="server" Text="NombreProd" />
        <asp:CheckBox id="chkLFab" runat="server" Text="LFab" />
        <asp:CheckBox id="chkLProv" runat="server" Text="LProv" />
        <asp:CheckBox id="chkCantPedida" runat="server" Text="CantPedida" />
        <asp:CheckBox id="chkCantRec" runat="server" Text="CantRec" />
        <asp:CheckBox id="chkObsDet" runat="server" Text="ObsDet" />
        <asp:CheckBox id="chkNota1Det" runat="server" Text="Nota1Det" />
        <asp:CheckBox id="chkNota2Det" runat="server" Text="Nota2Det" />
        <asp:CheckBox id="chkIDEdoCal" runat="server" Text="IDEdoCal" />
        <asp:CheckBox id="chkNombreEdoCal" runat="server" Text="NombreEdoCal" />
        <asp:CheckBox id="chkConjunto" runat="server" Text="Conjunto" />
        <asp:CheckBox id="chkFechaHora" runat="server" Text="FechaHora" />
        <asp:CheckBox id="chkIDUsuario" runat="server" Text="IDUsuario" />
        <asp:CheckBox id="chkIDEstadoCalidadTC" runat="server" Text="IDEstadoCalidadTC" />
        <asp:CheckBox id="chkIDProductoTC" runat="server" Text="IDProductoTC" />
        <asp:CheckBox id="chkLoteInternoTC" runat="server" Text="LoteInternoTC" />
        <asp:CheckBox id="chkLoteFabricanteTC" runat="server" Text="LoteFabricanteTC" />
        <asp:CheckBox id="chkLoteProveedorTC" runat="server" Text="LoteProveedorTC" />
        <asp:CheckBox id="chkCantidadTC" runat="server" Text="CantidadTC" />
        <asp:CheckBox id="chkObservacionTC" runat="server" Text="ObservacionTC" />
        <asp:CheckBox id="chkNota1TC" runat="server" Text="Nota1TC" />
        <asp:CheckBox id="chkNota2TC" runat="server" Text="Nota2TC" />
        <asp:CheckBox id="chkPedimento" runat="server" Text="Pedimento" />
        <asp:CheckBox id="chkFechaPedimento" runat="server" Text="FechaPedimento" />
        <asp:Button id="cmdArmar" runat="server" Text="Armar" />
        <asp:Button id="cmdLimpiar" runat="server" Text="Limpiar" />
    </asp:Panel>
    <asp:Panel id="pnlSalida" runat="server" Visible="False">
        <asp:CheckBox id="chkIDDS" runat="server" Text="IDDS" />
        <asp:CheckBox id="chkIDBodegaDs" runat="server" Text="IDBodegaDs" />
        <asp:CheckBox id="chkNomBodegaDS" runat="server" Text="NomBodegaDS" />
        <asp:CheckBox id="chkIDCompDS" runat="server" Text="IDCompDS" />
        <asp:CheckBox id="chkNomCompaniaDs" runat="server" Text="NomCompaniaDs" />
        <asp:CheckBox id="chkTipoSalidaDS" runat="server" Text="TipoSalidaDS" />
        <asp:CheckBox id="chkNombreSalDS" runat="server" Text="NombreSalDS" />
        <asp:CheckBox id="chkIDDestDS" runat="server" Text="IDDestDS" />
        <asp:CheckBox id="chkNomDest" runat="server" Text="NomDest" />
        <asp:CheckBox id="chkDocRefDS" runat="server" Text="DocRefDS" />
        <asp:CheckBox id="chkDocAltDS" runat="server" Text="DocAltDS" />
        <asp:CheckBox id="chkFechaDocDS" runat="server" Text="FechaDocDS" />
        <asp:CheckBox id="chkFecFinDS" runat="server" Text="FecFinDS" />
        <asp:CheckBox id="chkObsDS" runat="server" Text="ObsDS" />
        <asp:CheckBox id="chkNota1DS" runat="server" Text="Nota1DS" />
        <asp:CheckBox id="chkNota2DS" runat="server" Text="Nota2DS" />
        <asp:CheckBox id="chkDetDS" runat="server" Text="DetDS" />
        <asp:CheckBox id="chkIDProductoDS" runat="server" Text="IDProductoDS" />
        <asp:CheckBox id="chkNomProductoDS" runat="server" Text="NomProductoDS" />
        <asp:CheckBox id="chkTipoLoteDS" runat="server" Text="TipoLoteDS" />
        <asp:CheckBox id="chkLoteDS" runat="server" Text="LoteDS" />
        <asp:CheckBox id="chkCantReqDS" runat="server" Text="CantReqDS" />
        <asp:CheckBox id="chkCantSurtDS" runat="server" Text="CantSurtDS" />
        <asp:CheckBox id="chkObsDetDS" runat="server" Text="ObsDetDS" />
        <asp:CheckBox id="chkNota1DetDS" runat="server" Text="Nota1DetDS" />
        <asp:CheckBox id="chkNota2DetDS" runat="server" Text="Nota2DetDS" />
        <asp:CheckBox id="chkIDEdoCalDS" runat="server" Text="IDEdoCalDS" />
        <asp:CheckBox id="chkNombreEdoCalDS" runat="server" Text="NombreEdoCalDS" />
        <asp:CheckBox id="chkIDEmbarqueDS" runat="server" Text="IDEmbarqueDS" />
        <asp:CheckBox id="chkConjuntoDS" runat="server" Text="ConjuntoDS" />
        <asp:CheckBox id="chkFechaHoraDS" runat="server" Text="FechaHoraDS" />
        <asp:CheckBox id="chkUsuarioDS" runat="server" Text="UsuarioDS" />
        <asp:CheckBox id="chkEdoCalDS" runat="server" Text="EdoCalDS" />
        <asp:CheckBox id="chkIDProdDS" runat="server" Text="IDProdDS" />
        <asp:CheckBox id="chkLIntDS" runat="server" Text="LIntDS" />
        <asp:CheckBox id="chkLFabDSTC" runat="server" Text="LFabDSTC" />
        <asp:CheckBox id="chkLProvDSTC" runat="server" Text="LProvDSTC" />
        <asp:CheckBox id="chkCantidadDS" runat="server" Text="CantidadDS" />
        <asp:CheckBox id="chkObsTCDS" runat="server" Text="ObsTCDS" />
        <asp:CheckBox id="chkNota1TCDS" runat="server" Text="Nota1TCDS" />
        <asp:CheckBox id="chkNota2TCDS" runat="server" Text="Nota2TCDS" />
        <asp:CheckBox id="chkPedimentoDS" runat="server" Text="PedimentoDS" />
        <asp:CheckBox id="chkFechaPedimentoDS" runat="server" Text="FechaPedimentoDS" />
        <asp:Button id="cmdArmarDS" runat="server" Text="Armar" />
        <asp:Button id="cmdLimpiarDS" runat="server" Text="Limpiar" />
    </asp:Panel>
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDFCab.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDFCab.aspx'" />
</form>
</body>
</html>
