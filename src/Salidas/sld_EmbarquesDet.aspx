<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EmbarquesDet" %>
<html>
<head><title>Consulta de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de embarque <asp:TextBox id="txtTipoEmbarqueID" runat="server" />
    <asp:TextBox id="txtTipoEmbarqueDesc" runat="server" />
    <asp:Label id="lblFechas" runat="server" />
    Fecha de surtido <asp:TextBox id="txtFechaSurtido" runat="server" />
    Fecha de entrega <asp:TextBox id="txtFechaEntrega" runat="server" />
    <asp:Label id="lblObsNotas" runat="server" />
    Observación <asp:TextBox id="txtObs" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
</form>
</body>
</html>
