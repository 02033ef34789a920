<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_AndenSTT" %>
<html>
<head><title>Selección de andenes</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDAnden', 'txtNombreAnden'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de andenes</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtIDEstadoAnden" runat="server" style="display:none" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDAnden" SortExpression="IDAnden">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDAnden").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("IDAnden") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="NombreTipoAnden" HeaderText="NombreTipoAnden" />
            <asp:BoundColumn DataField="NombreEstadoAnden" HeaderText="NombreEstadoAnden" />
            <asp:BoundColumn DataField="NombreUsoAnden" HeaderText="NombreUsoAnden" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
