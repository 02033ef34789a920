<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionBodega" %>
<html>
<head><title>Configuración de bodega</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodega_ABC.aspx?IDBodega=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkIDBodega" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ConfiguracionBodega_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDEtiquetaCargaCamion" HeaderText="IDEtiquetaCargaCamion" SortExpression="IDEtiquetaCargaCamion" />
            <asp:BoundColumn DataField="NombreEtiqueta" HeaderText="NombreEtiqueta" />
            <asp:BoundColumn DataField="IDPrioridadReabasto" HeaderText="IDPrioridadReabasto" SortExpression="IDPrioridadReabasto" />
            <asp:BoundColumn DataField="NombrePrioridadReabasto" HeaderText="NombrePrioridadReabasto" />
            <asp:BoundColumn DataField="IDPrioridadSurtidoEmbarque" HeaderText="IDPrioridadSurtidoEmbarque" />
            <asp:BoundColumn DataField="NombrePrioridadSurtidoEmbarque" HeaderText="NombrePrioridadSurtidoEmbarque" />
            <asp:BoundColumn DataField="IDPrioridadSurtidoConsolidado" HeaderText="IDPrioridadSurtidoConsolidado" />
            <asp:BoundColumn DataField="NombrePrioridadSurtidoConsolidado" HeaderText="NombrePrioridadSurtidoConsolidado" />
            <asp:BoundColumn DataField="SurtirPorEstacion" HeaderText="SurtirPorEstacion" SortExpression="SurtirPorEstacion" />
            <asp:BoundColumn DataField="ProcesadorEnArrastre" HeaderText="ProcesadorEnArrastre" />
            <asp:BoundColumn DataField="ProcesadorAsignaUbicacion" HeaderText="ProcesadorAsignaUbicacion" />
            <asp:BoundColumn DataField="ReabastecerPorEstacion" HeaderText="ReabastecerPorEstacion" />
            <asp:BoundColumn DataField="UtilizarContenedorReabasto" HeaderText="UtilizarContenedorReabasto" />
            <asp:BoundColumn DataField="ModoUbicarReabasto" HeaderText="ModoUbicarReabasto" />
            <asp:BoundColumn DataField="SurtidoConsConEtiqMtra" HeaderText="SurtidoConsConEtiqMtra" />
            <asp:BoundColumn DataField="ValidaVolumenEnEtiqMtra" HeaderText="ValidaVolumenEnEtiqMtra" />
            <asp:BoundColumn DataField="ValidaPesoEnEtiqMtra" HeaderText="ValidaPesoEnEtiqMtra" />
            <asp:BoundColumn DataField="ConfirmaEnAndenConUbicacion" HeaderText="ConfirmaEnAndenConUbicacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
