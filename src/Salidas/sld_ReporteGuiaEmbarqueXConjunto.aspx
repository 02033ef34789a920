<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ReporteGuiaEmbarqueXConjunto" %>
<html>
<head><title>Guía de embarque por conjunto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtLibera" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" ReadOnly="True" />
    <asp:Label id="lblNombreOperador" runat="server" Text="Operador" />
    <asp:TextBox id="txtNombreOperador" runat="server" ReadOnly="True" />
    <asp:Label id="lblPlacaTractor" runat="server" Text="Placa tractor" />
    <asp:TextBox id="txtPlacaTractor" runat="server" ReadOnly="True" />
    <asp:Label id="lblNoEcoTractor" runat="server" Text="No. económico tractor" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" ReadOnly="True" />
    <asp:Label id="lblPlacaRemolque1" runat="server" Text="Placa remolque 1" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" ReadOnly="True" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" Text="No. económico remolque 1" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" ReadOnly="True" />
    <asp:Label id="lblPlacaRemolque2" runat="server" Text="Placa remolque 2" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" ReadOnly="True" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" Text="No. económico remolque 2" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" ReadOnly="True" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObservacion" runat="server" ReadOnly="True" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" ReadOnly="True" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="DocumentoAlternativo" HeaderText="DocumentoAlternativo" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
    Total <asp:TextBox id="txtTotalCantidad" runat="server" ReadOnly="True" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
</form>
</body>
</html>
