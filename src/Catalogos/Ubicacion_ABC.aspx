<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Ubicacion_ABC" %>
<html>
<head><title>Ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Nave' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Area <asp:TextBox id="txtIDArea" runat="server" />
    <asp:TextBox id="txtNombreArea" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdArea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Area' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    <asp:TextBox id="txtNombreSector" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdSector" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sector' + '&IDBodega=' + document.Form1.txtIDBodega.value + '&IDNave=' + document.Form1.txtIDNave.value + '&IDArea=' + document.Form1.txtIDArea.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    <asp:TextBox id="txtNombrePasillo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    <input type="button" value="..." id="cmdLado" runat="server" />
    PosX <asp:TextBox id="txtPosX" runat="server" />
    PosY <asp:TextBox id="txtPosY" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" />
    Bloqueo <asp:TextBox id="txtIDBloqueo" runat="server" />
    <asp:TextBox id="txtNombreBloqueo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBloqueo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bloqueo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Volumen <asp:TextBox id="txtIDVolumen" runat="server" />
    <asp:TextBox id="txtVolumen" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdVolumen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Volumen.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Grupo <asp:TextBox id="txtIDGrupoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Uso <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreUso" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdUso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Tipo <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Estado <asp:TextBox id="txtIDEstadoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreEstado" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdEstado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoUbicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Prioridad <asp:TextBox id="txtPrioridadPS" runat="server" />
    Nombre <asp:TextBox id="txtNombreUbicacion" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Ubicacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Ubicacion.aspx'" />
</form>
</body>
</html>
