<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Usuario" %>
<html>
<head><title>Selección de usuarios</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDUsuario', 'txtNombreUsuario'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de usuarios</h3>
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUsuario" SortExpression="IDUsuario">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDUsuario").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("IDUsuario") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="U.Nombre" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="ApellidoPaterno" SortExpression="U.ApellidoPaterno" />
            <asp:BoundColumn DataField="NombreTipo" HeaderText="NombreTipo" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="NombreEstado" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
