<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.kar_GeneraKardex" %>
<html>
<head><title>Genera kardex</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="submit" value="Periodos" id="cmdPeriodos" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" ReadOnly="True" />
    Hora inicial <asp:TextBox id="txtHoraInicial" runat="server" ReadOnly="True" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" ReadOnly="True" />
    Hora final <asp:TextBox id="txtHoraFinal" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" ReadOnly="True" />
    Hora inicio <asp:TextBox id="txtHoraInicio" runat="server" ReadOnly="True" />
    Fecha fin <asp:TextBox id="txtFechaFin" runat="server" ReadOnly="True" />
    Hora fin <asp:TextBox id="txtHoraFin" runat="server" ReadOnly="True" />
    <asp:Label id="lbMensResultado" runat="server" />
    <input type="button" value="" id="Button1" runat="server" style="display:none" />
    <input type="button" value="" id="Button3" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
