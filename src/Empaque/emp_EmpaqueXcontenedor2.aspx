<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueXcontenedor2" %>
<html>
<head><title>emp_EmpaqueXcontenedor2</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtEtiquetaMaestraEscaneo" runat="server" />
    <input type="submit" value="cmdEtiqMaestraEscaneo" id="cmdEtiqMaestraEscaneo" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:ListBox id="ListBox1" runat="server" />
    <asp:DropDownList id="dpDestinos" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDZona" runat="server" />
    <asp:TextBox id="txtNombreZona" runat="server" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    <input type="submit" value="cmdTipoContenedor" id="cmdTipoContenedor" runat="server" />
    <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:Button id="cmdImprimeEtiquetas" runat="server" />
    <input type="submit" value="cmdEmpaque" id="cmdEmpaque" runat="server" />
    <asp:Label id="lblMensajeFinEmpaque" runat="server" />
    <asp:Label id="LblSubtitulos" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="Producto" HeaderText="Nombre" SortExpression="Producto" />
            <asp:BoundColumn DataField="IDTC" HeaderText="IDTC" SortExpression="IDTC" />
            <asp:BoundColumn DataField="TipoContenedor" HeaderText="Tipo Contenedor" SortExpression="TipoContenedor" />
            <asp:BoundColumn DataField="Surtida" HeaderText="Surtida" SortExpression="Surtida" />
            <asp:BoundColumn DataField="Empacada" HeaderText="Empacada" SortExpression="Empacada" />
            <asp:BoundColumn DataField="Porcentaje" HeaderText="%" SortExpression="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtDesempacaProducto" runat="server" />
    <input type="submit" value="cmdDesempaca" id="cmdDesempaca" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:TextBox id="txtEtiquetaMaestra" runat="server" AutoPostBack="True" />
    <asp:DropDownList id="ddlIDDocumentoSalida" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:Label id="lblArregloProductos" runat="server" />
    <asp:Label id="lblArregloProductos2" runat="server" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:Label id="lblConfirmaProductoEmpaque" runat="server" />
    <asp:Label id="lblConfirmaDatos" runat="server" />
    <asp:Label id="lblCargaCamion" runat="server" />
    <asp:Label id="lblIDEstadoRegistroSurtido" runat="server" />
    <asp:Label id="lblCantidadProducto" runat="server" />
    <asp:Label id="lblIDProducto" runat="server" />
    <asp:Label id="lblCantidadTotal" runat="server" />
    <asp:Label id="Cantidad" runat="server" />
    <asp:Label id="lblCantidadMenor" runat="server" />
    <asp:Label id="lblPesoValores" runat="server" />
    <asp:Label id="lblIDEmbarque" runat="server" />
    <asp:Label id="lblIDDetalleEmbarque" runat="server" />
    <asp:Label id="lblIDTipoSalida" runat="server" />
    <input type="submit" value="cmdGeneraEtiquetas" id="cmdGeneraEtiquetas" runat="server" />
    <input type="submit" value="cmdEtiqMaestra" id="cmdEtiqMaestra" runat="server" />
    <asp:Label id="lblDestino" runat="server" />
</form>
</body>
</html>
