<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.EntidadABC" %>
<html>
<head><title>Catálogo</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTitulo" runat="server" />
    <asp:Label id="lblSubtitulo" runat="server" />
    <asp:Label id="lblNombreTabla" runat="server" Visible="False" />
    <asp:Label id="lblNombreCampo" runat="server" Visible="False" />
    <asp:TextBox id="txtNombreTabla" runat="server" Visible="False" />
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="Identificador" HeaderText="Identificador" SortExpression="ID" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:HyperLink id="hlModifica" runat="server" Text="Modificar" NavigateUrl='<%# "EntidadABC_ABC.aspx?Entidad=" + Request.QueryString["Entidad"] + "&Identificador=" + Eval("Identificador") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='EntidadABC_ABC.aspx' + location.search + '&Identificador=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
