<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_AcuseRecibo" %>
<html>
<head><title>Acuse de recibo</title>
<script type="text/javascript">
function _ingresaObservacionTransporte(IDRecepcion) {
    window.open('/LORSANIX/Entradas/ent_AcuseReciboObservaciones.aspx?IDRecepcionTransporte=' + encodeURIComponent(IDRecepcion), 'Observaciones', 'width=500,height=500,scrollbars=yes');
    return false;
}
</script>
</head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="RDI.IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblDesgloseFactura" runat="server" Text="NO" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtIDBodega.value, 'Anden')" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="submit" value="Acuse" id="cmdAcuse" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    texbox <asp:TextBox id="texbox" runat="server" AutoPostBack="True" />
    <input type="submit" value="Libera anden" id="cmdLiberaAnden" runat="server" />
    Aplica modulo patios <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    Libera <asp:TextBox id="txtLibera" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compania <asp:TextBox id="txtNombreCompania" runat="server" />
    Proyecto <asp:TextBox id="txtProyecto" runat="server" />
    <input type="submit" value="Observación" id="cmdObservacion" runat="server" />
</form>
</body>
</html>
