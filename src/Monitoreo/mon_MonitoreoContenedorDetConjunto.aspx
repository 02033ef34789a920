<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoContenedorDetConjunto" %>
<html>
<head><title>Pallets del contenedor</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Pallets del contenedor</h3>
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" >
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoConjuntoDet.aspx?IDConjunto=" + Server.UrlEncode(Eval("IDConjunto").ToString()) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Actualizado <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtTotalCantidad" runat="server" style="display:none" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <asp:TextBox id="txtNombreReporte" runat="server" style="display:none" />
    <asp:TextBox id="txtPosiciones" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreColumnas" runat="server" style="display:none" />
    <input type="button" value="Configuración" id="cmdConfiguracion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_VistaReporte.aspx?IDUsuario=' + encodeURIComponent(document.getElementById('lblUsuario').innerHTML) + '&NombreReporte=' + encodeURIComponent(document.Form1.txtNombreReporte.value) + '&Posiciones=' + encodeURIComponent(document.Form1.txtPosiciones.value) + '&NombreColumnas=' + encodeURIComponent(document.Form1.txtNombreColumnas.value), 'Configuracion', 'width=500,height=500,scrollbars=yes')" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
