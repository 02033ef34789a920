<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoEquipo_ABC" %>
<html>
<head><title>Tipo de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    ID: <asp:TextBox id="txtID" runat="server" /><br />
    Tipo capacidad equipo: <asp:DropDownList id="ddlTipoCapacidadEquipo" runat="server" /><br />
    Nombre: <asp:TextBox id="txtNombre" runat="server" /><br />
    Máximo tarimas: <asp:TextBox id="txtMaximoTarimas" runat="server" /><br />
    Máximo peso: <asp:TextBox id="txtMaximoPeso" runat="server" /><br />
    Máximo volumen: <asp:TextBox id="txtMaximoVolumen" runat="server" /><br />
    Surte paquetes: <asp:DropDownList id="ddlSurtePaquetes" runat="server" /><br />
    Paquetes por viaje: <asp:TextBox id="txtPaquetesPorViaje" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEquipo.aspx'" />
</form>
</body>
</html>
