<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionDocto" %>
<html>
<head><title>Recepción de documento</title></head>
<body>
<form id="Form1" runat="server">
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Compania ID <asp:TextBox id="txtCompaniaID" runat="server" />
    Compania desc <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_DoctosEntradaEnAnden.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_DoctosEntradaEnAnden.aspx'" />
    <input type="button" value="Imp reporte" id="cmdImpReporte" runat="server" />
    <input type="submit" value="Recepcion completa" id="cmdRecepcionCompleta" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:TemplateColumn HeaderText="Recibir">
                <ItemTemplate><asp:HyperLink id="lnkRecibir" runat="server" Text="Recibir" NavigateUrl='<%# "/LORSANIX/Entradas/ent_RecepcionPartida.aspx?IDDocto=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&IDDetalleIngreso=" + DataBinder.Eval(Container.DataItem, "IDDetalleIngreso") + "&Pesar=" + DataBinder.Eval(Container.DataItem, "Pesar") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" SortExpression="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" SortExpression="CantidadRecibida" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="Pesar" HeaderText="Pesar" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre origen <asp:TextBox id="txtNombreOrigen" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    Url <asp:TextBox id="txtUrl" runat="server" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Cita transporte <asp:TextBox id="txtIDCitaTransporte" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    Anden <asp:TextBox id="txtIDAnden" runat="server" />
    Distribucion ingreso <asp:TextBox id="txtDistribucionIngreso" runat="server" />
    Lista distribucion <asp:TextBox id="txtListaDistribucion" runat="server" />
</form>
</body>
</html>
