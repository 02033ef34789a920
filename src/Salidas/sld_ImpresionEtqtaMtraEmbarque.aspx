<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ImpresionEtqtaMtraEmbarque" %>
<html>
<head><title>sld_ImpresionEtqtaMtraEmbarque</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Embarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarqueDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") + "&IDEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="Detalle" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="Anden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreEstadoembarque" HeaderText="Estado" SortExpression="IDEstadoEmbarque" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" SortExpression="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <input type="submit" value="cmdAnden" id="cmdAnden" runat="server" />
    <input type="button" value="Embarque" id="cmdEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Embarque.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdImprimir1" id="cmdImprimir1" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
