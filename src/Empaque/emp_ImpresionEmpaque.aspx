<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_ImpresionEmpaque" %>
<html>
<head><title>Impresión de empaque</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    Etiqueta de reimpresión <asp:TextBox id="txtIDEtiquetaEmpaqueReimpresion" runat="server" />
    <asp:TextBox id="txtNombreEtiquetaReimpresion" runat="server" />
    <input type="button" value="Etiqueta" id="cmdEtiquetaReimpresion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="Imprimir lista de empaque" id="cmdImprimirListaEmpaque" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDOCUMENTOSALIDA" HeaderText="IDDOCUMENTOSALIDA" />
            <asp:BoundColumn DataField="ETIQUETAMAESTRA" HeaderText="ETIQUETAMAESTRA" />
            <asp:BoundColumn DataField="IDDESTINO" HeaderText="IDDESTINO" />
            <asp:BoundColumn DataField="NOMBREDESTINO" HeaderText="NOMBREDESTINO" />
            <asp:BoundColumn DataField="NOPRODUCTOS" HeaderText="NOPRODUCTOS" />
            <asp:BoundColumn DataField="ETIQUETAEMPAQUE" HeaderText="ETIQUETAEMPAQUE" />
            <asp:BoundColumn DataField="IDTIPOSALIDA" HeaderText="IDTIPOSALIDA" />
            <asp:BoundColumn DataField="IDANDEN" HeaderText="IDANDEN" />
            <asp:BoundColumn DataField="CALLENUMERO" HeaderText="CALLENUMERO" />
            <asp:BoundColumn DataField="COLONIAPOBLACION" HeaderText="COLONIAPOBLACION" />
            <asp:BoundColumn DataField="DELEGACIONMUNICIPIO" HeaderText="DELEGACIONMUNICIPIO" />
            <asp:BoundColumn DataField="ESTADOFEDERATIVO" HeaderText="ESTADOFEDERATIVO" />
            <asp:BoundColumn DataField="CODIGOPOSTAL" HeaderText="CODIGOPOSTAL" />
            <asp:BoundColumn DataField="PESOTEORICO" HeaderText="PESOTEORICO" />
            <asp:BoundColumn DataField="PESOBASCULA" HeaderText="PESOBASCULA" />
            <asp:BoundColumn DataField="NOMBRETIPOSALIDA" HeaderText="NOMBRETIPOSALIDA" />
            <asp:BoundColumn DataField="FECHAHORA" HeaderText="FECHAHORA" />
            <asp:BoundColumn DataField="TELEFONO" HeaderText="TELEFONO" />
            <asp:BoundColumn DataField="RFC" HeaderText="RFC" />
            <asp:BoundColumn DataField="NOMBREBASCULA" HeaderText="NOMBREBASCULA" />
            <asp:BoundColumn DataField="IDEMBARQUE" HeaderText="IDEMBARQUE" />
            <asp:BoundColumn DataField="OBSERVACION" HeaderText="OBSERVACION" />
            <asp:BoundColumn DataField="NOTA1" HeaderText="NOTA1" />
            <asp:BoundColumn DataField="NOTA2" HeaderText="NOTA2" />
            <asp:BoundColumn DataField="FACTURACLIENTE" HeaderText="FACTURACLIENTE" />
            <asp:BoundColumn DataField="USUARIOSURTIO" HeaderText="USUARIOSURTIO" />
            <asp:BoundColumn DataField="IDPRODUCTO" HeaderText="IDPRODUCTO" />
            <asp:BoundColumn DataField="CANTIDAD" HeaderText="CANTIDAD" />
            <asp:TemplateColumn HeaderText="Etiquetas">
                <ItemTemplate><asp:TextBox id="txtGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
