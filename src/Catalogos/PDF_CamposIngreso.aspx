<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PDF_CamposIngreso" %>
<html>
<head><title>Campos de ingreso de la plantilla PDF</title></head>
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
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx' + location.search + ''" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx' + location.search + ''" />
</form>
</body>
</html>
