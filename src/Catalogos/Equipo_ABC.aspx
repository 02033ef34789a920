<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Equipo_ABC" %>
<html>
<head><title>Equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Equipo: <asp:TextBox id="txtIDEquipo" runat="server" /><br />
    Tipo equipo: <asp:TextBox id="txtIDTipoEquipo" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoEquipo')" />
    <asp:TextBox id="txtNombreTipoEquipo" runat="server" ReadOnly="True" /><br />
    Estado equipo: <asp:TextBox id="txtIDEstadoEquipo" runat="server" />
    <input type="button" value="Estado" id="cmdEstado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoEquipo')" />
    <asp:TextBox id="txtNombreEstadoEquipo" runat="server" ReadOnly="True" /><br />
    Usuario: <asp:TextBox id="txtIDUsuario" runat="server" />
    <input type="button" value="Usuario" id="cmdUsuario" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Usuario.aspx')" />
    <asp:TextBox id="txtNombreUsuario" runat="server" ReadOnly="True" /><br />
    Nombre: <asp:TextBox id="txtNombre" runat="server" /><br />
    Garantía: <asp:TextBox id="txtGarantia" runat="server" /><br />
    Fecha vence garantía: <asp:TextBox id="txtFechaVenceGarantia" runat="server" />
    <input type="button" value="Fecha vence garantía" id="cmdFechaVenceGarantia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaVenceGarantia', 'Calendario', 'width=400,height=300')" /><br />
    Fecha servicio anterior: <asp:TextBox id="txtFechaServicioAnterior" runat="server" />
    <input type="button" value="Fecha servicio anterior" id="cmdFechaSevicioAnterior" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaServicioAnterior', 'Calendario', 'width=400,height=300')" /><br />
    Fecha servicio siguiente: <asp:TextBox id="txtFechaServicioSiguiente" runat="server" />
    <input type="button" value="Fecha servicio siguiente" id="cmdFechaServicioSiguiente" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaServicioSiguiente', 'Calendario', 'width=400,height=300')" /><br />
    Número serie: <asp:TextBox id="txtNumeroSerie" runat="server" /><br />
    Número económico: <asp:TextBox id="txtNumeroEconomico" runat="server" /><br />
    Número contenedores: <asp:TextBox id="txtNumeroContenedores" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Equipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Equipo.aspx'" />
</form>
</body>
</html>
