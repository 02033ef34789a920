<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EtiquetaSalida" %>
<html>
<head><title>Etiquetas de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtBodegaDesc" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="DS.IDDocumentoSalida" DataNavigateUrlField="IDDocumentoSalida" DataNavigateUrlFormatString="/LORSANIX/Salidas/sld_EtiquetaSalidaDet.aspx?IDDocumentoSalida={0}" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="IDTipoSalida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
