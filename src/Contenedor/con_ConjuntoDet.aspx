<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_ConjuntoDet" %>
<html>
<head><title>Detalle de pallet</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto <asp:TextBox id="txtNombreProducto" runat="server" />
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Url <asp:TextBox id="txtUrl" runat="server" />
    Conjunto <asp:TextBox id="txtIDConjunto" runat="server" />
    Conjunto filtro <asp:TextBox id="txtIDConjuntoFiltro" runat="server" />
    Nombre tipo <asp:TextBox id="txtNombreTipo" runat="server" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    Documento ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Nombre estado calidad <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Unidad medida <asp:TextBox id="txtIDUnidadMedida" runat="server" />
    Nombre unidad medida <asp:TextBox id="txtNombreUnidadMedida" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    Pos x <asp:TextBox id="txtPosX" runat="server" />
    Pos y <asp:TextBox id="txtPosY" runat="server" />
    Posición <asp:TextBox id="txtPosicion" runat="server" />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Caja x conjunto <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidad x caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Fecha reanálisis <asp:TextBox id="txtFechaReanalisis" runat="server" />
    Fecha caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    Nota1 <asp:TextBox id="txtNota1" runat="server" />
    Nota2 <asp:TextBox id="txtNota2" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
