<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ReporteGuiaEmbarqueXConjunto" %>
<html>
<head><title>Guia de Embarque por Conjunto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" />
    <asp:TextBox id="txtPosiciones" runat="server" />
    <asp:TextBox id="txtNombreColumnas" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtLibera" runat="server" />
    <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:TextBox id="txtIDRecepcion" runat="server" />
    <asp:Label id="lblNombreOperador" runat="server" />
    <asp:TextBox id="txtNombreOperador" runat="server" />
    <asp:Label id="lblPlacaTractor" runat="server" />
    <asp:TextBox id="txtPlacaTractor" runat="server" />
    <asp:Label id="lblNoEcoTractor" runat="server" />
    <asp:TextBox id="txtNoEcoTractor" runat="server" />
    <asp:Label id="lblPlacaRemolque1" runat="server" />
    <asp:TextBox id="txtPlacaRemolque1" runat="server" />
    <asp:Label id="lblNoEcoRemolque1" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque1" runat="server" />
    <asp:Label id="lblPlacaRemolque2" runat="server" />
    <asp:TextBox id="txtPlacaRemolque2" runat="server" />
    <asp:Label id="lblNoEcoRemolque2" runat="server" />
    <asp:TextBox id="txtNoEcoRemolque2" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Conjunto" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="Documento" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="Referencia" />
            <asp:BoundColumn DataField="DocumentoAlternativo" HeaderText="Alternativo" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicacion" />
            <asp:BoundColumn DataField="IDSector" HeaderText="Sector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="Pasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="Lado" />
            <asp:BoundColumn DataField="PosX" HeaderText="X" />
            <asp:BoundColumn DataField="PosY" HeaderText="Y" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="Nombre Destino" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <input type="submit" value="cmdCerrar" id="cmdCerrar" runat="server" />
    <input type="submit" value="cmdCerrar2" id="cmdCerrar2" runat="server" />
    <asp:TextBox id="txtTotalCantidad" runat="server" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
</form>
</body>
</html>
