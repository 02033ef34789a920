' Runs a handheld-terminal screen that detaches a pallet, entered by the user, from its container.
' It tracks progress with per-user values stored through VariablesRF_Class under the user's name.
' On the first request Page_Load checks module permissions, sends the user to any other page
' recorded under "URL", and records this page. It then either resumes the screen recorded under
' "FormaActual" or, on first entry, checks the user's warehouse and starts at the pallet entry
' form. Each button handler first calls _ValidaForma, so a post from a screen other than the
' recorded one ends on frmError, while cancelling or resuming at "Menu" deletes the user's stored
' values before returning to the reception menu.
Imports System.Web.UI.page
Imports System.Web.UI.MobileControls


Public Class ra_DesAsociaContenedor
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Código agregado por el Diseñador de Web Forms "

#End Region

#Region "Funciones & Subs Auxliares"

    ''' <summary>
    ''' Concatenates, in request order, every parameter key that starts with "_ctl" (InStr returning
    ''' 1), stopping after the "ASP.NET_SessionId" key or the last key; for keys "_ctl0", "x",
    ''' "_ctl1" the result is "_ctl0_ctl1". The body runs before the count test, and the result
    ''' stays Nothing when no key matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim par As String = Nothing
        Dim flujo As String = Nothing
        Do
            par = Me.Page.Request.Params.Keys(CInt(i))
            If InStr(par, "_ctl") = 1 Then flujo &= par
            i += 1
        Loop Until i >= Me.Page.Request.Params.Count Or par = "ASP.NET_SessionId"
        Return flujo
    End Function

    ''' <summary>
    ''' Sends the trimmed pallet ID, the user name and the role stored under "IDRol" to
    ''' DesasociarConjunto, and returns True when that call reports no error; otherwise it copies
    ''' ErrorStr to the label that frmError shows.
    ''' </summary>
    Private Function _DesAsociaConjunto() As Boolean
        Dim txtSeleccion As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim v As New VariablesRF_Class
        Dim Contenedor As New DesasociaContenedor_Class
        Dim ProcesoOK As Boolean = False
        Dim IDConjunto As String = Trim(txtSeleccion.Text)
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim IDRol As Integer = v.ObtieneValor(Me.User.Identity.Name, "IDRol")
        Contenedor.DesasociarConjunto(IDConjunto, IDUsuario, IDRol)
        If Contenedor.Err = False Then ProcesoOK = True Else lblError.Text = Contenedor.ErrorStr
        Contenedor = Nothing
        Return ProcesoOK
    End Function

    Private Function _ValidaConjunto() As Boolean
        Dim txtSeleccion As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ProcesoOK As Boolean = False
        ' Comparing with Nothing treats it as an empty string, so a blank or whitespace-only entry
        ' fails here.
        If Trim(txtSeleccion.Text) <> Nothing Then
            ProcesoOK = True
        Else
            lblError.Text = "No ha indicado el pallet a desasociar del contenedor"
        End If
        Return ProcesoOK
    End Function

    ''' <summary>
    ''' Clears the entry box so the next pallet starts empty, both on first display and after a
    ''' successful detach.
    ''' </summary>
    Private Sub _ActivafrmSeleccionConjunto()
        Dim txtSeleccion As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim v As New VariablesRF_Class
        txtSeleccion.Text = Nothing
        Me.ActiveForm = Me.frmSeleccionConjunto
    End Sub

    ''' <summary>
    ''' Requires the user to be linked to exactly one warehouse and stores that warehouse's ID under
    ''' "IDBodega"; on failure it returns False with a message already placed in the error label.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim ProcesoOK As Boolean = True
        Dim ds As DataSet
        Dim ubc As New UsuarioBodegaCompania_Class
        Dim v As New VariablesRF_Class
        lblError.Text = Nothing
        ubc.IDUsuario = IDUsuario
        ds = ubc.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If ubc.Err = False Then
            ' Any row count other than one, zero included, takes the else branch with the
            ' more-than-one-warehouse message.
            If ds.Tables(0).Rows.Count = 1 Then
                Dim IDBodega As Long = ds.Tables(0).Rows(0).Item("IDBodega")
                v.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)
                ' Keeps the session role and the stored "IDRol" in step. An empty session role is
                ' reloaded from the stored value; otherwise the session role overwrites the stored
                ' one, which _DesAsociaConjunto later reads.
                If Me.Session("Rol") = Nothing Then
                    v.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not v.Err Then
                        Me.Session("Rol") = CLng(v.Valor)
                    Else
                        ProcesoOK = False
                    End If
                Else
                    v.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If ProcesoOK = False Then lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
            Else
                ProcesoOK = False
                lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            ProcesoOK = False
            lblError.Text = ubc.ErrorStr
        End If
        ubc = Nothing
        v = Nothing
        If Not ds Is Nothing Then ds.Dispose() : ds = Nothing
        Return ProcesoOK
    End Function

    ''' <summary>
    ''' Deletes every stored value for the user before redirecting, so a later visit to this page
    ''' starts fresh instead of resuming a recorded screen.
    ''' </summary>
    Private Sub _goBack()
        Dim conjunto As New VariablesRF_Class
        conjunto.IDUsuario = Me.User.Identity.Name
        conjunto.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Passes only when the stored "URL" is this page and the stored "FormaActual" equals the
    ''' screen the caller expects, so posts replayed through the browser's back or history controls
    ''' are rejected.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim v As New VariablesRF_Class
        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim ProcesoOK As Boolean
        If v.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx" Then
            v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = v.Valor Then
                ProcesoOK = True
            Else
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                ProcesoOK = False
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            ProcesoOK = False
        End If
        v = Nothing
        Return ProcesoOK
    End Function

    ''' <summary>
    ''' Unknown names, including an empty value, leave the active form unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "Menu"
                _goBack()
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Runs after an error is acknowledged. It returns to the screen recorded for this page, or
    ''' redirects when another page is recorded under "URL"; a recorded "Menu" ends the process
    ''' through _goBack.
    ''' </summary>
    Private Sub _errorResume()
        Dim v As New VariablesRF_Class
        Dim url As String = v.ObtieneValor(Me.User.Identity.Name, "URL")
        If url = "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx" Then
            v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(v.Valor)
        Else
            RedirectToMobilePage(url)
        End If
        v = Nothing
    End Sub

    ''' <summary>
    ''' Checks the session role against this module with Seguridad_Class and records the outcome as
    ''' "SI" or "NO" under "PermisoModulo"; the longer message is built only when InicioProceso is
    ''' False.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim s As New Seguridad_Class
        Dim lblError As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim v As New VariablesRF_Class
        Dim ProcesoOK As Boolean = False
        If s.Valida(Me.User.Identity.Name, CInt(Me.Session("Rol")), 1, 8, 17, 5) = False Then
            lblError.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblError.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblError.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblError.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            v.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            v.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            ProcesoOK = True
        End If
        v = Nothing
        Return ProcesoOK
    End Function

#End Region

    ''' <summary>
    ''' Runs the form check, the input check and the detach in that order, stopping at the first
    ''' failure, which has already written its message to the error label before frmError is shown;
    ''' on success the entry form is cleared for the next pallet.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim v As New VariablesRF_Class
        Dim ProcesoOK As Boolean = False
        If _ValidaForma("frmSeleccionConjunto") = True Then
            If _ValidaConjunto() = True Then
                If _DesAsociaConjunto() = True Then
                    _ActivafrmSeleccionConjunto()
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    Public Sub cmdCancelaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim v As New VariablesRF_Class
        ' A cancel posted from an out-of-sequence screen shows frmError instead of clearing the
        ' stored values.
        If _ValidaForma("frmSeleccionConjunto") Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If
    End Sub

    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Leaves without deleting the user's stored values, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim v As New VariablesRF_Class
        ' Setup runs only on the first request; postbacks are handled by the button events.
        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                v.SeleccionaProceso(Me.User.Identity.Name, "URL")

                ' A different page recorded under "URL" means the user left an unfinished process
                ' there, so they are sent back to it.
                If v.Err = False And v.Valor <> Nothing Then
                    If v.Valor <> "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx" Then
                        RedirectToMobilePage(v.Valor)
                    End If
                End If
                v.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx")
                v.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A readable "FormaActual" means a process on this page is already under way and
                ' its screen is resumed; otherwise this is a first entry.
                If v.Err = False Then
                    _ActivaForma(v.Valor)
                Else
                    If _usuarioBodega() = False Then
                        ' Recording "Menu" makes acknowledging the error return to the menu
                        ' through _errorResume and _goBack.
                        v.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        v.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                        _ActivafrmSeleccionConjunto()
                    End If
                End If
            Else
                'No tiene permiso para accesar a este modulo
                Me.ActiveForm = frmNoAcceso
            End If
        End If
        v = Nothing
        ' Runs on every request, postbacks included, so AsignaEstiloRF is applied to whichever
        ' form ends up active.
        Dim f As Form = Me.ActiveForm
        AsignaEstiloRF(f)
        Me.ActiveForm = f
    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page instead of processing the post.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
