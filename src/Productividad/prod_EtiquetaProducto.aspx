<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_EtiquetaProducto" %>
<html>
<head><title>prod_EtiquetaProducto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="Compania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:TemplateColumn HeaderText="Etiquetas">
                <ItemTemplate> <asp:TextBox id="txtGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdTipo" id="cmdTipo" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" />
    <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" />
    <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" />
    <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="submit" value="cmdDivision" id="cmdDivision" runat="server" />
    <input type="submit" value="cmdGrupo" id="cmdGrupo" runat="server" />
    <input type="submit" value="cmdFamilia" id="cmdFamilia" runat="server" />
    <input type="submit" value="cmdLinea" id="cmdLinea" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
</form>
</body>
</html>
