<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_DetalleUbicacion" %>
<html>
<head><title>Detalle de ubicaciones en inventario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Estado de inventario: <asp:TextBox id="txtIDEstadoInventario" runat="server" /> <asp:TextBox id="txtNombreEstadoInventario" runat="server" /><br />
    Lista de estados: <asp:TextBox id="txtListaEstadoInventario" runat="server" /><br />
    Tipo de inventario: <asp:TextBox id="txtTipoInventario" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado: <asp:TextBox id="txtIDLado" runat="server" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink id="hlUbicacion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' NavigateUrl='<%# "inv_DetalleProducto.aspx?IDEstadoInventario=" + txtIDEstadoInventario.Text + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="NombreBloqueo" HeaderText="NombreBloqueo" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
            <asp:BoundColumn DataField="NombreGrupo" HeaderText="NombreGrupo" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="NombreUso" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="NombreEstado" SortExpression="IDEstadoUbicacion" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDUsuario1" HeaderText="IDUsuario1" />
            <asp:BoundColumn DataField="IDUsuario2" HeaderText="IDUsuario2" />
            <asp:BoundColumn DataField="IDUsuario3" HeaderText="IDUsuario3" />
            <asp:BoundColumn DataField="IDUsuario4" HeaderText="IDUsuario4" />
            <asp:TemplateColumn HeaderText="Pallets">
                <ItemTemplate><asp:HyperLink id="hlConjunto" runat="server" Text="Pallets" NavigateUrl='<%# "inv_DetalleConjunto.aspx?IDEstadoInventario=" + txtIDEstadoInventario.Text + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Reporte" id="cmdReporte" runat="server" onclick="window.open('inv_ReporteUbicacion.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDEstadoInventario=' + document.Form1.txtIDEstadoInventario.value, 'Reporte', 'width=800,height=600,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
