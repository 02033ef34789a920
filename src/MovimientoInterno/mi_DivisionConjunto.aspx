<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_DivisionConjunto" %>
<html>
<head><title>mi_DivisionConjunto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtIDConjuntoADividir" runat="server" />
    <asp:TextBox id="txtCantidadDividir" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" />
            <asp:BoundColumn DataField="LoteInterno" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" />
            <asp:BoundColumn DataField="Cantidad" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" ButtonType="PushButton" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdConjunto" id="cmdConjunto" runat="server" />
    <input type="submit" value="cmdDocumentoReferencia" id="cmdDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <input type="submit" value="cmdUbicacion" id="cmdUbicacion" runat="server" />
    <input type="submit" value="cmdLoteInterno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdDividir" id="cmdDividir" runat="server" />
    <input type="submit" value="cmdObservacion" id="cmdObservacion" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
