<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueSurtido" %>
<html>
<head><title>emp_EmpaqueSurtido</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="submit" value="cmdTipo" id="cmdTipo" runat="server" />
    <asp:DropDownList id="ddlIDDocumentoSalida" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    <asp:Button id="cmdImprimeEtiquetas" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:Label id="LblSubtitulos" runat="server" />
    <asp:CheckBox id="ckbTodos" runat="server" AutoPostBack="True" />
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
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdGeneraEtiquetas" id="cmdGeneraEtiquetas" runat="server" />
    <input type="submit" value="cmdEmpaque" id="cmdEmpaque" runat="server" />
    <asp:Label id="lblDestino" runat="server" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
</form>
</body>
</html>
