<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Armado_ABC" %>
<html>
<head><title>Armado</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Armado <asp:TextBox id="txtIDArmado" runat="server" />
    Unidad de tiempo <asp:TextBox id="txtIDUnidadTiempo" runat="server" />
    <input type="button" value="Unidad de tiempo" id="cmdUnidadTiempo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UnidadTiempo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreUnidad" runat="server" ReadOnly="True" />
    Peso contenedor <asp:TextBox id="txtPesoContenedor" runat="server" />
    Largo contenedor <asp:TextBox id="txtLargoContenedor" runat="server" />
    Ancho contenedor <asp:TextBox id="txtAnchoContenedor" runat="server" />
    Alto contenedor <asp:TextBox id="txtAltoContenedor" runat="server" />
    Volumen contenedor <asp:TextBox id="txtVolumenContenedor" runat="server" />
    Tiempo de carga <asp:TextBox id="txtTiempoCarga" runat="server" />
    Cajas por conjunto <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidades por caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Camas por conjunto <asp:TextBox id="txtCamaConjunto" runat="server" />
    <asp:CheckBox id="chkArmadoOrigen" runat="server" AutoPostBack="True" Text="Armado por origen" />
    <asp:TextBox id="txtCajaXConjuntoAnt" runat="server" style="display:none" />
    <asp:TextBox id="txtUnidadXCajaAnt" runat="server" style="display:none" />
    <asp:TextBox id="txtURL" runat="server" style="display:none" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    Tiempo de descarga <asp:TextBox id="txtTiempoDescarga" runat="server" />
    DUN 14 <asp:TextBox id="txtDUN14" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Armado.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Armado.aspx'" />
</form>
</body>
</html>
