<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoCitaTransporteDet" %>
<html>
<head><title>Historial de citas de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Estado de la cita <asp:TextBox id="txtIDEstadoCita" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoCita" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="window.close()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="window.close()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCitaTransporte" HeaderText="IDCitaTransporte" SortExpression="IDCitaTransporte" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" />
            <asp:BoundColumn DataField="NombreEstadoCita" HeaderText="NombreEstadoCita" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="FechaHoraInicio" HeaderText="FechaHoraInicio" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="FechaHoraFin" HeaderText="FechaHoraFin" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="FechaHoraEntrada" HeaderText="FechaHoraEntrada" DataFormatString="{0:dd/MM/yyyy HH:mm}" />
            <asp:BoundColumn DataField="PlacaTractor" HeaderText="PlacaTractor" />
            <asp:BoundColumn DataField="NombreOperador" HeaderText="NombreOperador" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
