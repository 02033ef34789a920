<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_UnidadProducto" %>
<html>
<head><title>Selección de unidades de producto</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDUnidadProducto'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de unidades de producto</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUnidadProducto" SortExpression="IDUnidadProducto">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDUnidadProducto").ToString(), true) %>)'><%# Eval("IDUnidadProducto") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="UnidadMedidaIngreso" HeaderText="UnidadMedidaIngreso" />
            <asp:BoundColumn DataField="UnidadMedidaSalida" HeaderText="UnidadMedidaSalida" />
            <asp:BoundColumn DataField="FactorIngresoAlmacen" HeaderText="FactorIngresoAlmacen" />
            <asp:BoundColumn DataField="FactorSalidaAlmacen" HeaderText="FactorSalidaAlmacen" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
