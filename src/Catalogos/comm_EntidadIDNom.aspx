<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_EntidadIDNom" %>
<html>
<head><title>Selección</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
</head>
<body>
<form id="Form1" runat="server">
    <h3><asp:Label id="lblTitulo" runat="server" /></h3>
    <asp:Label id="lblSubtitulo" runat="server" />
    <asp:TextBox id="txtNombreTabla" runat="server" style="display:none" />
    <asp:Label id="lblNombreTabla" runat="server" Visible="False" />
    <asp:Label id="lblNombreCampo" runat="server" Visible="False" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblID1" runat="server" Visible="False" />
    <asp:Label id="lblID2" runat="server" Visible="False" />
    <asp:Label id="lblID3" runat="server" Visible="False" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Identificador" SortExpression="ID">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Identificador").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Nombre").ToString(), true) %>)'><%# Eval("Identificador") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
</form>
<script type="text/javascript">var Entidad = document.getElementById('txtNombreTabla').value; var Campos = ['txtID' + Entidad, 'txtNombre' + Entidad];</script>
</body>
</html>
