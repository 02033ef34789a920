<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.DetallePDF" %>
<html>
<head><title>Detalle de la plantilla PDF</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    PDF <asp:TextBox id="txtIDPDF" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombrePDF" runat="server" ReadOnly="True" />
    Tipo de PDF <asp:TextBox id="txtIDTipoPDF" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoPDF" runat="server" ReadOnly="True" />
    Detalle <asp:TextBox id="txtIDDetallePDF" runat="server" />
    Campo <asp:TextBox id="txtCampo" runat="server" />
    Campos <asp:DropDownList id="ddlCampos" runat="server" />
    Campo <asp:DropDownList id="ddlCampo" runat="server" />
    Objeto <asp:TextBox id="txtObjeto" runat="server" />
    Fuente <asp:DropDownList id="ddlFuente" runat="server" />
    Tamaño <asp:TextBox id="txtTamaño" runat="server" />
    Xi <asp:TextBox id="txtXi" runat="server" />
    Xf <asp:TextBox id="txtXf" runat="server" />
    Yi <asp:TextBox id="txtYi" runat="server" />
    Yf <asp:TextBox id="txtYf" runat="server" />
    Valor <asp:TextBox id="txtValor" runat="server" />
    Tipo de código <asp:TextBox id="txtIDTipoCodigo" runat="server" />
    Detalle núm. <asp:TextBox id="txtDetalleNum" runat="server" />
    Salto <asp:TextBox id="txtSalto" runat="server" />
    Salto <asp:DropDownList id="ddlSalto" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <input type="button" value="Compañía" id="cmdCompania" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Compania', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx?IDPDF=' + document.Form1.txtIDPDF.value" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetallePDF" HeaderText="IDDetallePDF" SortExpression="IDDetallePDF" />
            <asp:BoundColumn DataField="Campo" HeaderText="Campo" SortExpression="Campo" />
            <asp:BoundColumn DataField="Objeto" HeaderText="Objeto" SortExpression="Objeto" />
            <asp:BoundColumn DataField="Fuente" HeaderText="Fuente" SortExpression="Fuente" />
            <asp:BoundColumn DataField="Tamaño" HeaderText="Tamaño" SortExpression="Tamaño" />
            <asp:BoundColumn DataField="Xi" HeaderText="Xi" SortExpression="Xi" />
            <asp:BoundColumn DataField="Xf" HeaderText="Xf" SortExpression="Xf" />
            <asp:BoundColumn DataField="Yi" HeaderText="Yi" SortExpression="Yi" />
            <asp:BoundColumn DataField="Yf" HeaderText="Yf" SortExpression="Yf" />
            <asp:BoundColumn DataField="Valor" HeaderText="Valor" SortExpression="Valor" />
            <asp:BoundColumn DataField="IDTipoCodigo" HeaderText="IDTipoCodigo" SortExpression="IDTipoCodigo" />
            <asp:BoundColumn DataField="DetalleNum" HeaderText="DetalleNum" SortExpression="DetalleNum" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="Salto" HeaderText="Salto" SortExpression="Salto" />
            <asp:ButtonColumn Text="Seleccionar" CommandName="Select" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PDF_ABC.aspx?IDPDF=' + document.Form1.txtIDPDF.value" />
</form>
</body>
</html>
