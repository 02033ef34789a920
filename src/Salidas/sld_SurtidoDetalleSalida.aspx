<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoDetalleSalida" %>
<html>
<head><title>Surtido por documento de salida</title></head>
<body>
<form id="Form1" runat="server">
    <input type="button" value="Registra surtido" id="cmdResgistraSurtido" runat="server" style="display:none" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    <asp:TextBox id="txtConfirma" runat="server" style="display:none" />
    <asp:TextBox id="txtIDProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDDocumentoSalida" runat="server" style="display:none" />
    <asp:TextBox id="txtIDDetalleSalida" runat="server" style="display:none" />
    <asp:TextBox id="txtIDSubDetalleSalida" runat="server" style="display:none" />
    Detalle de embarque <asp:TextBox id="txtDetEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    Tipo de agrupación <asp:DropDownList id="ddlTipoAgrupacion" runat="server" />
    Tipo de secuencia de carga <asp:DropDownList id="ddlTipoSecuenciaCarga" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" Text="Peso / Volumen" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" Text="/" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:Label id="lblTipoTransporte" runat="server" Text="Tipo de transporte" />
    <asp:TextBox id="txtTipoUnidadID" runat="server" />
    <asp:TextBox id="txtTipoUnidadDesc" runat="server" />
    <asp:Label id="lblUnidadTransporte" runat="server" Text="Unidad de transporte" />
    <asp:TextBox id="txtUnidadID" runat="server" />
    <asp:TextBox id="txtUnidadDesc" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:ButtonColumn Text="Cerrar" CommandName="Delete" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubdetalleSalida" HeaderText="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate>
                    <asp:TextBox id="txtCantidad" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Surtir">
                <ItemTemplate>
                    <asp:CheckBox id="chkSelect" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Registra surtido" id="cmdRegistraSurtido" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoEmbarques.aspx?BodegaID=' + document.Form1.txtBodegaID.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
