<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_BitacoraInterfazDocto" %>
<html>
<head><title>Interfaz de un documento</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblDocumento" runat="server" Text="Documento" /> <asp:TextBox id="txtDocumento" runat="server" />
    <asp:TextBox id="txtIDTipoInterfaz" runat="server" style="display:none" />
    <asp:Label id="Label1" runat="server" /> <asp:TextBox id="Textbox1" runat="server" style="display:none" />
    <asp:Label id="lblRecepcion" runat="server" Text="Recepción" /> <asp:TextBox id="txtIDRecepcion" runat="server" />
    <asp:Label id="lblDetalleEmbarque" runat="server" Text="Detalle de embarque" /> <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
