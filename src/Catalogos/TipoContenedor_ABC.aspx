<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoContenedor_ABC" %>
<html>
<head><title>Tipo de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Tipo de contenedor <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Unidad por caja <asp:TextBox id="txtUnidadPorCaja" runat="server" />
    Cajas por contenedor <asp:TextBox id="txtCajaXContenedor" runat="server" />
    Ubicación inicial <asp:TextBox id="txtIDUbicacionInicial" runat="server" />
    Ubicación final <asp:TextBox id="txtIDUbicacionFinal" runat="server" />
    Clase de motivo de ajuste <asp:DropDownList id="ddlClaseMotivoAjuste" runat="server" />
    Motivo de ajuste <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    <asp:TextBox id="txtNombreMotivoAjuste" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='TipoContenedor.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='TipoContenedor.aspx'" />
</form>
</body>
</html>
