<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_ExportacionArchivoXML" %>
<html>
<head><title>ifz_ExportacionArchivoXML</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:DropDownList id="DDLTipoDocumento" runat="server" AutoPostBack="True" />
    <asp:TextBox id="fecdel" runat="server" />
    <input type="submit" value="cmdfecdel" id="cmdfecdel" runat="server" />
    <asp:TextBox id="fecal" runat="server" />
    <input type="submit" value="cmdfecal" id="cmdfecal" runat="server" />
    <asp:Button id="cmdAplicar" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="ID" HeaderText="Documento" />
            <asp:TemplateColumn HeaderText="Exportar"><ItemTemplate> <asp:CheckBox id="chkExporta" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Button id="cmdEjecuta" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
