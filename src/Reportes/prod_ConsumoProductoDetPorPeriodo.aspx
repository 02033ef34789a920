<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ConsumoProductoDetPorPeriodo" %>
<html>
<head><title>Consumo del producto por periodo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Tipo de promedio <asp:TextBox id="txtTipoPromedio" runat="server" />
    Periodos <asp:TextBox id="txtValorPeriodo" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Tipo <asp:TextBox id="txtTipo" runat="server" />
    Opción <asp:TextBox id="txtOpcion" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
            <asp:BoundColumn DataField="Periodo" HeaderText="Periodo" />
            <asp:BoundColumn DataField="FechaInicial" HeaderText="FechaInicial" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFinal" HeaderText="FechaFinal" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
        </Columns>
    </asp:DataGrid>
    Total requerida <asp:TextBox id="txtTotalRequerida" runat="server" />
    Total asignada <asp:TextBox id="txtTotalAsignada" runat="server" />
    Total surtida <asp:TextBox id="txtTotalSurtida" runat="server" />
    Total cargada <asp:TextBox id="txtTotalCargada" runat="server" />
    Periodo <asp:TextBox id="txtPeriodo" runat="server" />
    Inicio <asp:TextBox id="txtFInicio" runat="server" />
    Fin <asp:TextBox id="txtFFin" runat="server" />
    Cantidad requerida <asp:TextBox id="txtCantidadRequerida" runat="server" />
    Cantidad asignada <asp:TextBox id="txtCantidadAsignada" runat="server" />
    Cantidad surtida <asp:TextBox id="txtCantidadSurtida" runat="server" />
    Cantidad cargada <asp:TextBox id="txtCantidadCargada" runat="server" />
    <input type="button" value="Detalle" id="cmdDetalle" runat="server" onclick="window.open('prod_ConsumoProductoDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&IDProducto=' + encodeURIComponent(document.Form1.txtIDProducto.value) + '&FechaInicial=' + encodeURIComponent(document.Form1.txtFInicio.value) + '&FechaFinal=' + encodeURIComponent(document.Form1.txtFFin.value), 'Detalle', 'width=800,height=500,scrollbars=yes')" />
    <input type="button" value="Ajustar" id="cmdAjustar" runat="server" />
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
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
</form>
</body>
</html>
