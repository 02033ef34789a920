<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_AcuseRecibo" %>
<html>
<head><title>ent_AcuseRecibo</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento" SortExpression="RDI.IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="Origen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="Tipo Ingreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="Estado" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="Nombre" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="Patios" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblDesgloseFactura" runat="server" Text="NO" Visible="False" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdAnden" id="cmdAnden" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdAcuse" id="cmdAcuse" runat="server" />
    <asp:TextBox id="txtIDRecepcion" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="texbox" runat="server" AutoPostBack="True" />
    <input type="submit" value="cmdLiberaAnden" id="cmdLiberaAnden" runat="server" />
    <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    <asp:TextBox id="txtLibera" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtProyecto" runat="server" />
    <input type="submit" value="cmdObservacion" id="cmdObservacion" runat="server" />
</form>
</body>
</html>
