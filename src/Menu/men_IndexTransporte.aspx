<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexTransporte" %>
<html>
<head><title>Transporte</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="Imagebutton1" runat="server" />
    <asp:ImageButton id="Imagebutton2" runat="server" />
    <asp:ImageButton id="ImgEmbarque" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Cita/cit_CitaTransporte.aspx">Citas de transporte</a></li>
        <li><a href="/LORSANIX/Cita/cit_IngresoCita.aspx">Ingreso por cita</a></li>
        <li><a href="/LORSANIX/Cita/cit_MonitoreoCita.aspx">Monitoreo de citas</a></li>
        <li><a href="/LORSANIX/Recepcion/rec_TipoRecepcion.aspx">Recepción de transporte</a></li>
        <li><a href="/LORSANIX/Recepcion/rec_SalidaRecepcion.aspx">Salida de recepción</a></li>
    </ul>
</form>
</body>
</html>
