<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emb_ListaSurtido" %>
<html>
<head><title>Lista de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="IDUbicacionOrigen" HeaderText="IDUbicacionOrigen" />
            <asp:BoundColumn DataField="NombreSector" HeaderText="NombreSector" />
            <asp:BoundColumn DataField="NombrePasillo" HeaderText="NombrePasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="PosX" HeaderText="PosX" />
            <asp:BoundColumn DataField="PosY" HeaderText="PosY" />
            <asp:BoundColumn DataField="NombreEstadoTarea" HeaderText="NombreEstadoTarea" />
            <asp:BoundColumn DataField="IDTarea" HeaderText="IDTarea" />
            <asp:BoundColumn DataField="Mensaje" HeaderText="Mensaje" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Anden.aspx?BodegaID=' + document.Form1.txtIDBodega.value, 'Anden', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Total requerido <asp:TextBox id="txtTotalCantidadRequerida" runat="server" />
    Total asignado <asp:TextBox id="txtTotalCantidadAsignada" runat="server" />
    Total surtido <asp:TextBox id="txtTotalCantidadSurtida" runat="server" />
    Total de peso <asp:TextBox id="txtTotalPeso" runat="server" />
    Total de volumen <asp:TextBox id="txtTotalVolumen" runat="server" />
    <asp:TextBox id="txtNombreEstacion" runat="server" />
    Estación <asp:TextBox id="txtIDEstacion" runat="server" />
    <input type="button" value="Estación" id="cmdEstacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Estacion', 'Estacion', 'width=600,height=500,scrollbars=yes')" />
</form>
</body>
</html>
