<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.IngresoTransaccion_ABC" %>
<html>
<head><title>Transacción de ingreso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <input type="button" value="Tipo de ingreso" id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" ReadOnly="True" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <input type="button" value="Tipo de transacción" id="cmdTipoTransaccion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_TipoTransaccion.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/IngresoTransaccion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/IngresoTransaccion.aspx'" />
</form>
</body>
</html>
