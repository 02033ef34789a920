<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReporteAcuseReciboXRecepcion" %>
<html>
<head><title>Acuse de recibo por recepción</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" Text="Time stamp" />
    Nombre reporte <asp:TextBox id="txtNombreReporte" runat="server" />
    Posiciones <asp:TextBox id="txtPosiciones" runat="server" />
    Nombre columnas <asp:TextBox id="txtNombreColumnas" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Libera <asp:TextBox id="txtLibera" runat="server" />
    Compania ID <asp:TextBox id="txtCompaniaID" runat="server" />
    Compania desc <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    Total peso <asp:TextBox id="txtTotalPeso" runat="server" />
    Total volumen <asp:TextBox id="txtTotalVolumen" runat="server" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:Label id="lblNombreOperador" runat="server" Text="Nombre operador" />
    <asp:TextBox id="txtNombreOperador" runat="server" />
    <asp:Label id="lblPlacaTractor" runat="server" Text="Placa tractor" />
    <asp:TextBox id="txtPlacaTractor" runat="server" />
    <asp:Label id="lblNoEcoTractor" runat="server" Text="No eco tractor" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" />
    <asp:Label id="lblPlacaRemolque1" runat="server" Text="Placa remolque 1" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" Text="No eco remolque 1" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" />
    <asp:Label id="lblPlacaRemolque2" runat="server" Text="Placa remolque 2" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" Text="No eco remolque 2" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observacion" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDRecepcionTransporte" HeaderText="IDRecepcionTransporte" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" />
            <asp:BoundColumn DataField="AplicaModuloPatios" HeaderText="AplicaModuloPatios" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
    <asp:TextBox id="txtTipo" runat="server" />
    Total cantidad importada <asp:TextBox id="txtTotalCantidadImportada" runat="server" />
    Total cantidad pedida <asp:TextBox id="txtTotalCantidadPedida" runat="server" />
    Total cantidad recibida <asp:TextBox id="txtTotalCantidadRecibida" runat="server" />
    Total cantidad aduana <asp:TextBox id="txtTotalCantidadAduana" runat="server" />
    <asp:Label id="lblTipo" runat="server" Text="Tipo" />
</form>
</body>
</html>
