<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Volumen" %>
<html>
<head><title>Selección de volúmenes</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDVolumen', 'txtVolumen'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de volúmenes</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDVolumen" SortExpression="IDVolumen">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDVolumen").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Volumen").ToString(), true) %>)'><%# Eval("IDVolumen") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="LadoFrontal" HeaderText="LadoFrontal" />
            <asp:BoundColumn DataField="Altura" HeaderText="Altura" />
            <asp:BoundColumn DataField="Profundidad" HeaderText="Profundidad" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
