<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoEmbarqueDetDocumento" %>
<html>
<head><title>mon_MonitoreoEmbarqueDetDocumento</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtUrl" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDRecepcion" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <asp:TextBox id="txtIDDocumentoSalida" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <asp:TextBox id="txtNombreAnden" runat="server" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoPostBack="True" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:DataGrid id="DGDatos2" runat="server" AutoPostBack="True" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:TextBox id="txtNombreEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoTransporte" runat="server" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" />
    <asp:TextBox id="txtIDEdoEmbarque" runat="server" />
    <asp:DataGrid id="DGDatos3" runat="server" AutoPostBack="True" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:TextBox id="txtIDDetalleSalida" runat="server" />
    <asp:TextBox id="txtIDSubdetalleSalida" runat="server" />
    <asp:CheckBox id="chkPaginacion3" runat="server" AutoPostBack="True" />
    <input type="submit" value="cmdImprimir1" id="cmdImprimir1" runat="server" />
    <asp:TextBox id="txtIDEdoSurtido" runat="server" />
    <asp:TextBox id="txtIDEdoCarga" runat="server" />
    <asp:TextBox id="txtNombreEstadoSurtido" runat="server" />
    <asp:TextBox id="txtIDEstadoSurtido" runat="server" />
    <asp:TextBox id="txtNombreEstadoCarga" runat="server" />
    <asp:TextBox id="txtIDEstadoCarga" runat="server" />
    <asp:DataGrid id="DGDatos6" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:CheckBox id="chkPaginacion6" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkTarea" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkRegistroSurtido" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkDetalleTarea" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkPaginacion4" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkPaginacion5" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkVisible2" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkVisible3" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkVisible4" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkVisible5" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkVisible6" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkDetalleSalida" runat="server" AutoPostBack="True" />
    <asp:CheckBox id="chkDesgloseDetalleTareaSurtido" runat="server" AutoPostBack="True" />
    <input type="submit" value="cmdReporteSurtido" id="cmdReporteSurtido" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtTotalCantidadRequeridaDTS" runat="server" />
    <asp:TextBox id="txtTotalCantidadSurtidaRS" runat="server" />
    <asp:TextBox id="txtTotalCantidadRequerida" runat="server" />
    <asp:TextBox id="txtTotalCantidadSurtidaDTS" runat="server" />
    <asp:TextBox id="txtTotalCantidadSurtida" runat="server" />
    <asp:TextBox id="txtTotalCantidadCargada" runat="server" />
    <asp:TextBox id="txtIDTarea" runat="server" />
    <asp:DataGrid id="DGDatos5" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:DataGrid id="DGDatos4" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" />
    <asp:TextBox id="txtTotalCantidadAsignada" runat="server" />
    <input type="submit" value="cmdRevisaEstado" id="cmdRevisaEstado" runat="server" />
    <input type="submit" value="cmdCancelaSurtido" id="cmdCancelaSurtido" runat="server" />
    <input type="button" value="Estado del sorter" id="cmdRevisaEstadoSorter" runat="server" onclick="window.open('mon_MonitoreoSorterGalvarel.aspx?IDEmbarque=' + document.getElementById('txtIDEmbarque').value)" />
</form>
</body>
</html>
