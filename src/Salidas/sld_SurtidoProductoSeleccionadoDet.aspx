<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoProductoSeleccionadoDet" %>
<html>
<head><title>Surtido de Producto Seleccionado</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtDocto" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:TextBox id="txtTipoSalidaID" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <asp:DropDownList id="ddlIDEmbarque" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAndenID" id="cmdAndenID" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtNombreEquipo" runat="server" />
    <asp:TextBox id="txtIDEquipo" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:TextBox id="Textbox1" runat="server" />
    <asp:TextBox id="Textbox2" runat="server" />
    <asp:TextBox id="Textbox3" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="Partida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="Subpartida" SortExpression="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="Requerida" />
            <asp:TemplateColumn HeaderText="Por surtir">
                <ItemTemplate>
                    <asp:TextBox id="txtCantidadRequerida" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="Surtida" />
            <asp:BoundColumn DataField="CantidadPresurtida" HeaderText="Presurtida" />
            <asp:TemplateColumn HeaderText="Surtir">
                <ItemTemplate>
                    <asp:CheckBox id="ckbSurtir" runat="server" />
                </ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDMotivoCancelacion" HeaderText="Motivo cancelacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblNota1" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
</form>
</body>
</html>
