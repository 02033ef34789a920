<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoEmbarquesLS" %>
<html>
<head><title>Surtido de embarques por lista de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Embarque" SortExpression="DE.IDEmbarque">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_SurtidoListaSurtido.aspx?embarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&detalleEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&tipoEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") + "&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="Detalle" />
            <asp:BoundColumn DataField="NombreTipoEmbarque" HeaderText="Tipo" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="Estado" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="Anden" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Text="DE.IDEmbarque ASC" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
