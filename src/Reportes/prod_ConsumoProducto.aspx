<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ConsumoProducto" %>
<html>
<head><title>Consumo de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="Fecha inicial" id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    Tipo de promedio <asp:DropDownList id="ddlTipoPromedio" runat="server" AutoPostBack="True" />
    Periodo <asp:TextBox id="txtValorPeriodo" runat="server" /> <asp:Label id="lblValorPeriodo" runat="server" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="Tipo de producto" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'TipoProducto', 'width=600,height=500,scrollbars=yes')" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" />
    <input type="button" value="División" id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'DivisionProducto', 'width=600,height=500,scrollbars=yes')" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" />
    <input type="button" value="Grupo" id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'GrupoProducto', 'width=600,height=500,scrollbars=yes')" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" />
    <input type="button" value="Familia" id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'FamiliaProducto', 'width=600,height=500,scrollbars=yes')" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    <input type="button" value="Línea de venta" id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'LineaVenta', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Origen', 'width=600,height=500,scrollbars=yes')" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    <asp:RadioButtonList id="rblTipo" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="0" Selected="True">Requerido</asp:ListItem>
        <asp:ListItem Value="1">Consumido</asp:ListItem>
        <asp:ListItem Value="2">Ajuste</asp:ListItem>
    </asp:RadioButtonList>
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Todo</asp:ListItem>
        <asp:ListItem Value="2">Sin ubicación de andén</asp:ListItem>
        <asp:ListItem Value="3">En ubicación de andén</asp:ListItem>
    </asp:RadioButtonList>
    Tipo <asp:TextBox id="txtTipo" runat="server" Text="0" />
    Opción <asp:TextBox id="txtOpcion" runat="server" Text="1" />
    <asp:TextBox id="txtNombreReporte" runat="server" />
    <asp:TextBox id="txtPosiciones" runat="server" />
    <asp:TextBox id="txtNombreColumnas" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Estadístico" id="cmdEstadistico" runat="server" onclick="location.href='prod_ConsumoProductoEstadistico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDProducto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProducto") %>' NavigateUrl='<%# "prod_ConsumoProductoDetPorPeriodo.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDProducto=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProducto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Unidades" HeaderText="Unidades" Visible="False" />
            <asp:TemplateColumn HeaderText="Unidades">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Unidades") %>' NavigateUrl='<%# "prod_ConsumoProductoDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDProducto=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProducto").ToString()) + "&FechaInicial=" + Server.UrlEncode(txtFechaInicial.Text) + "&FechaFinal=" + Server.UrlEncode(txtFechaFinal.Text) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Promedio" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:TemplateColumn HeaderText="DuracionInventario" />
            <asp:TemplateColumn HeaderText="DiferenciaInventario" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
            <asp:TemplateColumn HeaderText="DuracionDisponible" />
            <asp:TemplateColumn HeaderText="DiferenciaDisponible" />
            <asp:BoundColumn DataField="DiasInventarioSeguro" HeaderText="InventarioSeguridad" />
            <asp:TemplateColumn HeaderText="CantidadInventarioSeguridad" />
            <asp:BoundColumn DataField="CantidadPorRecibir" HeaderText="CantidadPorRecibir" Visible="False" />
            <asp:TemplateColumn HeaderText="CantidadPorRecibir">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "CantidadPorRecibir") %>' NavigateUrl='<%# "prod_ConsumoProductoDetIngreso.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDProducto=" + Server.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProducto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadPorOrdenar" />
            <asp:BoundColumn DataField="DiasEntregaProveedor" HeaderText="EntregaProveedor" />
            <asp:TemplateColumn HeaderText="InventarioSolicitado" />
            <asp:TemplateColumn HeaderText="ATiempo" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
