<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoDocEntEnProcesoDetEnt" %>
<html>
<head><title>Partidas del documento de entrada en proceso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreForma" runat="server" style="display:none" />
    <asp:TextBox id="txtUrlOrigen" runat="server" style="display:none" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    <asp:TextBox id="txtTipoIngresoID" runat="server" style="display:none" />
    <asp:TextBox id="txtDistribucionIngreso" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPeso" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumen" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" ReadOnly="True" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" ReadOnly="True" />
    Estado de ingreso <asp:TextBox id="txtIDEstadoIngreso" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoIngreso" runat="server" ReadOnly="True" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" ReadOnly="True" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todas las partidas</asp:ListItem>
        <asp:ListItem Value="2">Por recibir</asp:ListItem>
        <asp:ListItem Value="3">Recibidas parcialmente</asp:ListItem>
        <asp:ListItem Value="4">Recibidas</asp:ListItem>
    </asp:RadioButtonList>
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FacturaOriginal" HeaderText="FacturaOriginal" />
            <asp:BoundColumn DataField="FechaFactura" HeaderText="FechaFactura" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:TemplateColumn HeaderText="FechaHoraMaximoRecibo"></asp:TemplateColumn>
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
