<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoAndenDetSalida" %>
<html>
<head><title>Actividad de salida del andén</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Actividad de salida del andén</h3>
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Uso <asp:TextBox id="txtIDUsoAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUsoAnden" runat="server" ReadOnly="True" />
    Estado <asp:TextBox id="txtIDEstadoAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoAnden" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="True" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="" id="Button3" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" SortExpression="IDEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoembarque" HeaderText="NombreEstadoembarque" SortExpression="IDEstadoEmbarque" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="NombreTipoTransporte" HeaderText="NombreTipoTransporte" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" Text="Paginación" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    Documento salida <asp:TextBox id="txtIDDocumentoSalida" runat="server" ReadOnly="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
