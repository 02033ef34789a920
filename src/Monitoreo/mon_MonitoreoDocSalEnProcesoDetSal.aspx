<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoDocSalEnProcesoDetSal" %>
<html>
<head><title>Partidas del documento de salida en proceso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreForma" runat="server" style="display:none" />
    <asp:TextBox id="txtUrlOrigen" runat="server" style="display:none" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Documento de salida <asp:TextBox id="txtIDDocumentoSalida" runat="server" ReadOnly="True" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todas las partidas</asp:ListItem>
        <asp:ListItem Value="2">Asignadas</asp:ListItem>
        <asp:ListItem Value="3">Faltantes de asignación</asp:ListItem>
        <asp:ListItem Value="4">Canceladas</asp:ListItem>
    </asp:RadioButtonList>
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:BoundColumn DataField="NombreProcedencia" HeaderText="NombreProcedencia" SortExpression="IDProcedencia" />
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" SortExpression="IDEmbarque" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="NombreEstadoEmbarque" SortExpression="IDEstadoEmbarque" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
