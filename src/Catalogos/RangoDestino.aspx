<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RangoDestino" %>
<html>
<head><title>Rangos por destino</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoDestino_ABC.aspx?IDBodega=0&IDCompania=0&IDEstadoCalidad=0&IDNave=0&IDArea=0&IDSector=0&IDPasillo=0&IDLado=0&PosXI=0&PosXF=0&PosYI=0&PosYF=0&IDDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDDestino" SortExpression="IDDestino">
                <ItemTemplate><asp:HyperLink id="lnkIDDestino" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/RangoDestino_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") + "&IDEstadoCalidad=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidad") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") + "&IDArea=" + DataBinder.Eval(Container.DataItem, "IDArea") + "&IDSector=" + DataBinder.Eval(Container.DataItem, "IDSector") + "&IDPasillo=" + DataBinder.Eval(Container.DataItem, "IDPasillo") + "&IDLado=" + DataBinder.Eval(Container.DataItem, "IDLado") + "&PosXI=" + DataBinder.Eval(Container.DataItem, "PosXI") + "&PosXF=" + DataBinder.Eval(Container.DataItem, "PosXF") + "&PosYI=" + DataBinder.Eval(Container.DataItem, "PosYI") + "&PosYF=" + DataBinder.Eval(Container.DataItem, "PosYF") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="IDArea" HeaderText="IDArea" SortExpression="IDArea" />
            <asp:BoundColumn DataField="IDSector" HeaderText="IDSector" SortExpression="IDSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" SortExpression="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" SortExpression="IDLado" />
            <asp:BoundColumn DataField="PosXI" HeaderText="PosXI" SortExpression="PosXI" />
            <asp:BoundColumn DataField="PosXF" HeaderText="PosXF" SortExpression="PosXF" />
            <asp:BoundColumn DataField="PosYI" HeaderText="PosYI" SortExpression="PosYI" />
            <asp:BoundColumn DataField="PosYF" HeaderText="PosYF" SortExpression="PosYF" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" SortExpression="Prioridad" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Catalogos/RangoDestino_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") + "&IDEstadoCalidad=" + DataBinder.Eval(Container.DataItem, "IDEstadoCalidad") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") + "&IDArea=" + DataBinder.Eval(Container.DataItem, "IDArea") + "&IDSector=" + DataBinder.Eval(Container.DataItem, "IDSector") + "&IDPasillo=" + DataBinder.Eval(Container.DataItem, "IDPasillo") + "&IDLado=" + DataBinder.Eval(Container.DataItem, "IDLado") + "&PosXI=" + DataBinder.Eval(Container.DataItem, "PosXI") + "&PosXF=" + DataBinder.Eval(Container.DataItem, "PosXF") + "&PosYI=" + DataBinder.Eval(Container.DataItem, "PosYI") + "&PosYF=" + DataBinder.Eval(Container.DataItem, "PosYF") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/RangoDestino_ABC.aspx?IDBodega=0&IDCompania=0&IDEstadoCalidad=0&IDNave=0&IDArea=0&IDSector=0&IDPasillo=0&IDLado=0&PosXI=0&PosXF=0&PosYI=0&PosYF=0&IDDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
