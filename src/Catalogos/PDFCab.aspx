<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PDFCab" %>
<html>
<head><title>Plantillas PDF</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx?IDPDF=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDPDF" SortExpression="IDPDF">
                <ItemTemplate><asp:HyperLink id="lnkIDPDF" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDPDF") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/PDF_ABC.aspx?IDPDF=" + DataBinder.Eval(Container.DataItem, "IDPDF") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoPDF" HeaderText="IDTipoPDF" SortExpression="P.IDTipoPDF" />
            <asp:BoundColumn DataField="NombreTipoPDF" HeaderText="NombreTipoPDF" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="CopiasCartaX" HeaderText="CopiasCartaX" />
            <asp:BoundColumn DataField="CopiasCartaY" HeaderText="CopiasCartaY" />
            <asp:BoundColumn DataField="LineasDetalle" HeaderText="LineasDetalle" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
