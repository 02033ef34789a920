<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_CancelaDoctosEntradaDet" %>
<html>
<head><title>Detalle del documento de entrada por cancelar</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    <asp:TextBox id="txtFechaInicio" runat="server" style="display:none" />
    <asp:TextBox id="txtFechaFin" runat="server" style="display:none" />
    <asp:TextBox id="txtOpcion" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" SortExpression="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" SortExpression="CantidadRecibida" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='doc_CancelaDoctosEntrada.aspx?BodegaID=' + document.Form1.txtBodegaID.value + '&FechaInicio=' + document.Form1.txtFechaInicio.value + '&FechaFin=' + document.Form1.txtFechaFin.value + '&Opcion=' + document.Form1.txtOpcion.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='doc_CancelaDoctosEntrada.aspx?BodegaID=' + document.Form1.txtBodegaID.value + '&FechaInicio=' + document.Form1.txtFechaInicio.value + '&FechaFin=' + document.Form1.txtFechaFin.value + '&Opcion=' + document.Form1.txtOpcion.value" />
</form>
</body>
</html>
