<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_CambioCalidad" %>
<html>
<head><title>Cambios de calidad</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="Compañía" />
            <asp:BoundColumn DataField="IDEstadoCalidadOrigen" HeaderText="Estado de calidad origen" SortExpression="IDEstadoCalidadOrigen" />
            <asp:BoundColumn DataField="IDEstadoCalidadDestino" HeaderText="Estado de calidad destino" SortExpression="IDEstadoCalidadDestino" />
            <asp:BoundColumn DataField="TipoMovimiento" HeaderText="Tipo de movimiento" SortExpression="TipoMovimiento" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Control de calidad" id="cmdControlCalidad" runat="server" onclick="location.href='/LORSANIX/MovimientoInterno/mi_ControlCalidad.aspx'" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEdoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEdoCalidad" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEdoCalidad" runat="server" />
</form>
</body>
</html>
