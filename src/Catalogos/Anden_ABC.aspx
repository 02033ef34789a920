<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Anden_ABC" %>
<html>
<head><title>Andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Tipo <asp:TextBox id="txtIDTipoAnden" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoAnden')" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    Estado <asp:TextBox id="txtIDEstadoAnden" runat="server" />
    <input type="button" value="Estado" id="cmdEstado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoAnden')" />
    <asp:TextBox id="txtNombreEstado" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDEstadoAndenAnt" runat="server" style="display:none" />
    Uso <asp:TextBox id="txtIDUsoAnden" runat="server" />
    <input type="button" value="Uso" id="cmdUso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoAnden')" />
    <asp:TextBox id="txtNombreUso" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDUsoAndenAnt" runat="server" style="display:none" />
    Bloqueo <asp:TextBox id="txtIDBloqueo" runat="server" />
    <input type="button" value="Bloqueo" id="cmdBloqueo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bloqueo')" />
    <asp:TextBox id="txtNombreBloqueo" runat="server" ReadOnly="True" />
    Peso máximo <asp:TextBox id="txtPesoMaximo" runat="server" />
    Volumen máximo <asp:TextBox id="txtVolumenMaximo" runat="server" />
    Carga piso <asp:DropDownList id="ddlCargaPiso" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:Label id="Label7" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Anden.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Anden.aspx'" />
</form>
</body>
</html>
