<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_Reabasto" %>
<html>
<head><title>Tareas de reabasto</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Nombre nave <asp:TextBox id="txtNombreNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Nombre área <asp:TextBox id="txtNombreArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Nombre sector <asp:TextBox id="txtNombreSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Nombre pasillo <asp:TextBox id="txtNombrePasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Nave u <asp:TextBox id="txtIDNaveU" runat="server" />
    Área u <asp:TextBox id="txtIDAreaU" runat="server" />
    Sector u <asp:TextBox id="txtIDSectorU" runat="server" />
    Pasillo u <asp:TextBox id="txtIDPasilloU" runat="server" />
    Lado u <asp:TextBox id="txtIDLadoU" runat="server" />
    Pos x <asp:TextBox id="txtPosX" runat="server" />
    Pos y <asp:TextBox id="txtPosY" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdPasillo" runat="server" />
    <input type="button" value="..." id="cmdLado" runat="server" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <input type="submit" value="Genera tareas" id="cmdGeneraTareas" runat="server" />
    <input type="submit" value="Elimina tareas resurtido" id="cmdEliminaTareasResurtido" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Tipo de generación <asp:RadioButtonList id="rblTipoGeneracionTareas" runat="server">
        <asp:ListItem Value="0" Selected="True">Todos los productos con picking</asp:ListItem>
        <asp:ListItem Value="1">Productos en proceso de surtido</asp:ListItem>
        <asp:ListItem Value="2">Documentos de salida por fecha</asp:ListItem>
        <asp:ListItem Value="3">Por filtro de ubicación</asp:ListItem>
        <asp:ListItem Value="4">Genera picking dinámico</asp:ListItem>
    </asp:RadioButtonList>
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False">
        <Columns>
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
        </Columns>
    </asp:DataGrid>
</form>
</body>
</html>
