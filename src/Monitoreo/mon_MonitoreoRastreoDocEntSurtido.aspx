<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoRastreoDocEntSurtido" %>
<html>
<head><title>Rastreo de la partida del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" ReadOnly="True" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" ReadOnly="True" />
    Partida <asp:TextBox id="txtIDDetalleIngreso" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Estado de ingreso <asp:TextBox id="txtIDEstadoIngreso" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoIngreso" runat="server" ReadOnly="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoRastreoDocEnt.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Monitoreo/mon_MonitoreoRastreoDocEnt.aspx'" />
    Tarimas
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    Surtido
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:RadioButtonList id="rblTipo" runat="server" AutoPostBack="True">
        <asp:ListItem Value="0" Selected="True">Surtido de tarimas</asp:ListItem>
        <asp:ListItem Value="1">Salida de tarimas</asp:ListItem>
        <asp:ListItem Value="2">Ajuste a cero</asp:ListItem>
    </asp:RadioButtonList>
    <asp:RadioButtonList id="rblTipoAjuste" runat="server" />
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
