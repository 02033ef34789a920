<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.bit_Bitacora" %>
<html>
<head><title>Bitácora</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Tipo de proceso de bitácora <asp:TextBox id="txtIDTipoProcesoBitacora" runat="server" />
    <asp:TextBox id="txtNombreTipoProcesoBitacora" runat="server" />
    <input type="button" value="Tipo de proceso de bitácora" id="cmdTipoProcesoBitacora" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProcesoBitacora', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    <asp:TextBox id="txtNombreUsuario" runat="server" />
    <input type="button" value="Usuario" id="cmdUsuario" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Usuario.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Equipo <asp:TextBox id="txtIDEquipo" runat="server" />
    <asp:TextBox id="txtNombreEquipo" runat="server" />
    <input type="button" value="Equipo" id="cmdEquipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Equipo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="Fecha inicial" id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    Mensaje <asp:TextBox id="txtMensaje" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBitacora" HeaderText="IDBitacora" SortExpression="IDBitacora" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDTipoProcesoBitacora" HeaderText="IDTipoProcesoBitacora" SortExpression="IDTipoProcesoBitacora" />
            <asp:BoundColumn DataField="NombreTipoProcesoBitacora" HeaderText="NombreTipoProcesoBitacora" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="NombreUsuario" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" />
            <asp:BoundColumn DataField="NombreEquipo" HeaderText="NombreEquipo" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
        </Columns>
    </asp:DataGrid>
    Sentencia SQL
    <asp:CheckBox id="chkVisible1" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBitacora" HeaderText="IDBitacora" SortExpression="IDBitacora" />
            <asp:BoundColumn DataField="IDTipoProcesoBitacora" HeaderText="IDTipoProcesoBitacora" SortExpression="IDTipoProcesoBitacora" />
            <asp:BoundColumn DataField="NombreTipoProcesoBitacora" HeaderText="NombreTipoProcesoBitacora" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
            <asp:BoundColumn DataField="SentenciaSQL" HeaderText="SentenciaSQL" SortExpression="SentenciaSQL" />
        </Columns>
    </asp:DataGrid>
    Forma o clase
    <asp:CheckBox id="chkVisible2" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBitacora" HeaderText="IDBitacora" SortExpression="IDBitacora" />
            <asp:BoundColumn DataField="IDTipoProcesoBitacora" HeaderText="IDTipoProcesoBitacora" SortExpression="IDTipoProcesoBitacora" />
            <asp:BoundColumn DataField="NombreTipoProcesoBitacora" HeaderText="NombreTipoProcesoBitacora" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
            <asp:BoundColumn DataField="FormaClase" HeaderText="FormaClase" SortExpression="FormaClase" />
        </Columns>
    </asp:DataGrid>
    Mensaje
    <asp:CheckBox id="chkVisible3" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkPaginacion3" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos3" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBitacora" HeaderText="IDBitacora" SortExpression="IDBitacora" />
            <asp:BoundColumn DataField="IDTipoProcesoBitacora" HeaderText="IDTipoProcesoBitacora" SortExpression="IDTipoProcesoBitacora" />
            <asp:BoundColumn DataField="NombreTipoProcesoBitacora" HeaderText="NombreTipoProcesoBitacora" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
            <asp:BoundColumn DataField="Mensaje" HeaderText="Mensaje" SortExpression="Mensaje" />
        </Columns>
    </asp:DataGrid>
    Mensaje de error
    <asp:CheckBox id="chkVisible4" runat="server" AutoPostBack="True" Checked="True" Text="Visible" />
    <asp:CheckBox id="chkPaginacion4" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos4" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBitacora" HeaderText="IDBitacora" SortExpression="IDBitacora" />
            <asp:BoundColumn DataField="IDTipoProcesoBitacora" HeaderText="IDTipoProcesoBitacora" SortExpression="IDTipoProcesoBitacora" />
            <asp:BoundColumn DataField="NombreTipoProcesoBitacora" HeaderText="NombreTipoProcesoBitacora" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" SortExpression="FechaHora" />
            <asp:BoundColumn DataField="MensajeError" HeaderText="MensajeError" SortExpression="MensajeError" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
