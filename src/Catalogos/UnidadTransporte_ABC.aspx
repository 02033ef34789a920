<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UnidadTransporte_ABC" %>
<html>
<head><title>Unidad de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Nombre tipo <asp:TextBox id="txtNombreTipo" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoTransporte', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadTransporte.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadTransporte.aspx'" />
    Unidad transporte <asp:TextBox id="txtIDUnidadTransporte" runat="server" />
    Tipo transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    Placas <asp:TextBox id="txtPlacas" runat="server" />
    Estado unidad transporte <asp:TextBox id="txtIDEstadoUnidadTransporte" runat="server" />
    Número económico <asp:TextBox id="txtNumeroEconomico" runat="server" />
    Propietario <asp:TextBox id="txtPropietario" runat="server" />
    Nombre estado <asp:TextBox id="txtNombreEstado" runat="server" />
    Línea transporte <asp:TextBox id="txtIDLineaTransporte" runat="server" />
    Nombre línea <asp:TextBox id="txtNombreLinea" runat="server" />
    <input type="button" value="Estado" id="cmdEstado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoUnidadTransporte', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Refrigerador <asp:DropDownList id="ddlRefrigerador" runat="server" />
    Nombre clase <asp:TextBox id="txtNombreClase" runat="server" />
    <input type="button" value="Línea" id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaTransporte', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Clase" id="cmdClase" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=ClaseUnidadTransporte', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Clase unidad transporte <asp:TextBox id="txtIDClaseUnidadTransporte" runat="server" />
</form>
</body>
</html>
