<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_RegistraFaltanteCargaCamionDet" %>
<html>
<head><title>Carga a cero de etiqueta maestra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <input type="button" value="Consultar" id="cmdConsultar" onclick="location.href='/LORSANIX/Salidas/sld_RegistraFaltanteCargaCamionDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&IDAnden=' + encodeURIComponent(document.Form1.txtIDAnden.value) + '&IDEmbarque=' + encodeURIComponent(document.Form1.txtIDEmbarque.value) + '&IDDetalleEmbarque=' + encodeURIComponent(document.Form1.txtIDDetalleEmbarque.value) + '&EtiquetaMaestra=' + encodeURIComponent(document.Form1.txtEtiquetaMaestra.value)" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="submit" value="Registra carga cero" id="cmdRegistraCargaCero" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
            <asp:TemplateColumn HeaderText="Carga cero">
                <ItemTemplate> <asp:CheckBox id="chkCargaCero" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
