' Declares the state and the control fields of a mobile web page built on MobilePage: a header
' data object created with the page, a detail object that starts as Nothing, three integer
' counters, four public object-list commands, and WithEvents fields for forms, panels,
' DeviceSpecific filters and a style sheet. The constructor and InitializeComponent are empty, so
' the field initializers are the only setup done here. The page framework fills the protected
' control fields from the page's controls with matching IDs. ASP.NET builds a new page object for
' each request, so none of these fields keeps its value between postbacks by itself.
Imports System.Web.UI.MobileControls


Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

#Region "Variables"

    ''' <summary>
    ''' Created by its field initializer each time the page object is built, so it starts as a
    ''' fresh, empty instance on every request, including postbacks.
    ''' </summary>
    Dim _DatosSurtir As New DatosSurtir_Class()            '// Datos cabecera
    ''' <summary>
    ''' Declared without New, so it stays Nothing until code assigns it; using any member before
    ''' that raises a NullReferenceException.
    ''' </summary>
    Dim _DetalleTareaSurtido As DetalleTareaSurtido_Class  '// Declaración del objeto que contiene el detalle de la surtición a realizar

    ''' <summary>
    ''' Visual Basic sets these Integer fields to 0 when the page object is built, so a count read
    ''' before anything sets it reads 0 rather than failing.
    ''' </summary>
    Dim _nDestinos As Integer
    Dim _nProductos As Integer
    Dim _nEstaciones As Integer

    ''' <summary>
    ''' These public command fields start as Nothing because no initializer creates them; an
    ''' ObjectListCommand is a command entry shown for items of a mobile ObjectList.
    ''' </summary>
    Public cmdSelDestinos As ObjectListCommand
    Public cmdSelDestinosVista As ObjectListCommand
    Public cmdSelEstacionVista As ObjectListCommand
    Public cmdSelVistaDocumento As ObjectListCommand
#End Region

#Region "Form Designer"

    ''' <summary>
    ''' The constructor adds nothing; the _DatosSurtir initializer still runs as part of building
    ''' the object.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses. Each field
    ''' refers to the control whose ID matches its name, and it stays Nothing if the page has no
    ''' such control.
    ''' </summary>
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEquipo As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEquipo As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific8 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionAnden As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionAnden As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelEtiquetaMaestra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmEtiquetaMaestra As System.Web.UI.MobileControls.Form
    ''' <summary>
    ''' FormB and FormC are forms declared without a matching Panel or DeviceSpecific field, unlike
    ''' most forms listed here.
    ''' </summary>
    Protected WithEvents FormB As System.Web.UI.MobileControls.Form
    Protected WithEvents FormC As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelLocalidadInicial As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmLocalidadInicial As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelOtra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmOtra As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEstacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEstacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific10 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelValidaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmValidaProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific12 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionaDestino As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionaDestino As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific13 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionDestinoVista As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionDestinoVista As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSeleccionSorterVista As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionSorterVista As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific14 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelDetalleSurtido As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmDetalleSurtido As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific15 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaSalirSurtido As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaSalirSurtido As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific16 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEstacionVista As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEstacionVista As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific17 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific18 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents frmSolicitaDocumento As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific19 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolicitaPallet As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolicitaPallet As System.Web.UI.MobileControls.Form
    ''' <summary>
    ''' Holds the style definitions that the mobile controls on these forms can refer to by name.
    ''' </summary>
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents frmCambiaUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelCambiaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmVistaDocumento As System.Web.UI.MobileControls.Form
    Protected WithEvents PnlVistaDocumento As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific23 As System.Web.UI.MobileControls.DeviceSpecific
    ''' <summary>
    ''' This panel is declared on its own, not next to a form field of the same name, so its name
    ''' does not show which form it belongs to.
    ''' </summary>
    Protected WithEvents pnlUbicacionEmpaqueSugerida As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmTareasReprocesando As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelTareasReprocesando As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific24 As System.Web.UI.MobileControls.DeviceSpecific
#End Region
End Class
