<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ra_LogOut" %>
<%@ Register TagPrefix="mobile" Namespace="System.Web.UI.MobileControls" Assembly="MobileControls" %>
<mobile:StyleSheet id="StyleSheet1" runat="server" />
<mobile:Form id="Form2" runat="server">
  <mobile:Label id="Label1" runat="server" Text="Sesión terminada." />
  <mobile:Link id="Link1" runat="server" Text="Entrar" NavigateUrl="/LORSANIX/Radio/ra_Index2.aspx?ReturnUrl=%2fLORSANIX%2fRadio%2fra_Index.aspx" />
  <mobile:Panel id="Panel1" runat="server">
    <mobile:DeviceSpecific id="DeviceSpecific1" runat="server"><Choice><ContentTemplate>
    </ContentTemplate></Choice></mobile:DeviceSpecific>
  </mobile:Panel>
</mobile:Form>
<mobile:Form id="Form1" runat="server">
</mobile:Form>
