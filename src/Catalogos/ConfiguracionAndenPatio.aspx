<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionAndenPatio" %>
<html>
<head><title>Configuración de andenes y patios</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" />
            <asp:BoundColumn DataField="AsignaAndenEnIngreso" HeaderText="AsignaAndenEnIngreso" />
            <asp:BoundColumn DataField="AsignaCajonEnIngreso" HeaderText="AsignaCajonEnIngreso" />
            <asp:BoundColumn DataField="AsignaAndenEnPatio" HeaderText="AsignaAndenEnPatio" />
            <asp:BoundColumn DataField="AsignaCajonEnPatio" HeaderText="AsignaCajonEnPatio" />
            <asp:BoundColumn DataField="AsociaDoctoIngresoEnIngreso" HeaderText="AsociaDoctoIngresoEnIngreso" />
            <asp:BoundColumn DataField="AsociaDoctoSalidaEnIngreso" HeaderText="AsociaDoctoSalidaEnIngreso" />
            <asp:BoundColumn DataField="AsociaEmbarqueEnIngreso" HeaderText="AsociaEmbarqueEnIngreso" />
            <asp:BoundColumn DataField="AsociaDoctoIngresoEnPatio" HeaderText="AsociaDoctoIngresoEnPatio" />
            <asp:BoundColumn DataField="AsociaDoctoSalidaEnPatio" HeaderText="AsociaDoctoSalidaEnPatio" />
            <asp:BoundColumn DataField="AsociaEmbarqueEnPatio" HeaderText="AsociaEmbarqueEnPatio" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
