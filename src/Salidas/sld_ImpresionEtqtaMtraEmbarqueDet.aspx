<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ImpresionEtqtaMtraEmbarqueDet" %>
<html>
<head><title>sld_ImpresionEtqtaMtraEmbarqueDet</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="Etiqueta Maestra" SortExpression="EtiquetaMaestra" />
            <asp:BoundColumn DataField="SecuenciaCarga" HeaderText="Secuencia Carga" SortExpression="SecuenciaCarga" />
            <asp:TemplateColumn HeaderText="Imprimir">
                <ItemTemplate> <asp:CheckBox id="chkImprime" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdImprimir1" id="cmdImprimir1" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdImprimirEtiqueta" id="cmdImprimirEtiqueta" runat="server" />
</form>
</body>
</html>
