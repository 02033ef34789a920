<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_DatosAuxiliares" %>
<html>
<head><title>Datos auxiliares del acuse de recibo</title></head>
<body>
<form id="Form1" runat="server">
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="FacturaOriginal" HeaderText="FacturaOriginal" />
            <asp:BoundColumn DataField="Importe" HeaderText="Importe" />
            <asp:BoundColumn DataField="IVA" HeaderText="IVA" />
            <asp:BoundColumn DataField="IEPS" HeaderText="IEPS" />
            <asp:BoundColumn DataField="Nota1" HeaderText="Nota1" />
            <asp:TemplateColumn HeaderText="FacturaOriginal">
                <ItemTemplate> <asp:TextBox id="txtFacturaOriginalGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadAduana">
                <ItemTemplate> <asp:TextBox id="txtCantidadAduanaGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Importe">
                <ItemTemplate> <asp:TextBox id="txtImporteGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="IVA">
                <ItemTemplate> <asp:TextBox id="txtIVAGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="IEPS">
                <ItemTemplate> <asp:TextBox id="txtIEPSGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Nota1">
                <ItemTemplate> <asp:TextBox id="txtNota1Grid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_AcuseRecibo.aspx'" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_AcuseRecibo.aspx'" />
    <input type="submit" value="Libera anden" id="cmdLiberaAnden" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compania <asp:TextBox id="txtNombreCompania" runat="server" />
    Nombre anden <asp:TextBox id="txtNombreAnden" runat="server" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Libera <asp:TextBox id="txtLibera" runat="server" />
    Aplica modulo patios <asp:TextBox id="txtAplicaModuloPatios" runat="server" />
    Recepcion <asp:TextBox id="txtIDRecepcion" runat="server" />
    <input type="submit" value="Modificar" id="cmdModificar" runat="server" />
    <asp:Label id="lblIdDocumentoIngreso" runat="server" Text="Id documento ingreso" />
    <input type="submit" value="Guarda QR" id="cmdGuardaQR" runat="server" />
    <asp:DataGrid id="DGQR" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Factura" HeaderText="Factura" />
            <asp:TemplateColumn HeaderText="QR">
                <ItemTemplate> <asp:TextBox id="txtQR" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Habilita QR" id="cmdHabilitaQR" runat="server" />
    <asp:Panel id="pnlQR" runat="server" />
</form>
</body>
</html>
