<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReimpresionConjunto" %>
<html>
<head><title>ent_ReimpresionConjunto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" />
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <input type="submit" value="cmdUbicacion" id="cmdUbicacion" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdDocumentoReferencia" id="cmdDocumentoReferencia" runat="server" />
    <input type="submit" value="cmdConjunto" id="cmdConjunto" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:DropDownList id="ddlIDImpresora" runat="server" />
</form>
</body>
</html>
