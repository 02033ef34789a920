<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_ModificaArmado" %>
<html>
<head><title>mi_ModificaArmado</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDBodega" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" />
            <asp:BoundColumn DataField="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" />
            <asp:BoundColumn DataField="IDUnidadMedida" />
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
    <input type="submit" value="cmdObservacion" id="cmdObservacion" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdModificar" id="cmdModificar" runat="server" />
    <asp:DropDownList id="ddlArmado" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtCajaXConjuntoAModificar" runat="server" />
    <asp:TextBox id="txtUnidadXCajaAModificar" runat="server" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:TextBox id="txtIDCompaniaConjunto" runat="server" />
    <asp:TextBox id="txtIDProductoConjunto" runat="server" />
    <asp:TextBox id="txtIDOrigenConjunto" runat="server" />
    <asp:TextBox id="txtIDConjuntoAModificar" runat="server" />
    <asp:TextBox id="txtIDDocumentoIngresoConjunto" runat="server" />
    <asp:TextBox id="txtIDTipoIngresoConjunto" runat="server" />
    <asp:TextBox id="txtIDArmado" runat="server" />
    <asp:TextBox id="txtCantidadConjunto" runat="server" />
</form>
</body>
</html>
