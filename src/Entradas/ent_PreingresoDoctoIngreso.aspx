<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_PreingresoDoctoIngreso" %>
<html>
<head><title>Preingreso de documento de ingreso</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega')" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    Busqueda <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:Button id="cmdAplicaFiltro" runat="server" Text="Aplica filtro" />
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Detalle ingreso <asp:DropDownList id="ddlDetalleIngreso" runat="server" AutoPostBack="True" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Etiquetas impresas <asp:TextBox id="txtEtiquetasImpresas" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Impresora <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <asp:Button id="cmdAceptar" runat="server" Text="Aceptar" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_CreaIngresoDetEnAnden.aspx'" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_CreaIngresoDetEnAnden.aspx'" />
</form>
</body>
</html>
