<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_UnidadTransporte" %>
<html>
<head><title>Selección de unidades de transporte</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDUnidadTransporte', 'txtNombreUnidadTransporte'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de unidades de transporte</h3>
    Tipo de transporte <asp:Label id="lblIDTipoTransporte" runat="server" /> <asp:Label id="lblNombreTipoTransporte" runat="server" /><br />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUnidadTransporte" SortExpression="IDUnidadTransporte">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDUnidadTransporte").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("IDUnidadTransporte") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="UT.Nombre" />
            <asp:BoundColumn DataField="Placas" HeaderText="Placas" SortExpression="Placas" />
            <asp:BoundColumn DataField="NumeroEconomico" HeaderText="NumeroEconomico" SortExpression="NumeroEconomico" />
            <asp:BoundColumn DataField="NombreLineaTransporte" HeaderText="NombreLineaTransporte" />
            <asp:BoundColumn DataField="NombreClaseUniTrans" HeaderText="NombreClaseUniTrans" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
