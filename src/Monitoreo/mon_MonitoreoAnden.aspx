<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoAnden" %>
<html>
<head><title>Monitoreo de andenes</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Monitoreo de andenes</h3>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <table>
        <tr><th>Uso</th><th>Andenes</th><th>%</th><th></th><th>Libres</th><th>%</th><th></th><th>Ocupados</th><th>%</th></tr>
        <tr><td><input type="button" value="Carga" id="cmdCarga" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=2&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCarga" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCarga" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Libres" id="cmdCargaLibre" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=2&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCargaLibre" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCargaLibre" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Ocupados" id="cmdCargaOcupado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=2&EstadoAndenID=2', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCargaOcupado" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCargaOcupado" runat="server" ReadOnly="True" /></td></tr>
        <tr><td><input type="button" value="Descarga" id="cmdDescarga" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=1&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtDescarga" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeDescarga" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Libres" id="cmdDescargaLibre" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=1&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtDescargaLibre" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeDescargaLibre" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Ocupados" id="cmdDescargaOcupado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=1&EstadoAndenID=2', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtDescargaOcupado" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeDescargaOcupado" runat="server" ReadOnly="True" /></td></tr>
        <tr><td><input type="button" value="Carga y descarga" id="cmdCargaDescarga" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=3&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCargaDescarga" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCargaDescarga" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Libres" id="cmdCargaDescargaLibre" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=3&EstadoAndenID=1', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCargaDescargaLibre" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCargaDescargaLibre" runat="server" ReadOnly="True" /></td>
            <td><input type="button" value="Ocupados" id="cmdCargaDescargaOcupado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_AndenSP.aspx?BodegaID=' + document.Form1.txtIDBodega.value + '&UsoAndenID=3&EstadoAndenID=2', 'Andenes', 'width=600,height=500,scrollbars=yes')" /></td><td><asp:TextBox id="txtCargaDescargaOcupado" runat="server" ReadOnly="True" /></td><td><asp:TextBox id="txtPorcentajeCargaDescargaOcupado" runat="server" ReadOnly="True" /></td></tr>
    </table>
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
