<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emb_SurtidoPorEstacion" %>
<html>
<head><title>Surtido pendiente por estación</title></head>
<body>
<form id="Form1" runat="server">
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDEmbarque" SortExpression="IDEmbarque">
                <ItemTemplate><asp:HyperLink id="lnkEmbarque" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEmbarque") %>' NavigateUrl='<%# "/LORSANIX/Salidas/sld_ReporteSurtido.aspx?EmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDEmbarque") + "&DetalleEmbarqueID=" + DataBinder.Eval(Container.DataItem, "IDDetalleEmbarque") + "&BodegaID=" + txtIDBodega.Text %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDDetalleEmbarque" HeaderText="IDDetalleEmbarque" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="nDocumentos" HeaderText="nDocumentos" />
            <asp:BoundColumn DataField="Promedio" HeaderText="Promedio" DataFormatString="{0:0.##}" />
            <asp:BoundColumn DataField="nPartidas" HeaderText="nPartidas" />
            <asp:BoundColumn DataField="PG" HeaderText="PG" />
            <asp:BoundColumn DataField="PP" HeaderText="PP" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="0" Selected="True">Todas las estaciones</asp:ListItem>
        <asp:ListItem Value="1">Estaciones seleccionadas</asp:ListItem>
    </asp:RadioButtonList>
    Estación <asp:ListBox id="lstEstacion" runat="server" SelectionMode="Multiple" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtListaEstaciones" runat="server" style="display:none" />
    <asp:CheckBox id="chkEstacion" runat="server" Text="Incluye tareas sin estación" />
    <asp:TextBox id="txtIncluyeSinEstacion" runat="server" style="display:none" />
    <asp:TextBox id="txtOpcion" runat="server" style="display:none" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
</form>
</body>
</html>
