<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionBodega_ABC" %>
<html>
<head><title>Configuración de bodega</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodega.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodega.aspx'" />
    Nombre etiqueta <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta')" />
    Etiqueta carga camion <asp:TextBox id="txtIDEtiquetaCargaCamion" runat="server" />
    <asp:Label id="lblProcesadorAsignaUbicacion" runat="server" />
    <asp:Label id="lblProcesadorEnArrastre" runat="server" />
    <asp:Label id="lblBodega" runat="server" />
    <asp:Label id="lblCargaCamion" runat="server" />
    <asp:Label id="lblSurtirPorEstacion" runat="server" />
    Surtir por estación <asp:DropDownList id="ddlSurtirPorEstacion" runat="server" />
    Procesador en arrastre <asp:DropDownList id="ddlProcesadorEnArrastre" runat="server" />
    Procesador asigna ubicación <asp:DropDownList id="ddlProcesadorAsignaUbicacion" runat="server" />
    <asp:DropDownList id="Dropdownlist1" runat="server" style="display:none" />
    <asp:DropDownList id="Dropdownlist2" runat="server" style="display:none" />
    <asp:DropDownList id="Dropdownlist3" runat="server" style="display:none" />
    Nombre prioridad reabasto <asp:TextBox id="txtNombrePrioridadReabasto" runat="server" ReadOnly="True" />
    Prioridad reabasto <asp:TextBox id="txtIDPrioridadReabasto" runat="server" />
    <input type="button" value="Prioridad reabasto" id="cmdPrioridadReabasto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadReabasto')" />
    Nombre prioridad surtido embarque <asp:TextBox id="txtNombrePrioridadSurtidoEmbarque" runat="server" ReadOnly="True" />
    Prioridad surtido embarque <asp:TextBox id="txtIDPrioridadSurtidoEmbarque" runat="server" />
    <input type="button" value="" id="Button1" runat="server" style="display:none" />
    Nombre prioridad surtido consolidado <asp:TextBox id="txtNombrePrioridadSurtidoConsolidado" runat="server" ReadOnly="True" />
    Prioridad surtido consolidado <asp:TextBox id="txtIDPrioridadSurtidoConsolidado" runat="server" />
    Reabastecer por estación <asp:DropDownList id="dllReabastecerPorEstacion" runat="server" />
    <input type="button" value="Prioridad surtido consolidado" id="cmdPrioridadSurtidoConsolidado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadSurtido')" />
    <input type="button" value="Prioridad surtido embarque" id="cmdPrioridadSurtidoEmbarque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=PrioridadSurtido')" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    Utilizar contenedor <asp:DropDownList id="dllUtilizarContenedor" runat="server" />
    Modo ubicar reabasto <asp:DropDownList id="dllModoUbicarReabasto" runat="server" />
    Surtido cons con etiq mtra <asp:DropDownList id="dllSurtidoConsConEtiqMtra" runat="server" />
    Valida volumen etiq mtra <asp:DropDownList id="ddlValidaVolumenEtiqMtra" runat="server" />
    Valida peso etiq mtra <asp:DropDownList id="ddlValidaPesoEtiqMtra" runat="server" />
    Confirma en andén con ubicación <asp:DropDownList id="ddlConfirmaEnAndenConUbicacion" runat="server" />
</form>
</body>
</html>
