<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoDocEntEnProcesoDocEnt" %>
<html>
<head><title>Documentos de entrada en proceso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreForma" runat="server" style="display:none" />
    <asp:TextBox id="txtUrlOrigen" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPeso" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumen" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Estado de ingreso <asp:TextBox id="txtIDEstadoIngreso" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoIngreso" runat="server" ReadOnly="True" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" ReadOnly="True" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:CheckBox id="chkAnden" runat="server" AutoPostBack="True" Text="Andén" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" disabled="disabled" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Partidas" NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoDocEntEnProcesoDetEnt.aspx?IDDocumentoIngreso=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso").ToString()) + "&IDEstadoIngreso=" + txtIDEstadoIngreso.Text + "&UrlOrigen=" + System.Web.HttpUtility.UrlEncode(txtUrlOrigen.Text) + "&NombreForma=" + System.Web.HttpUtility.UrlEncode(txtNombreForma.Text) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" SortExpression="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" />
            <asp:TemplateColumn HeaderText="FechaHoraMaximoRecibo"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadImportada"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadPedida"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadRecibida"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="CantidadAduana"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Peso"></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Volumen"></asp:TemplateColumn>
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
