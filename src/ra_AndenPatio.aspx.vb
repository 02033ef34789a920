' Lets a signed-in user confirm or release a dock (andén) by dock number and license plates, with
' the mode taken from the TipoAccion query string. On the first request Page_Load checks the
' module permission and enforces the page sequence stored per user in VariablesRF_Class under the
' URL and FormaActual keys. It then loads the user's single warehouse and shows the entry form.
' The accept buttons check that the posted form matches FormaActual, validate and store the dock
' and plates, then read IDBodega, IDAnden and Placas back and pass them to AndenPatio_Class. Each
' outcome is written to lblErrorMsg and shown on frmError, whose accept button returns to the form
' recorded in FormaActual; cancel clears the user's variables and returns to the menu.
Imports System.Web.UI.MobileControls
Imports wmsWebClass

Public Class ra_AndenPatio
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Panels are searched with Content.FindControl in each method; PanelError holds lblErrorMsg
    ''' and lblTituloMsg, which act as the shared result and error display for the actions here.
    ''' </summary>
    Protected WithEvents PanelError As Panel
    Protected WithEvents frmError As Form
    Protected WithEvents PanelSolicitaAndenPlacas As Panel
    Protected WithEvents frmSolicitaAndenPlacas As Form
    ''' <summary>
    ''' PanelNoAcceso carries lblMsgAcceso and lblTituloAcceso, which ValidaPermisos fills before
    ''' frmNoAcceso is shown.
    ''' </summary>
    Protected WithEvents PanelNoAcceso As Panel
    Protected WithEvents frmNoAcceso As Form
    Protected WithEvents Devicespecific1 As DeviceSpecific
    Protected WithEvents Devicespecific2 As DeviceSpecific
    Protected WithEvents Devicespecific3 As DeviceSpecific
    Protected WithEvents StyleSheet1 As StyleSheet

