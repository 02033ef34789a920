<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoConjunto" %>
<html>
<head><title>Monitoreo de pallets</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Monitoreo de pallets</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoConjuntoDet.aspx?IDConjunto=" + Server.UrlEncode(Eval("IDConjunto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" SortExpression="LoteProveedor" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" SortExpression="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" Visible="False" />
        </Columns>
    </asp:DataGrid>
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Contenedor" id="cmdContenedor" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    <input type="button" value="Pallet" id="cmdConjunto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtTotalCantidad" runat="server" style="display:none" />
    <asp:Label id="lblTipoTransaccion" runat="server" Text="Tipo de transacción" Visible="False" />
    <asp:DropDownList id="ddlTipoTransaccion" runat="server" AutoPostBack="True" Visible="False" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha inicial" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    <input type="button" value="Fecha final" id="cmdFechaFin" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <asp:Label id="lblPeriodo" runat="server" Text="Periodo" Visible="False" />
    <asp:Label id="lblAl" runat="server" Text="al" Visible="False" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="Documento de referencia" id="cmdDocumentoReferencia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="Pasillo" id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="Lado" id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Lote de proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Lote de fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
</form>
</body>
</html>
