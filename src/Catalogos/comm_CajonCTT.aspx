<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_CajonCTT" %>
<html>
<head><title>Selección de cajones libres</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDAreaCajon', 'txtNombreAreaCajon', 'txtIDPasilloCajon', 'txtNombrePasilloCajon', 'txtIDLadoCajon', 'txtIDCajon'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de cajones libres</h3>
    Bodega <asp:DropDownList id="ddlBodega" runat="server" AutoPostBack="True" />
    Área <asp:DropDownList id="ddlAreaCajon" runat="server" AutoPostBack="True" />
    Pasillo <asp:DropDownList id="ddlPasilloCajon" runat="server" AutoPostBack="True" />
    Lado <asp:DropDownList id="ddlLadoCajon" runat="server" AutoPostBack="True" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDCajon" SortExpression="C.IDCajon">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDAreaCajon").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("NombreAreaCajon").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDPasilloCajon").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("NombrePasilloCajon").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDLadoCajon").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDCajon").ToString(), true) %>)'><%# Eval("IDCajon") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreAreaCajon" HeaderText="NombreAreaCajon" />
            <asp:BoundColumn DataField="IDPasilloCajon" HeaderText="IDPasilloCajon" />
            <asp:BoundColumn DataField="IDLadoCajon" HeaderText="IDLadoCajon" />
            <asp:BoundColumn DataField="NombreEstadoCajon" HeaderText="NombreEstadoCajon" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
