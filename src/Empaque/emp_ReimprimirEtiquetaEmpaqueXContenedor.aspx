<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_ReimprimirEtiquetaEmpaqueXContenedor" %>
<html>
<head><title>emp_ReimprimirEtiquetaEmpaqueXContenedor</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="Embarque" />
            <asp:BoundColumn DataField="EtiquetaEmpaque" HeaderText="Etiqueta Empaque" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="Documento" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="DocumentoAlternativo" HeaderText="Documento Alternativo" />
            <asp:TemplateColumn HeaderText="Reimprimir">
                <ItemTemplate> <asp:CheckBox id="chkReimprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Button id="cmdReimprimeEtiquetas" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblOrdena" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
