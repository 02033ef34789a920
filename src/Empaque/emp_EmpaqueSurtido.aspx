<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueSurtido" %>
<html>
<head><title>Empaque de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="Tipo de producto" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Documento de salida <asp:DropDownList id="ddlIDDocumentoSalida" runat="server" AutoPostBack="True" />
    Tipo de salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Número de etiquetas <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    <asp:Button id="cmdImprimeEtiquetas" runat="server" Text="Imprime etiquetas" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="LblSubtitulos" runat="server" />
    <asp:CheckBox id="ckbTodos" runat="server" AutoPostBack="True" Text="Todos" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="RS.IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="RS.IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" SortExpression="RS.IDSubDetalleSalida" />
            <asp:BoundColumn DataField="FechaHoraSurtido" HeaderText="FechaHoraSurtido" SortExpression="RS.FechaHoraSurtido" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="RS.IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="EAN13" HeaderText="EAN13" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="RS.IDUsuario" />
            <asp:BoundColumn DataField="IDEmbarque" HeaderText="IDEmbarque" SortExpression="RS.IDEmbarque" />
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" SortExpression="RS.IDDetalleEmbarque" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" SortExpression="RS.CantidadSurtida" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="RS.IDEstadoCalidad" />
            <asp:BoundColumn DataField="IDTipoContenedor" HeaderText="IDTipoContenedor" SortExpression="RS.IDTipoContenedor" />
            <asp:BoundColumn DataField="Lote" HeaderText="Lote" SortExpression="RS.Lote" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" SortExpression="RS.UnidadXCaja" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" SortExpression="RS.CajaXConjunto" />
            <asp:BoundColumn DataField="PesoSurtido" HeaderText="PesoSurtido" />
            <asp:BoundColumn DataField="IDUbicacionActual" HeaderText="IDUbicacionActual" SortExpression="RS.IDUbicacionActual" />
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" SortExpression="RS.IDConjunto" />
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" SortExpression="RS.EtiquetaMaestra" />
            <asp:BoundColumn DataField="IDUsuarioTrans" HeaderText="IDUsuarioTrans" />
            <asp:BoundColumn DataField="NumeroPaquete" HeaderText="NumeroPaquete" SortExpression="RS.NumeroPaquete" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate> <asp:TextBox id="txtCantidad" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Empacar">
                <ItemTemplate> <asp:CheckBox id="Checkbox2" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="submit" value="Genera etiquetas" id="cmdGeneraEtiquetas" runat="server" />
    <input type="submit" value="Empaque" id="cmdEmpaque" runat="server" />
    <asp:Label id="lblDestino" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
</form>
</body>
</html>
