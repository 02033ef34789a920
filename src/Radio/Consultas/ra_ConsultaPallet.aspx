<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_ConsultaPallet" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="frmSeleccionConjunto" runat="server">
  <mobile:Panel id="PanelSeleccionConjunto" runat="server">
    <mobile:DeviceSpecific id="Devicespecific4" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Pallet o contenedor:" />
      <mobile:TextBox id="txtIDConjunto" runat="server" />
      <mobile:Command id="cmdAceptaConjunto" runat="server" OnClick="cmdAceptaConjunto_Click" Text="Aceptar" />
      <mobile:Command id="cmdCancelaConjunto" runat="server" OnClick="cmdCancelaConjunto_Click" Text="Cancelar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmError" runat="server">
  <mobile:Panel id="PanelError" runat="server">
    <mobile:DeviceSpecific id="Devicespecific5" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblErrorMsg" runat="server" />
      <mobile:Command id="cmdErrorAceptar" runat="server" OnClick="cmdErrorAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmDatosPallet" runat="server">
  <mobile:Panel id="PanelDatosPallet" runat="server">
    <mobile:DeviceSpecific id="Devicespecific1" runat="server"><Choice><ContentTemplate>
      <mobile:Label runat="server" Text="Producto:" />
      <mobile:Label id="lblProductoID" runat="server" />
      <mobile:Label id="lblProductoDesc" runat="server" />
      <mobile:Label runat="server" Text="Cantidad:" />
      <mobile:Label id="lblCantidad" runat="server" />
      <mobile:Label runat="server" Text="Estado de calidad:" />
      <mobile:Label id="lblEstadoCalidadID" runat="server" />
      <mobile:Label runat="server" Text="Documento de ingreso:" />
      <mobile:Label id="lblDoctoIngresoID" runat="server" />
      <mobile:Label runat="server" Text="Ubicación:" />
      <mobile:Label id="lblUbicacionID" runat="server" />
      <mobile:Label runat="server" Text="Área:" />
      <mobile:Label id="lblAreaID" runat="server" />
      <mobile:Label runat="server" Text="Sector:" />
      <mobile:Label id="lblSectorID" runat="server" />
      <mobile:Label runat="server" Text="Pasillo:" />
      <mobile:Label id="lblPasilloID" runat="server" />
      <mobile:Label runat="server" Text="Lado:" />
      <mobile:Label id="lblLadoID" runat="server" />
      <mobile:Label runat="server" Text="X:" />
      <mobile:Label id="lblPosX" runat="server" />
      <mobile:Label runat="server" Text="Y:" />
      <mobile:Label id="lblPosY" runat="server" />
      <mobile:Label runat="server" Text="Nombre de la ubicación:" />
      <mobile:Label id="lblNombreUbicacion" runat="server" />
      <mobile:Label runat="server" Text="Impresora origen:" />
      <mobile:Label id="lblImpresoraOrigen" runat="server" />
      <mobile:Command id="cmdAceptar" runat="server" OnClick="cmdAceptar_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmConjuntosContenedor" runat="server">
  <mobile:Panel id="PanelConjuntosContenedor" runat="server">
    <mobile:DeviceSpecific id="Devicespecific2" runat="server"><Choice><ContentTemplate>
      <mobile:ObjectList id="olConjuntos" runat="server" />
      <mobile:Command id="cmdContinuar" runat="server" OnClick="cmdContinuar_Click" Text="Continuar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="frmNoAcceso" runat="server">
  <mobile:Panel id="PanelNoAcceso" runat="server">
    <mobile:DeviceSpecific id="Devicespecific3" runat="server"><Choice><ContentTemplate>
      <mobile:Label id="lblMsgAcceso" runat="server" />
      <mobile:Command id="cmdAceptaNoAcceso" runat="server" OnClick="cmdAceptaNoAcceso_Click" Text="Aceptar" />
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
