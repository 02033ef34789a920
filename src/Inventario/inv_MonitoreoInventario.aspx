<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_MonitoreoInventario" %>
<html>
<head><title>Monitoreo de inventario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreNave" runat="server" /><br />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreArea" runat="server" /><br />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreSector" runat="server" /><br />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    <input type="button" value="..." id="cmdPasillo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombrePasillo" runat="server" /><br />
    Lado: <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="..." id="cmdLado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value + '&IDSector=' + document.Form1.txtIDSector.value + '&IDPasillo=' + document.Form1.txtIDPasillo.value + '&IDLado=' + document.Form1.txtIDLado.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" /><br />
    Nave: <asp:TextBox id="txtIDNaveU" runat="server" />
    Área: <asp:TextBox id="txtIDAreaU" runat="server" />
    Sector: <asp:TextBox id="txtIDSectorU" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasilloU" runat="server" />
    Lado: <asp:TextBox id="txtIDLadoU" runat="server" />
    Posición X: <asp:TextBox id="txtPosX" runat="server" />
    Posición Y: <asp:TextBox id="txtPosY" runat="server" />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    Tipo de inventario: <asp:TextBox id="txtTipoInventario" runat="server" /><br />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" /><br />
    <table>
        <tr><td>Ubicaciones en primer conteo:</td><td><asp:TextBox id="txtTotalUbicaciones1" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones1" runat="server" /></td>
            <td><input type="button" value="Primer conteo" id="cmdPrimerConteo" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=1'" /></td></tr>
        <tr><td>Ubicaciones en segundo conteo:</td><td><asp:TextBox id="txtTotalUbicaciones2" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones2" runat="server" /></td>
            <td><input type="button" value="Segundo conteo" id="cmdSegundoConteo" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=2'" /></td></tr>
        <tr><td>Ubicaciones en tercer conteo:</td><td><asp:TextBox id="txtTotalUbicaciones3" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones3" runat="server" /></td>
            <td><input type="button" value="Tercer conteo" id="cmdTercerConteo" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=3'" /></td></tr>
        <tr><td>Ubicaciones en cuarto conteo:</td><td><asp:TextBox id="txtTotalUbicaciones4" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones4" runat="server" /></td>
            <td><input type="button" value="Cuarto conteo" id="cmdCuartoConteo" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=4'" /></td></tr>
        <tr><td>Ubicaciones inventariadas:</td><td><asp:TextBox id="txtTotalUbicaciones5" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones5" runat="server" /></td>
            <td><input type="button" value="Inventariada" id="cmdInventariada" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=10'" /></td></tr>
        <tr><td>Ubicaciones ajustadas:</td><td><asp:TextBox id="txtTotalUbicaciones6" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones6" runat="server" /></td>
            <td><input type="button" value="Ajustada" id="cmdAjustada" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=12'" /></td></tr>
        <tr><td>Total de ubicaciones en inventario:</td><td><asp:TextBox id="txtTotalUbicaciones" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicaciones" runat="server" /></td>
            <td><input type="button" value="Todas" id="cmdTodas" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=0'" /></td></tr>
        <tr><td>Ubicaciones sin contar:</td><td><asp:TextBox id="txtTotalUbicacionesSC" runat="server" /></td><td><asp:TextBox id="txtPorcentajeUbicacionesSC" runat="server" /></td>
            <td><input type="button" value="Sin contar" id="cmdTodasSC" runat="server" onclick="location.href='inv_DetalleUbicacion.aspx?IDEstadoInventario=-1'" /></td></tr>
        <tr><td>Total de ubicaciones de la bodega:</td><td><asp:TextBox id="txtTotalUbicacionesB" runat="server" /></td><td><asp:TextBox id="txtPorcentajeIC" runat="server" /></td><td></td></tr>
    </table>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
