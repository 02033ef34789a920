<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionEquipo_ABC" %>
<html>
<head><title>Configuración de equipo</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" style="display:none" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEquipo.aspx'" />
    Equipo <asp:TextBox id="txtIDEquipo" runat="server" />
    Configuración <asp:TextBox id="txtIDConfiguracionEquipo" runat="server" />
    Nombre equipo <asp:TextBox id="txtNombreEquipo" runat="server" ReadOnly="True" />
    Nombre línea de venta <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <input type="button" value="Línea de venta" id="cmdLineaVenta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta')" />
    Nombre tipo movimiento <asp:TextBox id="txtNombreTipoMovimiento" runat="server" ReadOnly="True" />
    Tipo movimiento <asp:TextBox id="txtIDTipoMovimiento" runat="server" />
    <input type="button" value="Tipo movimiento" id="cmdTipoMovimiento" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoMovimiento')" />
    Nombre tipo tarea <asp:TextBox id="txtNombreTipoTarea" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo tarea" id="cmdTipoTarea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTarea')" />
    Tipo tarea <asp:TextBox id="txtIDTipoTarea" runat="server" />
    <input type="button" value="Equipo" id="cmdEquipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Equipo')" />
</form>
</body>
</html>
