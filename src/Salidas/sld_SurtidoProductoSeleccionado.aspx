<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoProductoSeleccionado" %>
<html>
<head><title>Surtido de Producto Seleccionado</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDDocumentoSalida" HeaderText="Documento" SortExpression="DS.IDDocumentoSalida" DataNavigateUrlField="IDDocumentoSalida" DataNavigateUrlFormatString="/LORSANIX/Salidas/sld_SurtidoProductoSeleccionadoDet.aspx?IDDocumentoSalida={0}" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="Tipo de salida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Destino" SortExpression="IDDestino" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodegaID" id="cmdBodegaID" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtNombreEquipo" runat="server" />
    <asp:TextBox id="txtIDEquipo" runat="server" />
    <input type="submit" value="cmdEquipo" id="cmdEquipo" runat="server" />
</form>
</body>
</html>
