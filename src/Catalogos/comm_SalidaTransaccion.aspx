<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_SalidaTransaccion" %>
<html>
<head><title>Selección de tipos de salida y transacción</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDTipoSalida', 'txtNombreTipoSalida', 'txtIDTipoTransaccion', 'txtNombreTipoTransaccion'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de tipos de salida y transacción</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoSalida" SortExpression="IDTipoSalida">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDTipoSalida").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("NombreTipoSalida").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDTipoTransaccion").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("NombreTipoTransaccion").ToString(), true) %>)'><%# Eval("IDTipoSalida") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoSalida" HeaderText="NombreTipoSalida" SortExpression="NombreTipoSalida" />
            <asp:BoundColumn DataField="IDTipoTransaccion" HeaderText="IDTipoTransaccion" SortExpression="IDTipoTransaccion" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" SortExpression="NombreTipoTransaccion" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
