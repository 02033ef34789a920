<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_CreaIngresoDetEnAnden" %>
<html>
<head><title>Preingreso en andén</title></head>
<body>
<form id="Form1" runat="server">
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Busqueda <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDDocumentoIngreso" SortExpression="RDI.IDDocumentoIngreso">
                <ItemTemplate><asp:HyperLink id="lnkDocumento" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' NavigateUrl='<%# "/LORSANIX/Entradas/ent_PreingresoDoctoIngreso.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" />
            <asp:BoundColumn DataField="IDRecepcionTransporte" HeaderText="IDRecepcionTransporte" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
            <asp:BoundColumn DataField="IDEstadoRecepcion" HeaderText="IDEstadoRecepcion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtIDBodega.value, 'Anden')" />
    Aplica modulo patios <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
