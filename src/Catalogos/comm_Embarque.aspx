<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_Embarque" %>
<html>
<head><title>Selección de embarques</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDEmbarque'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de embarques</h3>
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDEmbarque").ToString(), true) %>)'><%# Eval("IDEmbarque") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="NombreTipoEmbarque" HeaderText="NombreTipoEmbarque" SortExpression="NombreTipoEmbarque" />
            <asp:BoundColumn DataField="FechaSurtido" HeaderText="FechaSurtido" SortExpression="FechaSurtido" />
            <asp:BoundColumn DataField="FechaEntrega" HeaderText="FechaEntrega" SortExpression="FechaEntrega" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
