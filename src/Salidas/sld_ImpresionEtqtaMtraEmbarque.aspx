<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ImpresionEtqtaMtraEmbarque" %>
<html>
<head><title>Etiquetas maestras por embarque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtIDBodega.value, 'Anden', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    <input type="button" value="Embarque" id="cmdEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Embarque.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarqueDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") + "&IDEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="NombreEstadoembarque" HeaderText="NombreEstadoembarque" SortExpression="IDEstadoEmbarque" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" SortExpression="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
