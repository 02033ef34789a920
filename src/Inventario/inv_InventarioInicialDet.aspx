<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_InventarioInicialDet" %>
<html>
<head><title>Detalle de inventario inicial</title></head>
<body>
<form id="Form1" runat="server">
    Regreso: <asp:TextBox id="txtUrl" runat="server" /><br />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Tipo de contenedor: <asp:TextBox id="txtIDTipoContenedor" runat="server" /><br />
    Nombre tipo: <asp:TextBox id="txtNombreTipo" runat="server" /><br />
    Contenedor: <asp:TextBox id="txtIDContenedor" runat="server" /><br />
    Estado de calidad: <asp:TextBox id="txtIDEstadoCalidad" runat="server" /><br />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEstadoCalidad" runat="server" /><br />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" /><br />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" /><br />
    Área: <asp:TextBox id="txtIDArea" runat="server" /><br />
    Sector: <asp:TextBox id="txtIDSector" runat="server" /><br />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" /><br />
    Lado: <asp:TextBox id="txtIDLado" runat="server" /><br />
    Pos x: <asp:TextBox id="txtPosX" runat="server" /><br />
    Pos y: <asp:TextBox id="txtPosY" runat="server" /><br />
    Lote fabricante: <asp:TextBox id="txtLoteFabricante" runat="server" /><br />
    Lote proveedor: <asp:TextBox id="txtLoteProveedor" runat="server" /><br />
    Cajas por pallet: <asp:TextBox id="txtCajaXConjunto" runat="server" /><br />
    Unidades por caja: <asp:TextBox id="txtUnidadXCaja" runat="server" /><br />
    Cantidad: <asp:TextBox id="txtCantidad" runat="server" /><br />
    Fecha de reanálisis: <asp:TextBox id="txtFechaReanalisis" runat="server" /><br />
    Fecha de caducidad: <asp:TextBox id="txtFechaCaducidad" runat="server" /><br />
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Tipo de ingreso: <asp:TextBox id="txtIDTipoIngreso" runat="server" /><br />
    Origen: <asp:TextBox id="txtIDOrigen" runat="server" /><br />
    Total de ubicaciones: <asp:TextBox id="txtTotalUbicaciones" runat="server" /><br />
</form>
</body>
</html>
