' Handheld page that takes a master label, looks it up and shows the warehouse, company, dock and
' state of the matching fill record. The visible form is saved per user through VariablesRF_Class
' under the keys "URL" and "FormaActual", so Page_Load, the button handlers and _errorResume can
' bring back the same step after a reload or an error. Each button first checks with ValidaFormaRF
' that the user's saved form matches the form that raised it. A failure fills lblErrorMsg and
' shows frmError, and its accept button resumes the saved form. Leaving through _goBack deletes
' the user's saved variables.
Imports System.Web.UI.WebControls
Imports System.Web.UI.MobileControls
Imports System.Drawing
Imports PCSComUtils.DataBase.DA
Imports PCSComUtils.Admin.DS
Imports PCSComUtils.Common
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports WMIControlCalidad


Public Class ra_ConsultaEtiquetaMtra
    Inherits System.Web.UI.MobileControls.MobilePage

#Region "Declaraciones"

    ''' <summary>
    ''' Of these fields, the page only writes EtiquetaMaestra, which _ValidaEtiqueta sets before the
    ''' lookup.
    ''' </summary>
    Private Structure EstructuraDatosCarga
        Dim URL As String
        Dim IDBodega As Long
        Dim IDAnden As Long
        Dim IDUsuario As String
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim NombreProducto As String
        Dim FormaActual As String
        Dim FormaSiguiente As String
        Dim CantidadSistema As Double
        Dim CantidadUsuario As Double
        Dim CantidadUsuario2 As Double
        Dim EtiquetaMaestra As String
        Dim IDRol As Integer
        Dim EsSupervisor As String
        Dim ConPeso As String
        Dim CantidadTotal As Double
        Dim CantidadMerma As Double
        Dim nRegistros As Integer
        Dim IDDocumentoSalida As String
        Dim IDDetalleSalida As String
        Dim IDSubDetalleSalida As String
        Dim CantidadSurtidaDocto As Double
        Dim CantidadFaltanteDocto As Double
        Dim FaltanteDocumento As Double
        Dim IDEmbarque As String
        Dim IDDetalleEmbarque As Long
        Dim IDTipoCargaCamion As Integer
        Dim CodigoProducto As String
    End Structure
    ''' <summary>
    ''' Compared with the user's saved "URL" value to tell a return to this page apart from an
    ''' arrival from another page.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx"
    ''' <summary>
    ''' An instance field, and ASP.NET builds a new page object for each request, so nothing stored
    ''' here carries over between postbacks.
    ''' </summary>
    Dim _DatosCarga As EstructuraDatosCarga

#End Region

#Region "Controles"

    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolEtiquetaMaestra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolEtiquetaMaestra As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolCantidadProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSolCantidadProducto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents frmConsEtiqueta As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConsultaEtiqueta As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConsultaEtiqueta As System.Web.UI.MobileControls.Form
    Protected WithEvents Form1 As System.Web.UI.MobileControls.Form

#End Region

#Region " Web Form Designer Generated Code "

    'NOTE: The following procedure is required by the Web Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: The Web Form Designer requires this method call
        InitializeComponent()
    End Sub

#End Region

#Region " Métodos relacionados con la Base de Datos "

    ''' <summary>
    ''' Fills the result panel from a RegistroSurtido_Class that ConsultaEtiqueta has already
    ''' loaded. The labels are looked up by ID inside the panel's content, so these IDs must match
    ''' the markup. The state label is found as "lblNombreEstado".
    ''' </summary>
    Private Sub MuestraDatosEtiqueta(ByVal RegistroSurtido As RegistroSurtido_Class)
        Dim lblIDBodega As System.Web.UI.MobileControls.Label
        Dim lblNombreBodega As System.Web.UI.MobileControls.Label
        Dim lblIDCompania As System.Web.UI.MobileControls.Label
        Dim lblNombreCompania As System.Web.UI.MobileControls.Label
        Dim lblIDAnden As System.Web.UI.MobileControls.Label
        Dim lblNombreAnden As System.Web.UI.MobileControls.Label
        Dim lblEstadoRegistroSurtido As System.Web.UI.MobileControls.Label

        lblIDBodega = PanelConsultaEtiqueta.Content.FindControl("lblIDBodega")
        lblNombreBodega = PanelConsultaEtiqueta.Content.FindControl("lblNombreBodega")
        lblIDCompania = PanelConsultaEtiqueta.Content.FindControl("lblIDCompania")
        lblNombreCompania = PanelConsultaEtiqueta.Content.FindControl("lblNombreCompania")
        lblIDAnden = PanelConsultaEtiqueta.Content.FindControl("lblIDAnden")
        lblNombreAnden = PanelConsultaEtiqueta.Content.FindControl("lblNombreAnden")
        lblEstadoRegistroSurtido = PanelConsultaEtiqueta.Content.FindControl("lblNombreEstado")

        lblIDBodega.Text = RegistroSurtido.IDBodega.ToString
        lblNombreBodega.Text = RegistroSurtido.NombreBodega
        lblIDCompania.Text = RegistroSurtido.IDCompania
        lblNombreCompania.Text = RegistroSurtido.NombreCompania
        lblIDAnden.Text = RegistroSurtido.IDAnden.ToString
        lblNombreAnden.Text = RegistroSurtido.NombreAnden
        lblEstadoRegistroSurtido.Text = RegistroSurtido.NombreEstadoRegistroSurtido
    End Sub
