<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_RegistraFaltanteCargaCamion" %>
<html>
<head><title>Faltantes de carga de camión</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value), 'Anden', 'width=600,height=500,scrollbars=yes')" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    <input type="button" value="Embarque" id="cmdEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Embarque.aspx', 'Embarque', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_RegistraFaltanteCargaCamionDet.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") + "&IDEmbarque=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDEmbarque").ToString()) + "&IDDetalleEmbarque=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="IDEstadoEmbarque" HeaderText="IDEstadoEmbarque" SortExpression="IDEstadoEmbarque" />
            <asp:BoundColumn DataField="NombreEstadoembarque" HeaderText="NombreEstadoembarque" />
            <asp:BoundColumn DataField="NombreEstadoCarga" HeaderText="NombreEstadoCarga" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" SortExpression="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
