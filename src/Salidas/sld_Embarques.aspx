<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_Embarques" %>
<html>
<head><title>Armado de embarques</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Nuevo" id="cmdNew" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_TipoEmbarque.aspx'" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/Transporte/men_trans_Embarque.aspx'" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_ArmaEmbarqueHea.aspx?IDEmbarque=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Detalles">
                <ItemTemplate><asp:HyperLink id="lnkDetalles" runat="server" Text="Detalles" NavigateUrl='<%# "/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?EmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&TipoEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDTipoEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Consulta">
                <ItemTemplate><asp:HyperLink id="lnkConsulta" runat="server" Text="Consulta" NavigateUrl='<%# "/LORSANIX/Salidas/sld_EmbarquesDet.aspx?IDDocumento=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&Url=/LORSANIX/Salidas/sld_Embarques.aspx&BodegaID=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDTipoEmbarque" HeaderText="IDTipoEmbarque" SortExpression="IDTipoEmbarque" />
            <asp:BoundColumn DataField="NombreTipoEmbarque" HeaderText="NombreTipoEmbarque" />
            <asp:BoundColumn DataField="FechaSurtido" HeaderText="FechaSurtido" SortExpression="FechaSurtido" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaEntrega" HeaderText="FechaEntrega" SortExpression="FechaEntrega" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" SortExpression="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <input type="button" value="Bodega" id="cmdBodegaID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Fecha" id="cmdFecha" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtBusqueda', 'Calendario', 'width=400,height=300')" />
</form>
</body>
</html>
