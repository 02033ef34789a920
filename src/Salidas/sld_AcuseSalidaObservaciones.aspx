<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_AcuseSalidaObservaciones" %>
<html>
<head><title>Observaciones del embarque</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTemperaturaIngreso" runat="server" Text="Temperatura de ingreso" /> <asp:TextBox id="txtTemperaturaIngreso" runat="server" />
    <asp:Label id="lblTemperaturaSalida" runat="server" Text="Temperatura de salida" /> <asp:TextBox id="txtTemperaturaSalida" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" /> <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" /> <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" /> <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Button id="cmdAceptar" runat="server" Text="Aceptar" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="window.close()" />
</form>
</body>
</html>
