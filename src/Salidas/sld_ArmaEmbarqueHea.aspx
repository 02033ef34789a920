<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_ArmaEmbarqueHea" %>
<html>
<head><title>Encabezado de embarque</title></head>
<body>
<form id="Form1" runat="server">
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Tipo de embarque <asp:TextBox id="txtTipoEmbarqueID" runat="server" />
    <asp:TextBox id="txtTipoEmbarqueDesc" runat="server" />
    <asp:TextBox id="txtFechaSurtido" runat="server" />
    <asp:TextBox id="txtFechaEntrega" runat="server" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Detalles" id="cmdDetalles" runat="server" disabled="disabled" onclick="location.href='/LORSANIX/Salidas/sld_DetalleEmbarque.aspx?EmbarqueID=' + document.Form1.txtEmbarque.value + '&BodegaID=' + document.Form1.txtBodegaID.value + '&TipoEmbarqueID=' + document.Form1.txtTipoEmbarqueID.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_Embarques.aspx'" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblObsNotas" runat="server" Text="Observaciones y notas" />
    <asp:Label id="lblFechas" runat="server" Text="Fechas" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <input type="button" value="Fecha de surtido" id="cmdFechaSurtido" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaSurtido', 'Calendario', 'width=400,height=300')" />
    <input type="button" value="Fecha de entrega" id="cmdFechaEntrega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaEntrega', 'Calendario', 'width=400,height=300')" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Tipo de embarque" id="cmdTipoEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoEmbarque', 'TipoEmbarque', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:Label id="lblFechaEntrega" runat="server" Text="Fecha de entrega" />
    <asp:Label id="lblFechaSurtido" runat="server" Text="Fecha de surtido" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <input type="button" value="Tipo de embarque" id="Button1" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_TipoEmbarque.aspx'" />
</form>
</body>
</html>
