Partial Public Class ra_ArrastreContenedor

    '''<summary>
    '''DeviceSpecific1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DeviceSpecific1 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSeleccionContenedor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSeleccionContenedor As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelSeleccionContendor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelSeleccionContendor As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''txtIDContendor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDContendor As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''frmSeleccionaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSeleccionaConjunto As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''pnlSeleccionaConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlSeleccionaConjunto As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''txtIDConjunto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDConjunto As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''DeviceSpecific2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DeviceSpecific2 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''Devicespecific4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific4 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmError As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelError As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''lblErrorMsg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblErrorMsg As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''cmdErrorAceptar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdErrorAceptar As Global.System.Web.UI.MobileControls.Command

    '''<summary>
    '''frmConfirmaUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmConfirmaUbicacion As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelConfirmaUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelConfirmaUbicacion As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificConfirmaUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificConfirmaUbicacion As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''lblArea control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblArea As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblSector control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSector As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblPasillo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPasillo As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblLado control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLado As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblXY control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblXY As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblNombreUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNombreUbicacion As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''txtIDUbicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDUbicacion As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''frmUbicaPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmUbicaPallet As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''panelUbicaPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panelUbicaPallet As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicesUbicaPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicesUbicaPallet As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''lblPallet control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPallet As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblIDProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblIDProducto As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblNombreProducto control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNombreProducto As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblCantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCantidad As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''txtIDConjuntoUbica control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDConjuntoUbica As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''txtCantidad control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCantidad As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''frmUbicaGeneral control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmUbicaGeneral As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelUbicaGeneral control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelUbicaGeneral As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificUbicaGeneral control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificUbicaGeneral As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''lblAreaG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblAreaG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblSectorG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSectorG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblPasilloG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPasilloG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblLadoG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLadoG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblXYG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblXYG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblNombreUbicacionG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNombreUbicacionG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblPalletG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPalletG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblIProductoG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblIProductoG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblCantidadG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCantidadG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''lblDescripcionG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblDescripcionG As Global.System.Web.UI.MobileControls.Label

    '''<summary>
    '''txtIDUbicacionG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDUbicacionG As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''frmVistaConjuntos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmVistaConjuntos As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelVistaConjuntos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelVistaConjuntos As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificVistaConjuntos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificVistaConjuntos As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmUbicacionTemporal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmUbicacionTemporal As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelUbicacionTemporal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelUbicacionTemporal As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DeviceSpecificUbicacionTemporal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DeviceSpecificUbicacionTemporal As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''txtUbicacionTemporal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtUbicacionTemporal As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''frmFinal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmFinal As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelFinal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelFinal As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificFin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificFin As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmNoAcceso As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''PanelNoAcceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PanelNoAcceso As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''Devicespecific5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Devicespecific5 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmCancelaProceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmCancelaProceso As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''pnlCancelaProceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlCancelaProceso As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificCancelar2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificCancelar2 As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''frmSeleccionaUbicacionManual control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmSeleccionaUbicacionManual As Global.System.Web.UI.MobileControls.Form

    '''<summary>
    '''pnlfrmSeleccionaUbicacionManual control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnlfrmSeleccionaUbicacionManual As Global.System.Web.UI.MobileControls.Panel

    '''<summary>
    '''DevicespecificSeleccionaUbicacionManual control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DevicespecificSeleccionaUbicacionManual As Global.System.Web.UI.MobileControls.DeviceSpecific

    '''<summary>
    '''txtIDUbicacionManual control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtIDUbicacionManual As Global.System.Web.UI.MobileControls.TextBox

    '''<summary>
    '''StyleSheet1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents StyleSheet1 As Global.System.Web.UI.MobileControls.StyleSheet
End Class
