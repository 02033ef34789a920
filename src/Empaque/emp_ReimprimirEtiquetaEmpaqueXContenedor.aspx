<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_ReimprimirEtiquetaEmpaqueXContenedor" %>
<html>
<head><title>Reimpresión de etiquetas de empaque por contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    Impresora <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" />
            <asp:BoundColumn DataField="EtiquetaEmpaque" HeaderText="EtiquetaEmpaque" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="DocumentoAlternativo" HeaderText="DocumentoAlternativo" />
            <asp:TemplateColumn HeaderText="Reimprimir">
                <ItemTemplate> <asp:CheckBox id="chkReimprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Button id="cmdReimprimeEtiquetas" runat="server" Text="Reimprime etiquetas" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblOrdena" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
