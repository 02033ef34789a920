<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ProductoConversion_ABC" %>
<html>
<head><title>Producto de conversión</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto origen <asp:TextBox id="txtIDProductoOrigen" runat="server" />
    <input type="button" value="Producto origen" id="cmdProductoOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoOrigen" runat="server" ReadOnly="True" />
    Producto destino <asp:TextBox id="txtIDProductoDestino" runat="server" />
    <input type="button" value="Producto destino" id="cmdProductoDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProductoDestino" runat="server" ReadOnly="True" />
    Factor de conversión <asp:DropDownList id="ddlFactorConversion" runat="server">
        <asp:ListItem Value="Multiplica">Multiplica</asp:ListItem>
        <asp:ListItem Value="Divide">Divide</asp:ListItem>
    </asp:DropDownList>
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <input type="button" value="Fecha fin" id="cmdFechaFin" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoConversion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ProductoConversion.aspx'" />
</form>
</body>
</html>