#Region " El Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Concatenates, in request order, each Params key that begins with "_ctl" (InStr returns 1
    ''' only for a match at the start). It stops after the ASP.NET_SessionId key or at the end of
    ''' the collection; for keys "_ctl0", "txtPlacas", "_ctl1:cmd" the result is "_ctl0_ctl1:cmd".
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim index As Double
        Dim arrayflujo As String
        Dim _cadena As String

        index = 0
        Do
            arrayflujo = CType(Page.Request.Params.Keys.Item(index), String)
            If InStr(arrayflujo, "_ctl") = 1 Then
                _cadena = _cadena & arrayflujo
            End If
            index = index + 1
        Loop While index < Page.Request.Params.Count And arrayflujo <> "ASP.NET_SessionId"
        Return _cadena
    End Function

    ''' <summary>
    ''' Releases the dock using the values stored per user rather than the text boxes, so
    ''' _ValidaAndenPlacas must have written IDAnden and Placas and _UsuarioBodega must have written
    ''' IDBodega. Each value is read in turn; the first one that errors or is empty stops the chain
    ''' and names itself in lblErrorMsg. Success or the AndenPatio_Class error text also goes to
    ''' lblErrorMsg, which the caller shows on frmError.
    ''' </summary>
    Private Sub LiberaAndenPorPlaca()
        Dim _andenTextbox As TextBox
        Dim _placasTextbox As TextBox
        Dim _lblErrorMsg As Label
        Dim _pVariable As New VariablesRF_Class
        Dim _pAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim _versionCompania As Long
        Dim _versionBodega As Long
        Dim _anden As Long
        Dim _placas As String

        _andenTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtAndenID")
        _placasTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtPlacas")
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        _pVariable.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
            ' The stored string is converted implicitly to Long; a stored "3" gives 3.
            _versionBodega = _pVariable.Valor

            _pVariable.SeleccionaProceso(Me.User.Identity.Name, "IDAnden")
            If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
                _anden = _pVariable.Valor
                _pVariable.SeleccionaProceso(Me.User.Identity.Name, "Placas")
                If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
                    _placas = Trim(_pVariable.Valor)

                    ' Warehouse, trimmed plates, user name and dock number are passed in that
                    ' order; Err and ErrorStr on the same instance report the outcome.
                    _pAndenPatio.LiberaAndenPorPlaca(_versionBodega,
                                              _placas,
                                              Me.User.Identity.Name,
                                              _anden)

                    If _pAndenPatio.Err = False Then
                        _lblErrorMsg.Text = "Liberación concluida"
                    Else
                        _lblErrorMsg.Text = _pAndenPatio.ErrorStr
                    End If
                Else
                    _lblErrorMsg.Text = "Falta valor de placas seleccionado"
                End If
            Else
                _lblErrorMsg.Text = "Falta valor de anden seleccionado"
            End If

        Else
            _lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        _pAndenPatio = Nothing
        _pVariable = Nothing
    End Sub

    ''' <summary>
    ''' Same lookup chain and messages as LiberaAndenPorPlaca but calls ConfirmaAndenPorPlaca, so
    ''' both must be kept in step if the stored keys change.
    ''' </summary>
    Private Sub ConfirmaAndenPorPlaca()
        Dim _andenTextbox As TextBox
        Dim _placasTextbox As TextBox
        Dim _lblErrorMsg As Label
        Dim _pVariable As New VariablesRF_Class
        Dim _pAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim _versionCompania As Long
        Dim _versionBodega As Long
        Dim _anden As Long
        Dim _placas As String

        _andenTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtAndenID")
        _placasTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtPlacas")
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        
        _pVariable.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
            _versionBodega = _pVariable.Valor

            _pVariable.SeleccionaProceso(Me.User.Identity.Name, "IDAnden")
            If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
                _anden = _pVariable.Valor
                _pVariable.SeleccionaProceso(Me.User.Identity.Name, "Placas")
                If Not _pVariable.Err And _pVariable.Valor <> Nothing Then
                    _placas = Trim(_pVariable.Valor)
                    
                    _pAndenPatio.ConfirmaAndenPorPlaca(_versionBodega,
                                              _placas,
                                              Me.User.Identity.Name,
                                              _anden)

                    If _pAndenPatio.Err = False Then
                        _lblErrorMsg.Text = "Confirmación concluida"
                    Else
                        _lblErrorMsg.Text = _pAndenPatio.ErrorStr
                    End If
                Else
                    _lblErrorMsg.Text = "Falta valor de placas seleccionado"
                End If
            Else
                _lblErrorMsg.Text = "Falta valor de anden seleccionado"
            End If

        Else
            _lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        _pAndenPatio = Nothing
        _pVariable = Nothing
    End Sub

    ''' <summary>
    ''' Checks the entry form in a fixed order: dock present, dock numeric, plates present; the
    ''' first failure sets its message and returns False without writing anything. Only when all
    ''' pass are the trimmed values stored as IDAnden and Placas, where the confirm and release
    ''' methods read them. For dock " 7 " and plates " ABC123 ", "7" and "ABC123" are stored.
    ''' </summary>
    Private Function _ValidaAndenPlacas() As Boolean
        Dim _andenTextbox As TextBox
        Dim _placasTextbox As TextBox
        Dim _lblErrorMsg As Label
        Dim _pVariable As New VariablesRF_Class
        Dim _Return As Boolean = False

        _andenTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtAndenID")
        _placasTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtPlacas")
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        
        If Trim(_andenTextbox.Text) <> Nothing Then
            If IsNumeric(Trim(_andenTextbox.Text)) Then
                If Trim(_placasTextbox.Text) <> Nothing Then

                    _Return = True
                    _pVariable.Escribe(Me.User.Identity.Name, "IDAnden", Trim(_andenTextbox.Text))
                    _pVariable.Escribe(Me.User.Identity.Name, "Placas", Trim(_placasTextbox.Text))

                Else
                    _lblErrorMsg.Text = "Faltan las placas"
                End If
            Else
                _lblErrorMsg.Text = "El anden debe ser un valor numérico"
            End If
        Else
            _lblErrorMsg.Text = "Falta el anden"
        End If
        _pVariable = Nothing
        Return _Return
    End Function

    ''' <summary>
    ''' Returns True only when the stored URL is this page and the stored FormaActual equals the
    ''' screen the button belongs to, which catches posts from a form reached with the browser's
    ''' back or forward controls. Otherwise it sets the out-of-sequence message and returns False;
    ''' callers then show frmError, whose accept button goes through _ErrorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _pVariable As New VariablesRF_Class
        Dim _lblErrorMsg As Label
        Dim _Return As Boolean

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")

        If _pVariable.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx" Then
            _pVariable.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

            If _pantalla <> _pVariable.Valor Then
                _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _Return = False
            Else
                _Return = True
            End If
        Else
            _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _Return = False
        End If

        _pVariable = Nothing

        Return _Return
    End Function

    ''' <summary>
    ''' Resumes the recorded step: on this page it reactivates FormaActual, which is
    ''' frmSolicitaAndenPlacas (a cleared form) or frmMenu (back to the menu); for any other stored
    ''' URL it redirects there.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim _pVariable As New VariablesRF_Class
        Dim _url As String

        _url = _pVariable.ObtieneValor(Me.User.Identity.Name, "URL")
        If _url = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx" Then


            _pVariable.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(_pVariable.Valor)
        Else
            Me.RedirectToMobilePage(_url)
        End If

        _pVariable = Nothing

    End Sub

    ''' <summary>
    ''' Elimina is called in PorUsuario mode for this user before the redirect, so the process state
    ''' kept for the user is dropped when returning to the menu.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim _pVariable As New VariablesRF_Class

        _pVariable.IDUsuario = Me.User.Identity.Name
        _pVariable.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    '+++************************manejo de formas******************************
    '*****************frmSolicitaAndenPlacas*****************
    Private Sub _ActivafrmSolicitaAndenPlacas()
        ' Resets the entry form: both text boxes and all three labels are cleared, then TipoAccion
        ' decides the titles and which pair of buttons is visible. "Confirmacion" shows the
        ' confirm pair; any other non-empty value shows the release pair. If TipoAccion is
        ' missing, only the error message is set and button visibility keeps its previous state,
        ' but the form is still made active.
        Dim _andenTextbox As TextBox
        Dim _placasTextbox As TextBox
        Dim _cmdAceptaConfirma As Command
        Dim _cmdCancelaConfirma As Command
        Dim _cmdAceptaLibera As Command
        Dim _cmdCancelaLibera As Command
        Dim _lblTitulo As Label
        Dim _lblTituloMsg As Label
        Dim _lblErrorMsg As Label
        Dim _pVariables As New VariablesRF_Class
        

        _andenTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtAndenID")
        _placasTextbox = PanelSolicitaAndenPlacas.Content.FindControl("txtPlacas")
        _cmdAceptaConfirma = PanelSolicitaAndenPlacas.Content.FindControl("cmdAceptaAndenConfirma")
        _cmdCancelaConfirma = PanelSolicitaAndenPlacas.Content.FindControl("cmdCancelaAndenConfirma")
        _cmdAceptaLibera = PanelSolicitaAndenPlacas.Content.FindControl("cmdAceptaAndenLibera")
        _cmdCancelaLibera = PanelSolicitaAndenPlacas.Content.FindControl("cmdCancelaAndenLibera")
        _lblTitulo = PanelSolicitaAndenPlacas.Content.FindControl("lblTitulo")
        _lblTituloMsg = PanelError.Content.FindControl("lblTituloMsg")
        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        

        _andenTextbox.Text = Nothing
        _placasTextbox.Text = Nothing
        _lblTitulo.Text = Nothing
        _lblTituloMsg.Text = Nothing
        _lblErrorMsg.Text = Nothing
        _pVariables.SeleccionaProceso(Me.User.Identity.Name, "TipoAccion")

        If Not _pVariables.Err And _pVariables.Valor <> Nothing Then
            If Trim(_pVariables.Valor) = "Confirmacion" Then
                _lblTitulo.Text = "Confirmación de Andén"
                ' lblTituloMsg sits on the error panel, so the result screen carries the same
                ' title as the entry form.
                _lblTituloMsg.Text = "Confirmación de Andén"
                _cmdAceptaConfirma.Visible = True
                _cmdCancelaConfirma.Visible = True
                _cmdAceptaLibera.Visible = False
                _cmdCancelaLibera.Visible = False
            Else
                _lblTitulo.Text = "Liberación de Andén"
                _lblTituloMsg.Text = "Liberación de Andén"
                _cmdAceptaConfirma.Visible = False
                _cmdCancelaConfirma.Visible = False
                _cmdAceptaLibera.Visible = True
                _cmdCancelaLibera.Visible = True
            End If
        Else
            _lblErrorMsg.Text = "Falta valor de tipo de accion del anden"
        End If

        Me.ActiveForm = frmSolicitaAndenPlacas
    End Sub

    ''' <summary>
    ''' Maps a stored form name to the action that shows it. "frmMenu" is not a form here: it leaves
    ''' the page through _MenuPrincipal. An unrecognized or empty name does nothing and leaves the
    ''' current active form in place.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolicitaAndenPlacas"
                _ActivafrmSolicitaAndenPlacas()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = frmError
            Case "frmNoAcceso"
                Me.ActiveForm = frmNoAcceso
            Case Else

        End Select
    End Sub
    '+++**********************Manejo de permisos y privilegios********************************
    '******************************************************************
    '*  Obtiene la Bodega inicial del usuario y la guardareremos en   *
    '*  como BodegaVersion en las variables de sessión                *
    '******************************************************************
    Private Function _UsuarioBodega() As Boolean
        ' Requires exactly one warehouse: a single row stores its IDBodega for the user, and any
        ' other row count returns False with the more-than-one-warehouse message. The role is then
        ' synchronised: an empty Session("Rol") is filled from the stored IDRol, otherwise the
        ' session value is written to IDRol. Within the single-row branch, only a failed IDRol
        ' read makes the function return False.
        Dim _usubodComp As UsuarioBodegaCompania_Class
        Dim _pDsDatos As DataSet
        Dim _pUsuario As String
        Dim _pVariable As New VariablesRF_Class
        Dim _lblErrorMsg As Label
        Dim _versionBodega As Long
        Dim _Return As Boolean = True

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        _pUsuario = Me.User.Identity.Name
        _versionBodega = 0
        _lblErrorMsg.Text = Nothing
        _usubodComp = New UsuarioBodegaCompania_Class
        _usubodComp.IDUsuario = _pUsuario
        _pDsDatos = _usubodComp.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not _usubodComp.Err Then
            'si se trajo una sola bodega la guarda
            If _pDsDatos.Tables(0).Rows.Count = 1 Then
                _versionBodega = _pDsDatos.Tables(0).Rows(0).Item("IDBodega")
                _pVariable.Escribe(Me.User.Identity.Name, "IDBodega", _versionBodega.ToString)
                If Me.Session("Rol") = Nothing Then
                    _pVariable.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not _pVariable.Err Then
                        ' CLng needs IDRol to hold a numeric string; a stored "4" becomes 4.
                        Me.Session("Rol") = CLng(_pVariable.Valor)
                    Else
                        _Return = False
                    End If
                Else
                    _pVariable.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If

                If Not _Return Then
                    _lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _Return = False
                _lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _Return = False
            _lblErrorMsg.Text = _usubodComp.ErrorStr
        End If
        _usubodComp = Nothing
        _pVariable = Nothing
        ' Guarded so Dispose is only called when Selecciona returned a DataSet.
        If Not _pDsDatos Is Nothing Then
            _pDsDatos.Dispose()
            _pDsDatos = Nothing
        End If
        Return _Return
    End Function
    '******************************************************************
    'Name: ValidaPermisos
    '******************************************************************
    '*  DESCRIPCION DE LA FUNCION:                                    *
    '*  Valida si se tiene acceso a este módule                       *
    '******************************************************************
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        ' Chooses the permission check from the TipoAccion query string: "Confirmacion" passes 24
        ' as the fourth argument, anything else (including no parameter) passes 25, and the other
        ' arguments are the same. The result is also written as PermisoModulo SI or NO, and the
        ' no-access title is set in both cases so frmNoAcceso names the action.
        Dim _pSeguridad As New Seguridad_Class
        Dim _lblErrorMsg As Label
        Dim _lblTituloMsg As Label
        Dim _pVariables As New VariablesRF_Class
        Dim _ValidaPermiso As Boolean
        Dim _PermisoBodega As Boolean
        Dim _Return As Boolean = False

        _lblErrorMsg = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        _lblTituloMsg = PanelNoAcceso.Content.FindControl("lblTituloAcceso")

        'guardamos el permiso del módulo en variables
        If Me.Page.Request.QueryString.Get("TipoAccion") = "Confirmacion" Then
            _PermisoBodega = _pSeguridad.Valida(Me.User.Identity.Name,
                                                  Me.Session("Rol"),
                                                  1,
                                                  8,
                                                  24,
                                                  5)
            _lblTituloMsg.Text = "Confirmación de anden"
        Else
            _PermisoBodega = _pSeguridad.Valida(Me.User.Identity.Name,
                                                  Me.Session("Rol"),
                                                  1,
                                                  8,
                                                  25,
                                                  5)
            _lblTituloMsg.Text = "Liberación de anden"
        End If

        If Not _PermisoBodega Then
            _lblErrorMsg.Text = "No se tiene permiso para accesar a este modulo. "
            ' Page_Load passes True, so only the short message is produced there; False appends
            ' the role and user to the text.
            If Not InicioProceso Then
                _lblErrorMsg.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                _lblErrorMsg.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                _lblErrorMsg.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            _pVariables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            _pVariables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")

            _Return = True
        End If

        _pVariables = Nothing
        _pSeguridad = Nothing

        Return _Return
    End Function

    ''' <summary>
    ''' Public way to show a form by name; delegates to _ActivaForma without any sequence check.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _NombreForma As String)
        
        _ActivaForma(_NombreForma)

    End Sub

    ''' <summary>
    ''' frmError serves as both result and error screen; accepting it resumes from FormaActual
    ''' through _ErrorResume.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Goes straight to the menu without calling Elimina, unlike the cancel buttons.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    '++++++++++++++++++++frmSolicitaAndenPlacas+++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaAndenLibera_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaAndenPlacas") Then
            If _ValidaAndenPlacas() Then
                LiberaAndenPorPlaca()
            End If
            ' Shown whether validation failed or the release ran, since lblErrorMsg carries either
            ' outcome; FormaActual is unchanged, so accepting it returns to a cleared entry form.
            _ActivaForma("frmError")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Cancel also passes the sequence check, so a form from the wrong step cannot trigger the menu
    ''' redirect and Elimina.
    ''' </summary>
    Public Sub cmdCancelaAndenLibera_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaAndenPlacas") Then
            _MenuPrincipal()
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors cmdAceptaAndenLibera_Click with the confirmation call; the outcome is likewise shown
    ''' on frmError.
    ''' </summary>
    Public Sub cmdAceptaAndenConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _lblErrorMsg As Label

        _lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSolicitaAndenPlacas") Then
            If _ValidaAndenPlacas() Then
                ConfirmaAndenPorPlaca()
            End If
            _ActivaForma("frmError")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaAndenConfirma_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSolicitaAndenPlacas") Then
            _MenuPrincipal()
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    

    '++++++++++++++++++++frmSolicitaAndenPlacas+++++++++++++++++++++++++++++++++
    Public Sub txtAndenID_OnTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    
    ''' <summary>
    ''' All setup happens on the first request; postbacks are handled by the command events and only
    ''' get the RF style applied at the end. Order matters: permission is checked before the
    ''' sequence, URL is recorded before FormaActual is read, and the warehouse is loaded before
    ''' TipoAccion and the first form are written.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _pVariables As New VariablesRF_Class

        If Not Me.Page.IsPostBack Then
            If ValidaPermisos(True) Then
                _pVariables.SeleccionaProceso(Me.User.Identity.Name, "URL")
                '**************Validación de la secuencia ********************************
                If Not _pVariables.Err AndAlso _pVariables.Valor <> Nothing Then
                    ' An unfinished process on another page is resumed by redirecting to its
                    ' stored URL before this page records itself.
                    If _pVariables.Valor <> "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx" Then
                        Me.RedirectToMobilePage(_pVariables.Valor)
                    End If
                End If
                _pVariables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx")

                '**************Establece primera forma****************************************
                _pVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A readable FormaActual means a process on this page is already under way, as
                ' after a refresh, so that step is shown again instead of starting over.
                If Not _pVariables.Err Then
                    _ActivaForma(_pVariables.Valor)
                Else
                    If Not _UsuarioBodega() Then 'Se necesita tener la bodegaVersion en variables para poder buscar el menú
                        ' Recording frmMenu means accepting the error screen leads through
                        ' _ErrorResume and _ActivaForma to _MenuPrincipal.
                        _pVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        ' Any TipoAccion other than "Confirmacion", including none, is stored as
                        ' "Liberacion", matching the release permission that ValidaPermisos checks
                        ' in that case.
                        If Me.Page.Request.QueryString.Get("TipoAccion") = "Confirmacion" Then
                            _pVariables.Escribe(Me.User.Identity.Name, "TipoAccion", "Confirmacion")
                        Else
                            _pVariables.Escribe(Me.User.Identity.Name, "TipoAccion", "Liberacion")
                        End If

                        _pVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaAndenPlacas")
                        _ActivaForma("frmSolicitaAndenPlacas")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        _pVariables = Nothing

        ' Runs on every request, postbacks included, so whichever form the handlers activated gets
        ' the styling.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page instead of processing the post.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
