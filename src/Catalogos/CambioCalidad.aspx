<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CambioCalidad" %>
<html>
<head><title>Cambios de estado de calidad</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEdoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEdoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEdoCalidad" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Control de calidad" id="cmdControlCalidad" runat="server" onclick="location.href='/LORSANIX/Catalogos/CambioCalidad_ABC.aspx?IDBodega=0&IDEstadoCalidadOrigen=0&IDEstadoCalidadDestino=0'" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="IDEstadoCalidadOrigen" HeaderText="IDEstadoCalidadOrigen" SortExpression="IDEstadoCalidadOrigen" />
            <asp:BoundColumn DataField="Nombre1" HeaderText="Nombre1" />
            <asp:TemplateColumn HeaderText="IDEstadoCalidadDestino" SortExpression="IDEstadoCalidadDestino">
                <ItemTemplate><asp:HyperLink id="lnkCambio" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEstadoCalidadDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CambioCalidad_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDEstadoCalidadOrigen=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidadOrigen") + "&IDEstadoCalidadDestino=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidadDestino") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre2" HeaderText="Nombre2" />
            <asp:BoundColumn DataField="TipoMovimiento" HeaderText="TipoMovimiento" SortExpression="TipoMovimiento" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
