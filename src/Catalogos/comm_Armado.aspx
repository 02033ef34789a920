<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Armado" %>
<html>
<head><title>Selección de armados</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDArmado'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de armados</h3>
    Compañía <asp:Label id="lblIDCompania" runat="server" /> <asp:Label id="lblNombreCompania" runat="server" />
    Producto <asp:Label id="lblIDProducto" runat="server" /> <asp:Label id="lblNombreProducto" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDArmado" SortExpression="IDArmado">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDArmado").ToString(), true) %>)'><%# Eval("IDArmado") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="CamaConjunto" HeaderText="CamaConjunto" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
