<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoEquipo" %>
<html>
<head><title>Tipos de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDTipoEquipo" HeaderText="IDTipoEquipo" SortExpression="IDTipoEquipo" DataNavigateUrlField="IDTipoEquipo" DataNavigateUrlFormatString="/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo={0}" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoCapacidadEquipo" HeaderText="IDTipoCapacidadEquipo" SortExpression="IDTipoCapacidadEquipo" />
            <asp:BoundColumn DataField="NombreTipoCapacidadEquipo" HeaderText="NombreTipoCapacidadEquipo" SortExpression="NombreTipoCapacidadEquipo" />
            <asp:BoundColumn DataField="MaximoTarimas" HeaderText="MaximoTarimas" SortExpression="MaximoTarimas" />
            <asp:BoundColumn DataField="MaximoPeso" HeaderText="MaximoPeso" SortExpression="MaximoPeso" />
            <asp:BoundColumn DataField="MaximoVolumen" HeaderText="MaximoVolumen" SortExpression="MaximoVolumen" />
            <asp:BoundColumn DataField="SurtePaquetes" HeaderText="SurtePaquetes" SortExpression="SurtePaquetes" />
            <asp:BoundColumn DataField="PaquetesPorViaje" HeaderText="PaquetesPorViaje" SortExpression="PaquetesPorViaje" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEquipo_ABC.aspx?IDTipoEquipo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
</form>
</body>
</html>
