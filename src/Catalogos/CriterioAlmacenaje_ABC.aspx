<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioAlmacenaje_ABC" %>
<html>
<head><title>Criterio de almacenaje</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Uso de ubicación <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <input type="button" value="Uso ubicación" id="cmdUsoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de ubicación <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <input type="button" value="Tipo ubicación" id="cmdTipoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    Mezclar producto <asp:DropDownList id="ddlMezclarProducto" runat="server" />
    Mezclar lote <asp:DropDownList id="ddlMezclarLote" runat="server" />
    Mezclar armado <asp:DropDownList id="ddlMezclarArmado" runat="server" />
    Mezclar caducidad <asp:DropDownList id="ddlMezclarCaducidad" runat="server" />
    Mezclar estado calidad <asp:DropDownList id="ddlMezclarEstadoCalidad" runat="server" />
    Mezclar tipo contenedor <asp:DropDownList id="ddlMezclarTipoContenedor" runat="server" />
    <asp:TextBox id="txtURL" runat="server" style="display:none" />
    <asp:CheckBox id="chkConfiguracionProducto" runat="server" AutoPostBack="True" Text="Configuración producto" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioAlmacenaje.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioAlmacenaje.aspx'" />
</form>
</body>
</html>
