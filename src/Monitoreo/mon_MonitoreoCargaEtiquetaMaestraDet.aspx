<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoCargaEtiquetaMaestraDet" %>
<html>
<head><title>Carga de la etiqueta maestra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle de embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" ReadOnly="True" />
    Estado del registro de surtido <asp:TextBox id="txtIDEstadoRegistroSurtido" runat="server" />
    <input type="button" value="..." id="cmdEstadoRegistroSurtido" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoRegistroSurtido', 'Estado', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoRegistroSurtido" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="submit" value="Llevar al andén" id="cmdLlevarAnden" runat="server" />
    <input type="submit" value="Registra carga" id="cmdRegistraCarga" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="Submit1" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" />
            <asp:BoundColumn DataField="IDUbicacionDestino" HeaderText="IDUbicacionDestino" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:BoundColumn DataField="IDEstadoRegistroSurtido" HeaderText="IDEstadoRegistroSurtido" SortExpression="IDEstadoRegistroSurtido" />
            <asp:BoundColumn DataField="NombreEstadoRegistroSurtido" HeaderText="NombreEstadoRegistroSurtido" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
