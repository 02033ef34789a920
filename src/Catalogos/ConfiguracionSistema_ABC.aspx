<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionSistema_ABC" %>
<html>
<head><title>Configuración del sistema</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionSistema.aspx'" />
    Sistema <asp:TextBox id="txtIDSistema" runat="server" />
    Nombre sistema <asp:TextBox id="txtNombreSistema" runat="server" ReadOnly="True" />
    <input type="button" value="Sistema" id="cmdSistema" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Sistema')" />
    Días vigencia password <asp:TextBox id="txtDiasVigenciaPassword" runat="server" />
    Menú ayuda <asp:DropDownList id="ddlMenuAyuda" runat="server" />
    Año inicio calendario <asp:TextBox id="txtAnioInicioCalendario" runat="server" />
    Máx año calendario <asp:TextBox id="txtMaxAnioCalendario" runat="server" />
    Paginación mínima 1 <asp:TextBox id="txtPaginacionMinima1" runat="server" />
    Paginación mínima 2 <asp:TextBox id="txtPaginacionMinima2" runat="server" />
    Número decimales <asp:TextBox id="txtNumeroDecimales" runat="server" />
    Paginación máxima <asp:TextBox id="txtPaginacionMaxima" runat="server" />
    Tiempo procesador automático <asp:TextBox id="txtTiempoProcesadorAutomatico" runat="server" />
    Tiempo depurador resurtido <asp:TextBox id="txtTiempoDepuradorResurtido" runat="server" />
    Semáforo procesador automático <asp:TextBox id="txtSemaforoProcesadorAutomatico" runat="server" />
    Tiempo tareas surtido automático <asp:TextBox id="txtTiempoTareasSurtidoAutomatico" runat="server" />
    Hora <asp:TextBox id="txtHora" runat="server" />
    Minuto <asp:TextBox id="txtMinuto" runat="server" />
    Segundo <asp:TextBox id="txtSegundo" runat="server" />
    Ruta etiqueta <asp:TextBox id="txtRutaEtiqueta" runat="server" />
    Ruta tipo transporte <asp:TextBox id="txtRutaTipoTransporte" runat="server" />
    Archivo tipo transporte <asp:TextBox id="txtArchivoTipoTransporte" runat="server" />
    Ruta config interfaz <asp:TextBox id="txtRutaConfigInterfaz" runat="server" />
    Proyecto <asp:TextBox id="txtProyecto" runat="server" />
    Servidor SMTP <asp:TextBox id="txtServidorSMTP" runat="server" />
    Puerto SMTP <asp:TextBox id="txtPuertoSMTP" runat="server" />
    Usuario SMTP <asp:TextBox id="txtUsuarioSMTP" runat="server" />
    Password SMTP <asp:TextBox id="txtPasswordSMTP" runat="server" />
    Correo electrónico <asp:TextBox id="txtCorreoElectronico" runat="server" />
    Depura resurtido con surtido <asp:DropDownList id="ddlDepuraResurtidoConSurtido" runat="server" />
</form>
</body>
</html>
