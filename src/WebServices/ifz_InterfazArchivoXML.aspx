<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_InterfazArchivoXML" %>
<html>
<head><title>Interfaz por archivo XML</title></head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" />
    <asp:DropDownList id="DDLTipoDocumento" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1">Documento de Ingreso</asp:ListItem>
        <asp:ListItem Value="2">Documento de Salida</asp:ListItem>
    </asp:DropDownList>
    <asp:DropDownList id="DDLTipoIngreso" runat="server" />
    <asp:Button id="cmdAplicar" runat="server" Text="Aplicar" />
    <input type="file" id="File1" runat="server" />
    <asp:Button id="cmdEjecuta" runat="server" Text="Importar" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
