<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProductoSustituto" %>
<html>
<head><title>Productos sustitutos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto_ABC.aspx?IDDestino=0&IDCompania=0&IDProductoBase=0&IDProductoSustituto=0'" />
    <input type="button" value="Alta en bloque" id="cmdAltaBloque" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoSustituto_ABCBloque.aspx?IDDestino=0&IDCompania=0&IDProductoBase=0&IDProductoSustituto=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" SortExpression="NombreDestino" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="NombreCompania" />
            <asp:TemplateColumn HeaderText="IDProductoBase" SortExpression="PS.IDProductoBase">
                <ItemTemplate><asp:HyperLink id="lnkProductoBase" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDProductoBase") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/ProductoSustituto_ABC.aspx?IDDestino=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDDestino").ToString()) + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDProductoBase=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProductoBase").ToString()) + "&IDProductoSustituto=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDProductoSustituto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreProductoBase" HeaderText="NombreProductoBase" SortExpression="NombreProductoBase" />
            <asp:BoundColumn DataField="IDProductoSustituto" HeaderText="IDProductoSustituto" SortExpression="PS.IDProductoSustituto" />
            <asp:BoundColumn DataField="NombreProductoSustituto" HeaderText="NombreProductoSustituto" SortExpression="NombreProductoSustituto" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" SortExpression="Prioridad" />
            <asp:BoundColumn DataField="FactorSustitucionA" HeaderText="FactorSustitucionA" SortExpression="FactorSustitucionA" />
            <asp:BoundColumn DataField="FactorSustitucionB" HeaderText="FactorSustitucionB" SortExpression="FactorSustitucionB" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" SortExpression="FechaInicio" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" SortExpression="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
