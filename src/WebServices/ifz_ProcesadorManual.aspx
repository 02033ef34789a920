<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ifz_ProcesadorManual" %>
<html>
<head><title>Procesador manual de interfaz</title></head>
<body>
<form id="form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Button id="cmdConfirmaSalidaConjuntos" runat="server" Text="Confirma salida de conjuntos" />
    Mensajes <asp:ListBox id="lbMensajes" runat="server" Rows="10" />
    <input type="button" value="Regresar" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
