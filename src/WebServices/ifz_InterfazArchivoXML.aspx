<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_InterfazArchivoXML" %>
<html>
<head><title>Interfaz por archivo XML</title>
<script type="text/javascript">
    function _datosCompletos() { return document.Form1.File1.value != ''; }
</script>
</head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Tipo de documento <asp:DropDownList id="DDLTipoDocumento" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1">Documento de Ingreso</asp:ListItem>
        <asp:ListItem Value="2">Documento de Salida</asp:ListItem>
    </asp:DropDownList>
    Tipo de ingreso <asp:DropDownList id="DDLTipoIngreso" runat="server" />
    <asp:Button id="cmdAplicar" runat="server" Text="Aplicar" />
    Archivo <input type="file" id="File1" runat="server" />
    <asp:Button id="cmdEjecuta" runat="server" Text="Ejecuta" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
