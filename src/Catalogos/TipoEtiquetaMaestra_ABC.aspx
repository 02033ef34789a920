<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoEtiquetaMaestra_ABC" %>
<html>
<head><title>Tipo de etiqueta maestra</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de etiqueta maestra <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Tolerancia <asp:TextBox id="txtTolerancia" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Largo <asp:TextBox id="txtLargo" runat="server" />
    Ancho <asp:TextBox id="txtAncho" runat="server" />
    Alto <asp:TextBox id="txtAlto" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoEtiquetaMaestra.aspx'" />
</form>
</body>
</html>
