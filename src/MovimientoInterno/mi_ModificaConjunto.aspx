<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_ModificaConjunto" %>
<html>
<head><title>mi_ModificaConjunto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <input type="submit" value="cmdConjunto" id="cmdConjunto" runat="server" />
    <asp:TextBox id="txtIDConjuntoEditar" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdDocumentoReferencia" id="cmdDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="submit" value="cmdUbicacion" id="cmdUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <input type="submit" value="cmdLoteInterno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <input type="submit" value="cmdFechaCaducidad" id="cmdFechaCaducidad" runat="server" />
    <asp:TextBox id="txtFechaFabricacion" runat="server" />
    <input type="submit" value="Button1" id="Button1" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <asp:TextBox id="txtIDRecepcionTransporte" runat="server" />
    <asp:TextBox id="txtDestinoID" runat="server" />
    <asp:TextBox id="txtDestinoDesc" runat="server" />
    <input type="submit" value="cmdDestino" id="cmdDestino" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    <input type="submit" value="cmdTipoContenedor" id="cmdTipoContenedor" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="cmdEditar" id="cmdEditar" runat="server" />
    <asp:CheckBox id="chkAsigAll" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDTipoContenedor" />
            <asp:BoundColumn DataField="LoteInterno" />
            <asp:BoundColumn DataField="Cantidad" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
            <asp:TemplateColumn><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
