<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ImpresionEtqtaMtraEmbarqueDet" %>
<html>
<head><title>Etiquetas maestras del embarque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx' + location.search + ''" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" ReadOnly="True" />
    Detalle <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" SortExpression="EtiquetaMaestra" />
            <asp:BoundColumn DataField="SecuenciaCarga" HeaderText="SecuenciaCarga" SortExpression="SecuenciaCarga" />
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="submit" value="Imprimir etiqueta" id="cmdImprimirEtiqueta" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx' + location.search + ''" />
</form>
</body>
</html>
