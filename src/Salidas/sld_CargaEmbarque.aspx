<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CargaEmbarque" %>
<html>
<head><title>Carga de embarque por destino</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <asp:RadioButtonList id="rblOpcionConsulta" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="Vigente" Selected="True">Vigente</asp:ListItem>
        <asp:ListItem Value="Historico">Histórico</asp:ListItem>
    </asp:RadioButtonList>
    <asp:Label id="lblPeriodo" runat="server" Visible="False" Text="Periodo" />
    <asp:TextBox id="txtFechaInicial" runat="server" Visible="False" />
    <input type="submit" value="Fecha inicio" id="cmdFechaInicio" runat="server" Visible="False" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300'); return false;" />
    <asp:Label id="lblAl" runat="server" Visible="False" Text="al" />
    <asp:TextBox id="txtFechaFinal" runat="server" Visible="False" />
    <input type="submit" value="Fecha fin" id="cmdFechaFin" runat="server" Visible="False" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300'); return false;" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" />
            <asp:TemplateColumn HeaderText="Nueva prioridad">
                <ItemTemplate> <asp:TextBox id="txtPrioridad" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" />
        </Columns>
    </asp:DataGrid>
    <asp:DataGrid id="DGDatosHistorico" runat="server" AutoGenerateColumns="False" Visible="False">
        <Columns>
            <asp:BoundColumn DataField="EtiquetaMaestra" HeaderText="EtiquetaMaestra" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" />
        </Columns>
    </asp:DataGrid>
    <input type="submit" value="Modificar" id="cmdModificar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
