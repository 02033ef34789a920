<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoEmbarquesLS" %>
<html>
<head><title>Surtido por Lista de Embarques</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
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
    <asp:Label id="lblSort" runat="server" Text="DE.IDEmbarque ASC" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdBodegaID" id="cmdBodegaID" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
