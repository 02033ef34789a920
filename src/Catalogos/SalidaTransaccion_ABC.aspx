<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.SalidaTransaccion_ABC" %>
<html>
<head><title>Transacción de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <input type="button" value="Tipo de salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" ReadOnly="True" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <input type="button" value="Tipo de transacción" id="cmdTipoTransaccion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_TipoTransaccion.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/SalidaTransaccion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/SalidaTransaccion.aspx'" />
</form>
</body>
</html>
