<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierraEmbarqueRemision" %>
<html>
<head><title>Cierre de embarques de remisión</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="DE.IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_CierreSurtidoRemisionII.aspx?embarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&detalleEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&tipoEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") + "&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="DE.IDDetalleEmbarque" />
            <asp:BoundColumn DataField="NombreTipoEmbarque" HeaderText="NombreTipoEmbarque" SortExpression="E.IDTipoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoEmbarque" HeaderText="NombreEstadoEmbarque" SortExpression="DE.IDEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoSurtido" HeaderText="NombreEstadoSurtido" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="DE.IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
