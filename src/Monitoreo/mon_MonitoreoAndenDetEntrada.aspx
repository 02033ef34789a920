<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoAndenDetEntrada" %>
<html>
<head><title>Actividad de entrada del andén</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Actividad de entrada del andén</h3>
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" SortExpression="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="" id="Button3" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Uso <asp:TextBox id="txtIDUsoAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreUsoAnden" runat="server" ReadOnly="True" />
    Estado <asp:TextBox id="txtIDEstadoAnden" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoAnden" runat="server" ReadOnly="True" />
    Recepción <asp:TextBox id="txtIDRecepcion" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
        </Columns>
    </asp:DataGrid>
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" ReadOnly="True" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
