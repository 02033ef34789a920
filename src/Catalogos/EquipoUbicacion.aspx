<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.EquipoUbicacion" %>
<html>
<head><title>Ubicaciones de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" />
            <asp:BoundColumn DataField="NombreEquipo" HeaderText="NombreEquipo" SortExpression="NombreEquipo" />
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/EquipoUbicacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDEquipo=" + DataBinder.Eval(Container.DataItem, "IDEquipo") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" SortExpression="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" SortExpression="PosY" />
            <asp:BoundColumn DataField="Capacidad" HeaderText="Capacidad" SortExpression="Capacidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/EquipoUbicacion_ABC.aspx?IDBodega=0&amp;IDEquipo=0&amp;IDUbicacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
</form>
</body>
</html>
