<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emb_SurtidoPorAnden" %>
<html>
<head><title>Surtido pendiente por andén</title></head>
<body>
<form id="Form1" runat="server">
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" DataFormatString="{0:0.##}" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    Andén <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Anden.aspx?BodegaID=' + document.Form1.txtIDBodega.value, 'Anden', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="Submit1" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="0" Selected="True">Todas las clases</asp:ListItem>
        <asp:ListItem Value="1">Clases seleccionadas</asp:ListItem>
    </asp:RadioButtonList>
    Clase de almacenaje <asp:ListBox id="lstClase" runat="server" SelectionMode="Multiple" />
    <asp:TextBox id="txtOpcion" runat="server" style="display:none" />
    <asp:TextBox id="txtListaClases" runat="server" style="display:none" />
</form>
</body>
</html>
