<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Producto" %>
<html>
<head><title>Selección de productos</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDProducto', 'txtNombreProducto'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de productos</h3>
    Tipo <asp:DropDownList id="ddlTipoProducto" runat="server" />
    División <asp:DropDownList id="ddlDivisionProducto" runat="server" />
    Grupo <asp:DropDownList id="ddlGrupoProducto" runat="server" />
    Familia <asp:DropDownList id="ddlFamiliaProducto" runat="server" />
    Línea de venta <asp:DropDownList id="ddlLineaVenta" runat="server" />
    Definición de almacenaje <asp:DropDownList id="ddlDefinicionAlmacenaje" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Identificador" SortExpression="Identificador">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Identificador").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("Identificador") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
