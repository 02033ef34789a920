<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionUbicacion_ABC" %>
<html>
<head><title>Configuración de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <input type="button" value="Tipo de ingreso" id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso')" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" ReadOnly="True" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor')" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Estado de armado <asp:TextBox id="txtIDEstadoArmado" runat="server" />
    <input type="button" value="Estado de armado" id="cmdEstadoArmado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoArmado')" />
    <asp:TextBox id="txtNombreEstadoArmado" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx')" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Uso de ubicación <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <input type="button" value="Uso de ubicación" id="cmdUsoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion')" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    Tipo de rango de ubicación <asp:TextBox id="txtIDTipoRangoUbicacion" runat="server" />
    <input type="button" value="Tipo de rango de ubicación" id="cmdTipoRangoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoRangoUbicacion')" />
    <asp:TextBox id="txtNombreTipoRangoUbicacion" runat="server" ReadOnly="True" />
    Prioridad <asp:TextBox id="txtPrioridad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacion.aspx'" />
</form>
</body>
</html>
