<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_LiberacionEmbarques" %>
<html>
<head><title>Liberación de embarques</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
    <input type="submit" value="Aplica filtro" id="cmdAceptar" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="DE.IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_LiberacionSurtido.aspx?embarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&detalleEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&tipoEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") + "&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="DE.IDDetalleEmbarque" />
            <asp:BoundColumn DataField="IDTipoEmbarque" HeaderText="IDTipoEmbarque" SortExpression="E.IDTipoEmbarque" />
            <asp:BoundColumn DataField="NombreTipoEmbarque" HeaderText="NombreTipoEmbarque" />
            <asp:BoundColumn DataField="IDEstadoEmbarque" HeaderText="IDEstadoEmbarque" SortExpression="DE.IDEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="NombreEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreTipoAgrupacion" HeaderText="NombreTipoAgrupacion" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="DE.IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
