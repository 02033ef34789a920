<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_ReporteCargoRuta" %>
<html>
<head><title>Reporte de cargo de ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    Documento <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    Recepción <asp:DropDownList id="ddlIDRecepcion" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDRecepcion" runat="server" Visible="False" />
    <asp:TextBox id="txtVigente" runat="server" Visible="False" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    Calle y número <asp:TextBox id="txtCalleNumeroOrigen" runat="server" />
    Colonia <asp:TextBox id="txtColoniaPoblacionOrigen" runat="server" />
    Estado <asp:TextBox id="txtEstadoFederativoOrigen" runat="server" />
    Código postal <asp:TextBox id="txtCodigoPostalOrigen" runat="server" />
    Teléfono <asp:TextBox id="txtTelefonoOrigen" runat="server" />
    RFC <asp:TextBox id="txtRFCOrigen" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Calle y número <asp:TextBox id="txtCalleNumeroDestino" runat="server" />
    Colonia <asp:TextBox id="txtColoniaPoblacionDestino" runat="server" />
    Estado <asp:TextBox id="txtEstadoFederativoDestino" runat="server" />
    Código postal <asp:TextBox id="txtCodigoPostalDestino" runat="server" />
    Teléfono <asp:TextBox id="txtTelefonoDestino" runat="server" />
    RFC <asp:TextBox id="txtRFCDestino" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreUnidadMedida" HeaderText="NombreUnidadMedida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    Total cantidad <asp:TextBox id="txtTotalCantidad" runat="server" />
    Total peso <asp:TextBox id="txtTotalPeso" runat="server" />
    Total volumen <asp:TextBox id="txtTotalVolumen" runat="server" />
    Peso estimado <asp:TextBox id="txtPesoEstimado" runat="server" />
    Importe total <asp:TextBox id="txtImporteTotal" runat="server" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
</form>
</body>
</html>