#End Region

#Region "Métodos generales comunes"

    'Rutina para regresar el menú de captura de producto
    Private Sub _goBack()
        ' Deleting every RF variable of the user means a later visit finds no saved URL or form
        ' and starts from the access check in Page_Load.
        Dim rf As New VariablesRF_Class
        rf.IDUsuario = Me.User.Identity.Name
        rf.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        rf = Nothing
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    'Rutia para regresar el flujo de la pantalla despues de un error
    Private Sub _errorResume()
        ' Resumes from the saved URL. If it is this page, the saved FormaActual is shown again. If
        ' it is another page, the user is redirected there. If none is saved, the user returns to
        ' the menu.
        Dim Rf As New VariablesRF_Class
        Dim sTmp As String = Rf.ObtieneValor(Me.User.Identity.Name, "URL")
        If sTmp <> Nothing Then
            ' For example, a failed lookup leaves FormaActual as "frmSolEtiquetaMaestra", so
            ' accepting the error shows a cleared scan form.
            If sTmp = _URLActual Then
                Rf.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                _ActivaForma(Rf.Valor)
            Else
                Me.RedirectToMobilePage(sTmp)
            End If
        Else
            _goBack()
        End If
        Rf = Nothing
    End Sub

    ''' <summary>
    ''' Public entry so other code can switch this page to a form by its name.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal _NombreForma As String)
        _ActivaForma(_NombreForma)
    End Sub
#End Region

#Region "Métodos específicos de la página"

    Private Sub _ActivafrmSolEtiquetaMaestra()
        Dim txtEtiquetaM As System.Web.UI.MobileControls.TextBox

        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        ' Clears the previous scan so the form always opens empty.
        txtEtiquetaM.Text = Nothing
        Me.ActiveForm = frmSolEtiquetaMaestra
    End Sub

    ''' <summary>
    ''' A name that matches no case leaves ActiveForm unchanged. "Menu" is the value Page_Load saves
    ''' when access is denied, so resuming from it leaves the page.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolEtiquetaMaestra"
                _ActivafrmSolEtiquetaMaestra()
            Case "frmConsultaEtiqueta"
                Me.ActiveForm = frmConsultaEtiqueta
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the input is not blank, is at most 15 characters after trimming, and
    ''' ConsultaEtiqueta reports no Err. Each failure leaves one message in lblErrorMsg for the
    ''' caller to show on frmError.
    ''' </summary>
    Private Function _ValidaEtiqueta() As Boolean
        Dim txtEtiquetaM As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim RegistroSurtido As New RegistroSurtido_Class
        Dim Rf As New VariablesRF_Class
        Dim CantOk As Boolean = False

        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        ' In VB a string compared with Nothing is compared as an empty string, so input made only
        ' of spaces counts as missing.
        If Trim(txtEtiquetaM.Text) <> Nothing Then
            ' The trimmed text is written back, so the length check and the lookup use it. For
            ' example, "  AB123  " becomes "AB123" (5 characters), while 16 characters are
            ' rejected before any lookup.
            txtEtiquetaM.Text = txtEtiquetaM.Text.Trim()
            '------- Valida tamaño de la etiqueta maestra
            If txtEtiquetaM.Text.Length <= 15 Then
                _DatosCarga.EtiquetaMaestra = CType(txtEtiquetaM.Text, String)
                RegistroSurtido.ConsultaEtiqueta(_DatosCarga.EtiquetaMaestra)
                If Not RegistroSurtido.Err Then
                    CantOk = True
                    MuestraDatosEtiqueta(RegistroSurtido)
                Else
                    lblErrorMsg.Text = RegistroSurtido.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta de carga a validar"
        End If
        RegistroSurtido = Nothing
        Return CantOk
    End Function

    ''' <summary>
    ''' Joins the names of request parameters that start with "_ctl", in order. It stops after
    ''' reading the "ASP.NET_SessionId" key or at the end of Params. For example, keys "_ctl0:a",
    ''' "__VIEWSTATE", "_ctl1:b" give "_ctl0:a_ctl1:b".
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim sKey As String = Nothing
        Dim sFlujo As String = Nothing

        ' The body runs once before the condition is tested, so the key that ends the loop has
        ' already been read and checked.
        Do
            sKey = Me.Page.Request.Params.Keys(i)
            If InStr(sKey, "_ctl") = 1 Then
                sFlujo = sFlujo & sKey
            End If
            i = i + 1
        Loop While (i < Me.Page.Request.Params.Count) And (sKey <> "ASP.NET_SessionId")

        Return (sFlujo)
    End Function

