<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.comm_UbicacionDatos" %>
<html>
<head><title>Selección de ubicaciones</title>
<script type="text/javascript" src="/LORSANIX/Catalogos/comm_Selecciona.js"></script>
<script type="text/javascript">var Campos = ['txtIDUbicacion', 'txtIDNaveU', 'txtIDAreaU', 'txtIDSectorU', 'txtIDPasilloU', 'txtIDLadoU', 'txtPosX', 'txtPosY', 'txtCapacidad'];</script>
</head>
<body>
<form id="Form1" runat="server">
    <h3>Selección de ubicaciones</h3>
    Bodega <asp:DropDownList id="ddlBodega" runat="server" AutoPostBack="True" />
    Nave <asp:DropDownList id="ddlNave" runat="server" AutoPostBack="True" />
    Área <asp:DropDownList id="ddlArea" runat="server" AutoPostBack="True" />
    Sector <asp:DropDownList id="ddlSector" runat="server" AutoPostBack="True" />
    Pasillo <asp:DropDownList id="ddlPasillo" runat="server" AutoPostBack="True" />
    Lado <asp:DropDownList id="ddlLado" runat="server" AutoPostBack="True" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUbicacion" SortExpression="IDUbicacion">
                <ItemTemplate><a href="#" onclick='return Selecciona(<%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDUbicacion").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDNave").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDArea").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDSector").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDPasillo").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("IDLado").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("PosX").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("PosY").ToString(), true) %>, <%# System.Web.HttpUtility.JavaScriptStringEncode(Eval("Capacidad").ToString(), true) %>)'><%# Eval("IDUbicacion") %></a></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
            <asp:BoundColumn DataField="NombreArea" HeaderText="NombreArea" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="NombreEstado" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
