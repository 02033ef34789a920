<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.kar_FechaKardex" %>
<html>
<head><title>Consulta kardex</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Fecha kardex <asp:TextBox id="txtFechaKardex" runat="server" />
    <input type="button" value="..." id="cmdFechaKardex" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaKardex', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Resumen" id="Button3" runat="server" onclick="window.open('/LORSANIX/Kardex/kar_SumFechaKardex.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&FechaInicial=' + encodeURIComponent(document.Form1.txtFechaKardex.value) + '&FechaFinal=' + encodeURIComponent(document.Form1.txtFechaKardex.value), 'Resumen', 'width=800,height=600,scrollbars=yes')" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="FechaInicial" SortExpression="FechaInicial">
                <ItemTemplate><asp:HyperLink id="lnkKardex" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "FechaInicial", "{0:dd/MM/yyyy HH:mm:ss}") %>' NavigateUrl='<%# "/LORSANIX/Kardex/kar_Kardex.aspx?IDBodega=" + txtIDBodega.Text + "&FechaKardex=" + System.Web.HttpUtility.UrlEncode(txtFechaKardex.Text) + "&FechaInicial=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "FechaInicial", "{0:dd/MM/yyyy HH:mm:ss}")) + "&FechaFinal=" + System.Web.HttpUtility.UrlEncode(DataBinder.Eval(Container.DataItem, "FechaFinal", "{0:dd/MM/yyyy HH:mm:ss}")) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="FechaFinal" HeaderText="FechaFinal" SortExpression="FechaFinal" DataFormatString="{0:dd/MM/yyyy HH:mm:ss}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
