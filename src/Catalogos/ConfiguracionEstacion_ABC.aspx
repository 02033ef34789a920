<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionEstacion_ABC" %>
<html>
<head><title>Configuración de estación</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="Label1" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEstacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionEstacion.aspx'" />
    <asp:Label id="Label7" runat="server" />
    Estación <asp:TextBox id="txtIDEstacion" runat="server" />
    Nombre estación <asp:TextBox id="txtNombreEstacion" runat="server" ReadOnly="True" />
    <input type="button" value="Estación" id="cmdEstacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Estacion&IDBodega=' + document.getElementById('txtIDBodega').value)" />
    Prioridad surtido consolidado <asp:TextBox id="txtIDPrioridadSurtidoConsolidado" runat="server" />
    Nombre prioridad surtido consolidado <asp:TextBox id="txtNombrePrioridadSurtidoConsolidado" runat="server" ReadOnly="True" />
    Nombre prioridad surtido embarque <asp:TextBox id="txtNombrePrioridadSurtidoEmbarque" runat="server" ReadOnly="True" />
    Prioridad surtido embarque <asp:TextBox id="txtIDPrioridadSurtidoEmbarque" runat="server" />
    <input type="button" value="Prioridad surtido consolidado" id="cmdPrioridadSurtidoConsolidado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadSurtido')" />
    <input type="button" value="Prioridad surtido embarque" id="cmdPrioridadSurtidoEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadSurtido')" />
    Surtido cons con etiq mtra <asp:DropDownList id="dllSurtidoConsConEtiqMtra" runat="server" />
</form>
</body>
</html>
