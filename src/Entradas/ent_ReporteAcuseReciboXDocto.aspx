<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReporteAcuseReciboXDocto" %>
<html>
<head><title>Acuse de recibo por documento</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" Text="Time stamp" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Libera <asp:TextBox id="txtLibera" runat="server" />
    Compania ID <asp:TextBox id="txtCompaniaID" runat="server" />
    Compania desc <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
    Documento <asp:TextBox id="txtIDDocumento" runat="server" />
    Nombre columnas <asp:TextBox id="txtNombreColumnas" runat="server" />
    Posiciones <asp:TextBox id="txtPosiciones" runat="server" />
    Nombre reporte <asp:TextBox id="txtNombreReporte" runat="server" />
    Total peso <asp:TextBox id="txtTotalPeso" runat="server" />
    Total volumen <asp:TextBox id="txtTotalVolumen" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    Total cantidad importada <asp:TextBox id="txtTotalCantidadImportada" runat="server" />
    Total cantidad pedida <asp:TextBox id="txtTotalCantidadPedida" runat="server" />
    Total cantidad recibida <asp:TextBox id="txtTotalCantidadRecibida" runat="server" />
    Total cantidad aduana <asp:TextBox id="txtTotalCantidadAduana" runat="server" />
    Nombre destino <asp:TextBox id="txtNombreDestino" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Nombre origen <asp:TextBox id="txtNombreOrigen" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    Documento referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    Fecha recibo <asp:TextBox id="txtFechaRecibo" runat="server" />
    Vigente <asp:TextBox id="txtVigente" runat="server" />
    Recepcion <asp:DropDownList id="ddlIDRecepcion" runat="server" AutoPostBack="True" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    <asp:Label id="lblTipo" runat="server" Text="Tipo" />
</form>
</body>
</html>
