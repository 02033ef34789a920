<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RangoTipoContenedor" %>
<html>
<head><title>Rangos de ubicación por tipo de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoTipoContenedor_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoContenedor=0&IDNave=0&IDArea=0&IDSector=0&IDPasillo=0&IDLado=0&PosXi=0&PosXf=0&PosYi=0&PosYf=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDTipoContenedor" SortExpression="IDTipoContenedor">
                <ItemTemplate><asp:HyperLink id="lnkTipoContenedor" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoContenedor") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/RangoTipoContenedor_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") + "&IDArea=" + DataBinder.Eval(Container.DataItem, "IDArea") + "&IDSector=" + DataBinder.Eval(Container.DataItem, "IDSector") + "&IDPasillo=" + DataBinder.Eval(Container.DataItem, "IDPasillo") + "&IDLado=" + DataBinder.Eval(Container.DataItem, "IDLado") + "&PosXi=" + DataBinder.Eval(Container.DataItem, "PosXI") + "&PosXf=" + DataBinder.Eval(Container.DataItem, "PosXF") + "&PosYi=" + DataBinder.Eval(Container.DataItem, "PosYI") + "&PosYf=" + DataBinder.Eval(Container.DataItem, "PosYF") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="NombreArea" HeaderText="NombreArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="NombrePasillo" HeaderText="NombrePasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosXI" HeaderText="PosXI" />
            <asp:BoundColumn DataField="PosXF" HeaderText="PosXF" />
            <asp:BoundColumn DataField="PosYI" HeaderText="PosYI" />
            <asp:BoundColumn DataField="PosYF" HeaderText="PosYF" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Catalogos/RangoTipoContenedor_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoContenedor=" + DataBinder.Eval(Container.DataItem, "IDTipoContenedor") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") + "&IDArea=" + DataBinder.Eval(Container.DataItem, "IDArea") + "&IDSector=" + DataBinder.Eval(Container.DataItem, "IDSector") + "&IDPasillo=" + DataBinder.Eval(Container.DataItem, "IDPasillo") + "&IDLado=" + DataBinder.Eval(Container.DataItem, "IDLado") + "&PosXi=" + DataBinder.Eval(Container.DataItem, "PosXI") + "&PosXf=" + DataBinder.Eval(Container.DataItem, "PosXF") + "&PosYi=" + DataBinder.Eval(Container.DataItem, "PosYI") + "&PosYf=" + DataBinder.Eval(Container.DataItem, "PosYF") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