#End Region

#Region "Código generado desde los eventos de lecturas"

    ''' <summary>
    ''' Acts only when the saved form is frmConsultaEtiqueta on this URL. FormaActual is saved
    ''' before the switch, so a reload or an error resume also lands on the scan form.
    ''' </summary>
    Sub cmdRegresar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim Rf As New VariablesRF_Class

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        ' lblErrorMsg.Text is passed as the message argument. When the check fails, frmError is
        ' then shown with it.
        If ValidaFormaRF(Me.User.Identity.Name, "frmConsultaEtiqueta", _URLActual, lblErrorMsg.Text) Then
            Rf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
            _ActivafrmSolEtiquetaMaestra()
        Else
            Me.ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Saves FormaActual as the result form only after a successful lookup. A failed lookup keeps
    ''' the scan form saved, so the error accept returns to it.
    ''' </summary>
    Sub cmdAceptaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtEtiquetaM As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim Rf As New VariablesRF_Class

        txtEtiquetaM = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) Then
            If _ValidaEtiqueta() Then
                Rf.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaEtiqueta")
                Me.ActiveForm = frmConsultaEtiqueta
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
        Rf = Nothing
    End Sub

    ''' <summary>
    ''' After the form check, leaves through _goBack, which clears the user's saved variables.
    ''' </summary>
    Sub cmdCancelaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblErrorMsg.Text) Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Unlike _goBack, goes straight to the menu without deleting the user's saved variables.
    ''' </summary>
    Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

#End Region

    ''' <summary>
    ''' All restoring happens only on the first request. Postbacks keep the active form and rely on
    ''' the button handlers.
    ''' </summary>
    Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label
        Dim Rf As New VariablesRF_Class
        Dim sTmpURL As String

        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        lblMsgAcceso = PanelNoAcceso.Content.FindControl("lblMsgAcceso")

        If Not Page.IsPostBack Then
            ' A saved URL for another page means the user's flow belongs elsewhere, so the user is
            ' sent to the page held in Rf.Valor.
            sTmpURL = Rf.ObtieneValor(Me.User.Identity.Name, "URL")                                  'Averigua cual fue la página anterior
            If sTmpURL <> Nothing Then
                If sTmpURL <> _URLActual Then
                    Me.RedirectToMobilePage(Rf.Valor)
                End If
            End If
            ' Saves this page as the current one before reading the saved form, so _errorResume
            ' later treats errors as belonging here.
            Rf.Escribe(Me.User.Identity.Name, "URL", _URLActual)     'Escribir en la base de datos la página a la que se dirigio
            Rf.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            ' Err after reading FormaActual leads to the access check, which then saves a starting
            ' form.
            If Not Rf.Err Then
                ' The result form has no label data on a fresh load, so it starts again on the
                ' scan form.
                If Rf.Valor = "frmConsultaEtiqueta" Then
                    Rf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                    _ActivafrmSolEtiquetaMaestra()
                Else
                    _ActivaForma(Rf.Valor)
                End If
            Else
                ' The user's warehouse access is checked with the session role. On failure "Menu"
                ' is saved, so accepting the error goes through _ActivaForma back to the menu.
                If Not usuarioBodegaRF(Me.User.Identity.Name, Session("Rol"), lblErrorMsg.Text) Then
                    Rf.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    Me.ActiveForm = frmError
                Else
                    Rf.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                    _ActivafrmSolEtiquetaMaestra()
                End If
            End If


        End If
        Rf = Nothing
        ' Runs on every request, postbacks included, so whichever form is active gets the handheld
        ' styling.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' An expired view state cannot restore the page's forms, so the user is sent to the timeout
    ''' page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
