<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.SecuenciaB_ABC" %>
<html>
<head><title>Secuencia por bodega</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTitulo" runat="server" /><br />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblNombreTabla" runat="server" Visible="False" />
    <asp:TextBox id="txtNombreTabla" runat="server" style="display:none" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" /><br />
    Periodo <asp:TextBox id="txtIDPeriodoSecuencia" runat="server" />
    <input type="button" value="Periodo" id="cmdPeriodo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PeriodoSecuencia')" />
    <asp:TextBox id="txtNombrePeriodo" runat="server" ReadOnly="True" /><br />
    Secuencia <asp:TextBox id="txtSecuencia" runat="server" /><br />
    Fecha inicio <asp:TextBox id="txtFechaInicioSecuencia" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicioSecuencia', 'Calendario', 'width=400,height=300')" /><br />
    Prefijo <asp:TextBox id="txtPrefijo" runat="server" />
    <asp:TextBox id="txtPrefijoAnt" runat="server" style="display:none" /><br />
    Valor inicial <asp:TextBox id="txtValorInicial" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=' + document.getElementById('txtNombreTabla').value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=' + document.getElementById('txtNombreTabla').value" />
</form>
</body>
</html>
