<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PDF_CamposSalida" %>
<html>
<head><title>Campos de salida de la plantilla PDF</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    PDF <asp:TextBox id="txtIDPDF" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <input type="button" value="Compañía" id="cmdCompania" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Compania', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Consulta <asp:TextBox id="txtConsulta" runat="server" TextMode="MultiLine" Rows="6" Columns="80" />
    <asp:Image id="ImgEtiqueta" runat="server" />
    <asp:Label id="Seleciona" runat="server" Text="SELECT" style="display:none" />
    <asp:Label id="lblCampos" runat="server" style="display:none" />
    <asp:Label id="From" runat="server" Text="FROM" style="display:none" />
    <asp:Label id="Where" runat="server" style="display:none" />
    <asp:Label id="Group" runat="server" Text="GROUP BY" style="display:none" />
    Documento <asp:RadioButtonList id="rblDocto" runat="server" RepeatDirection="Horizontal">
        <asp:ListItem Value="Ingreso" Text="Ingreso" />
        <asp:ListItem Value="Salida" Text="Salida" Selected="True" />
    </asp:RadioButtonList>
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
    <asp:Button id="cmdArmar" runat="server" Text="Armar" />
    <asp:Button id="cmdLimpiar" runat="server" Text="Limpiar" />
    <asp:Button id="cmdArmarDS" runat="server" Text="Armar" />
    <asp:Button id="cmdLimpiarDS" runat="server" Text="Limpiar" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx' + location.search + ''" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx' + location.search + ''" />
</form>
</body>
</html>
