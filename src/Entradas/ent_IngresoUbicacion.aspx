<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_IngresoUbicacion" %>
<html>
<head><title>Ingreso de producto a una ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=700,height=500,scrollbars=yes')" />
    Estado de la ubicación <asp:TextBox id="txtIDEstadoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreEstadoUbicacion" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    <input type="button" value="Tipo de ingreso" id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Unidad <asp:TextBox id="txtUnidadProducto" runat="server" />
    <input type="submit" value="Unidad" id="cmdUnidadProducto" runat="server" />
    Unidades por caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Factor de salida <asp:TextBox id="txtFactorSalidaAlmacen" runat="server" />
    Cajas por pallet <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Clase de motivo de ajuste <asp:DropDownList id="ddlClaseMotivoAjuste" runat="server" />
    Motivo de ajuste <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    <asp:TextBox id="txtNombreMotivoAjuste" runat="server" />
    <input type="button" value="Motivo de ajuste" id="cmdMotivoAjuste" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoAjuste', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtAplicaMotivoAjuste" runat="server" style="display:none" />
    <asp:TextBox id="txtIngreso" runat="server" style="display:none" />
    <input type="button" value="Ingreso" id="cmdIngreso" runat="server" />
    <input type="submit" value="Ingreso" id="cmdIngreso1" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" SortExpression="C.IDConjunto" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
