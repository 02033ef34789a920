<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ConsumoProductoEstadistico" %>
<html>
<head><title>Consumo de producto estadístico</title></head>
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
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ConsumoProducto.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True" PageSize="10" />
    Total requerida <asp:TextBox id="txtTotalRequerida" runat="server" />
    Total <asp:TextBox id="txtTotal" runat="server" />
    Promedio <asp:TextBox id="txtPromedio" runat="server" />
    Mínimo <asp:TextBox id="txtMinimo" runat="server" />
    Máximo <asp:TextBox id="txtMaximo" runat="server" />
    Moda <asp:TextBox id="txtModa" runat="server" />
    Mediana <asp:TextBox id="txtMediana" runat="server" />
    Varianza poblacional <asp:TextBox id="txtVarianzaP" runat="server" />
    Desviación estándar poblacional <asp:TextBox id="txtDesviacionEstandarP" runat="server" />
    Varianza <asp:TextBox id="txtVarianzaM" runat="server" />
    Desviación estándar <asp:TextBox id="txtDesviacionEstandarM" runat="server" />
    Coeficiente de variación con la media <asp:TextBox id="txtCoeficienteVariacionP" runat="server" />
    Coeficiente de variación con la mediana <asp:TextBox id="txtCoeficienteVariacionM" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ConsumoProducto.aspx'" />
</form>
</body>
</html>
