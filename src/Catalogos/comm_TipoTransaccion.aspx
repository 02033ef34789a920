<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_TipoTransaccion" %>
<html>
<head><title>Selección de tipos de transacción</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDTipoTransaccion', 'txtNombreTipoTransaccion'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de tipos de transacción</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoTransaccion" SortExpression="T.IDTipoTransaccion">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDTipoTransaccion").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("IDTipoTransaccion") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="T.Nombre" />
            <asp:BoundColumn DataField="IDClaseTipoTransaccion" HeaderText="IDClaseTipoTransaccion" SortExpression="IDClaseTipoTransaccion" />
            <asp:BoundColumn DataField="NombreClase" HeaderText="NombreClase" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
