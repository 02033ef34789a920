<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoInventarioProducto" %>
<html>
<head><title>Monitoreo de inventario por producto</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Monitoreo de inventario por producto</h3>
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreB" HeaderText="NombreB" SortExpression="NombreB" />
            <asp:TemplateColumn HeaderText="IDProducto" SortExpression="IDProducto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDProducto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoInventarioProductoDet.aspx?IDBodega=" + Eval("IDBodega") + "&IDCompania=" + Eval("IDCompania") + "&IDProducto=" + Server.UrlEncode(Eval("IDProducto").ToString()) + "&IDEstadoCalidad=" + Eval("IDEstadoCalidad") + "&Tipo=" + txtTipo.Text + "&IDProd=" + Server.UrlEncode(txtIDProducto.Text) + "&IDEdoCalidad=" + txtIDEstadoCalidad.Text + "" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreP" HeaderText="NombreP" SortExpression="Producto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEC" HeaderText="NombreEC" SortExpression="EstadoCalidad" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Todos los productos</asp:ListItem>
        <asp:ListItem Value="2">Productos sin ubicación de andén</asp:ListItem>
        <asp:ListItem Value="3">Productos en ubicación de andén</asp:ListItem>
    </asp:RadioButtonList>
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" ReadOnly="True" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" ReadOnly="True" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" ReadOnly="True" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="División" id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Grupo" id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Familia" id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Línea" id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
