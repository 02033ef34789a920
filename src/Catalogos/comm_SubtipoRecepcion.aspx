<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_SubtipoRecepcion" %>
<html>
<head><title>Selección de subtipos de recepción</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDSubtipoRecepcion', 'txtNombreSubtipoRecepcion'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de subtipos de recepción</h3>
    Tipo de recepción <asp:Label id="lblIDTipoRecepcion" runat="server" /> <asp:Label id="lblNombreTipoRecepcion" runat="server" /><br />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Identificador" SortExpression="IDSubtipoRecepcion">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Identificador").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("Identificador") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
