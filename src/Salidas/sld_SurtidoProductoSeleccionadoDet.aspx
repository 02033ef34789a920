<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoProductoSeleccionadoDet" %>
<html>
<head><title>Surtido de producto seleccionado</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Equipo <asp:TextBox id="txtIDEquipo" runat="server" />
    <asp:TextBox id="txtNombreEquipo" runat="server" />
    Embarque <asp:DropDownList id="ddlIDEmbarque" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    Estado de embarque <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <input type="button" value="Andén" id="cmdAndenID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtBodegaID.value)" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    <asp:TextBox id="Textbox1" runat="server" Visible="False" />
    <asp:TextBox id="Textbox2" runat="server" Visible="False" />
    <asp:TextBox id="Textbox3" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" SortExpression="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:TemplateColumn HeaderText="CantidadRequerida">
                <ItemTemplate>
                    <asp:TextBox id="txtCantidadRequerida" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadPresurtida" HeaderText="CantidadPresurtida" />
            <asp:TemplateColumn HeaderText="Surtir">
                <ItemTemplate>
                    <asp:CheckBox id="ckbSurtir" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDMotivoCancelacion" HeaderText="IDMotivoCancelacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx'" />
</form>
</body>
</html>
