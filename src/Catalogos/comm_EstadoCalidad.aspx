<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_EstadoCalidad" %>
<html>
<head><title>Selección de estados de calidad</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDEdoCalidad', 'txtNombreEdoCalidad'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de estados de calidad</h3>
    Estado de calidad <asp:TextBox id="txtEstadoCalidad" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDEstadoCalidad").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("IDEstadoCalidad") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
