<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Ubicacion" %>
<html>
<head><title>Ubicaciones</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" SortExpression="IDBodega" />
            <asp:TemplateColumn HeaderText="Ubicacion" SortExpression="IDUbicacion">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' NavigateUrl='<%# "Ubicacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="Nombre" SortExpression="NombreUbicacion" />
            <asp:BoundColumn DataField="IDNave" HeaderText="Nave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="Area" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="Sector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="Pasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="Lado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" SortExpression="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" SortExpression="PosY" />
            <asp:BoundColumn DataField="Capacidad" HeaderText="Capacidad" SortExpression="Capacidad" />
            <asp:BoundColumn DataField="NombreUso" HeaderText="Uso" SortExpression="IDUsoUbicacion" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="Tipo" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" SortExpression="IDEstadoUbicacion" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="Hiper2" runat="server" Text="Detalle" NavigateUrl='<%# "Ubicacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Bloque">
                <ItemTemplate><asp:HyperLink id="Hiper3" runat="server" Text="Bloque" NavigateUrl='<%# "Ubicacion_ABCBloque.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDUbicacion=" + DataBinder.Eval(Container.DataItem, "IDUbicacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Ubicacion_ABC.aspx?IDBodega=0&IDUbicacion=0'" />
    <a href="Ubicacion_ABCBloque.aspx?IDBodega=0&amp;IDUbicacion=0">Alta por bloque</a>
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
