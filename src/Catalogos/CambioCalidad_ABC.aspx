<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CambioCalidad_ABC" %>
<html>
<head><title>Cambio de estado de calidad</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:Label id="lblCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Estado de calidad origen <asp:TextBox id="txtIDEstadoCalidadOrigen" runat="server" />
    <input type="button" value="Estado de calidad origen" id="cmdEstadoCalidadO" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCalidadO" runat="server" ReadOnly="True" />
    Estado de calidad destino <asp:TextBox id="txtIDEstadoCalidadDestino" runat="server" />
    <input type="button" value="Estado de calidad destino" id="cmdEstadoCalidadD" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCalidadD" runat="server" ReadOnly="True" />
    Tipo de movimiento <asp:TextBox id="txtTipoMovimiento" runat="server" />
    Motivo de control de calidad <asp:TextBox id="txtIDMotivoControlCalidad" runat="server" />
    <asp:Label id="Origen" runat="server" style="display:none" />
    <asp:Label id="Destino" runat="server" style="display:none" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CambioCalidad.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CambioCalidad.aspx'" />
</form>
</body>
</html>
