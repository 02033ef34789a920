<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EtiquetaSalida" %>
<html>
<head><title>sld_EtiquetaSalida</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDDocumentoSalida" HeaderText="Documento" SortExpression="DS.IDDocumentoSalida" DataNavigateUrlField="IDDocumentoSalida" DataNavigateUrlFormatString="/LORSANIX/Salidas/sld_EtiquetaSalidaDet.aspx?IDDocumentoSalida={0}" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="IDTipoSalida" HeaderText="Tipo Salida" SortExpression="IDTipoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="Nombre Tipo Salida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Nombre Destino" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodegaID" id="cmdBodegaID" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
