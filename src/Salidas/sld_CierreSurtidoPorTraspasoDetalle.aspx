<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierreSurtidoPorTraspasoDetalle" %>
<html>
<head><title>Cierre de surtido por traspaso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Licencia <asp:Label id="lblLicencia" runat="server" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    Estado de embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    Guía de embarque <asp:RadioButtonList id="rblTipo" runat="server">
        <asp:ListItem Value="0" Selected="True">General</asp:ListItem>
        <asp:ListItem Value="1">Por pallet</asp:ListItem>
        <asp:ListItem Value="2">Por contenedor</asp:ListItem>
    </asp:RadioButtonList>
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="NombreEstadoAsignacion" HeaderText="NombreEstadoAsignacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Guía de embarque" id="cmdGuiaEmbarque" runat="server" onclick="window.open('/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx?IDEmbarque=' + encodeURIComponent(document.Form1.txtIDEmbarque.value) + '&IDDetalleEmbarque=1&Vista=SI', 'Guia', 'width=800,height=600,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx'" />
</form>
</body>
</html>
