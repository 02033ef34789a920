<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_ExportacionArchivoXML" %>
<html>
<head><title>Exportación de archivos XML</title>
<script type="text/javascript">
    function _datosCompletos() { return document.Form1.DDLTipoDocumento.value != ''; }
</script>
</head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Tipo de documento <asp:DropDownList id="DDLTipoDocumento" runat="server" AutoPostBack="True" />
    Del <asp:TextBox id="fecdel" runat="server" />
    <input type="button" value="Del" id="cmdfecdel" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=fecdel', 'Calendario', 'width=400,height=300')" />
    Al <asp:TextBox id="fecal" runat="server" />
    <input type="button" value="Al" id="cmdfecal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=fecal', 'Calendario', 'width=400,height=300')" />
    <asp:Button id="cmdAplicar" runat="server" Text="Aplicar" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="ID" HeaderText="ID" />
            <asp:TemplateColumn HeaderText="Exportar"><ItemTemplate> <asp:CheckBox id="chkExporta" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Button id="cmdEjecuta" runat="server" Text="Ejecuta" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
