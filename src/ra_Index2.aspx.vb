Imports System.Data
Imports System.Web
Imports System.Web.Mobile
Imports System.Web.Mobile.MobileCapabilities
Imports System.Web.UI.MobileControls

Public Class ra_Index2
Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' These are the codes returned by Usuario_Class.LogIn. errorPassword is 0, so it reads as
    ''' False at the final check, and assigning True stores -1.
    ''' </summary>
    Private Enum estatusLogIn
        okPassword = 1
        cambioPassword = -1
        errorPassword = 0
        resumePassword = 2
        errorEnUser = 3
    End Enum

    'Función que se ejecuta cuando se inicializa el objeto
    Private Sub ra_Index2_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim varRF As New VariablesRF_Class
        Dim URLi As String

        If Not Page.IsPostBack Then
            ' Without a role the sign-in form is shown. A user who already has a role is sent back
            ' to the last function they ran, if one is stored.
            If Session("Rol") <> Nothing Then
                URLi = varRF.ObtieneValor(Me.User.Identity.Name, "URL") 'obtiene ultima funcion ejecutada

                If URLi <> Nothing Then
                    RedirectToMobilePage(URLi)
                End If
            End If  'Session("Rol")
        End If  'Not Page.IsPostBack()
        'ASIGNAR STYLESHEET
        AsignaEstiloRF(ActiveForm)

        varRF = Nothing
    End Sub

    Public Sub cmdAceptaDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tBox1, tBox2 As TextBox

        tBox1 = PanelSolDatos.Content.FindControl("txtIDUsuario")
        tBox2 = PanelSolDatos.Content.FindControl("txtPassword")

        ' The user ID is uppercased before checking, and the password is passed as typed. On
        ' failure the error form shows the message set in ra_LogIn.
        If Not ra_LogIn(UCase(tBox1.Text), tBox2.Text) Then
            ActiveForm = frmError
        End If

    End Sub

    'Genera el Log IN
    Private Function ra_LogIn(ByVal _Usr As String, ByVal _Password As String) As Boolean
        Dim usr As New Usuario_Class
        Dim ds As DataSet
        Dim ds2 As DataSet
        Dim usrbodcia As UsuarioBodegaCompania_Class
        Dim usrrol As UsuarioRol_Class

        Dim lblError As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim estatus As Integer

        'ASIGNACION DE ID y PASSWORD PARA LA AUTENTIFICACION
        usr.IDUsuario = _Usr
        usr.Password = _Password

        'Verificando que el usuario exista 
        'ESTATUS:
        ' 1 = EXITO EN LA AUTENTIFICACION
        '       -1 = CAMBIO DE PASSWORD
        '        0 = PASSWORD ERRONEO
        '        2 = DIALOGO DE CONTINUACION
        estatus = usr.LogIn(usr)

        Select Case estatus
            Case estatusLogIn.okPassword

                'CUANDO LA AUTENTIFICACION ES EXITOSA CARGA TODOS LOS DATOS DEL USUARIO
                usr.SeleccionaProceso()

                If usr.IDTipoUsuario = 2 Then  'Es un usuario de Aplicación RADIO
                    estatus = True

                    usrbodcia = New UsuarioBodegaCompania_Class
                    usrbodcia.IDUsuario = usr.IDUsuario
                    Try
                        'SELECCIONA COMPAÑIA ASOCIADAS AL USUARIO
                        ds = usrbodcia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Companias)
                        ' Only the first company row is used. With no rows, Rows(0) throws and the
                        ' Catch rejects the login as an incomplete profile.
                        Session("Cia") = CLng(ds.Tables(0).Rows(0)(0))
                        Session("CiaDesc") = ds.Tables(0).Rows(0)(1)

                        usrrol = New UsuarioRol_Class
                        usrrol.IDUsuario = _Usr
                        ds2 = usrrol.SeleccionaBuscaGeneral

                        ' A user must have exactly one role. More than one is rejected here, and
                        ' none throws at Rows(0) into the Catch.
                        If ds2.Tables(0).Rows.Count > 1 Then
                            estatus = estatusLogIn.errorPassword
                            Session("Rol") = Nothing
                            lblError.Text = "Error de credenciales."
                        Else
                            Session("Rol") = ds2.Tables(0).Rows(0)("IDRol")
                            Session("RolDesc") = ds2.Tables(0).Rows(0)("NombreRol")
                            ' The Sesion row that the pages' permission check and ra_LogOut use, as
                            ' prs_LogIn's RF sign-in starts it.
                            prs_LogIn.InsertaSesion(usr.IDUsuario)
                            estatus = True
                        End If
                        If Not ds2 Is Nothing Then
                            ds.Dispose()
                            ds2 = Nothing
                        End If
                    Catch ex As Exception
                        ' Any failure while loading company or role logs the user out again and
                        ' clears those session values, so no partial profile is kept.
                        usr.LogOut(_Usr)
                        estatus = estatusLogIn.errorPassword
                        Session("Rol") = Nothing
                        Session("Cia") = Nothing
                        Session("CiaDesc") = Nothing
                        lblError.Text = "Usuario con perfil incompleto, consulte a su administrador."
                    End Try
                    If Not ds Is Nothing Then
                        ds.Dispose()
                        ds = Nothing
                    End If
                Else    'SI NO ES USUARIO APP AYUDA SE INVALIDA
                    usr.LogOut(_Usr)
                    estatus = estatusLogIn.errorPassword
                    Session("Rol") = Nothing
                    Session("Cia") = Nothing
                    Session("CiaDesc") = Nothing
                    lblError.Text = "El usuario es de aplicación administrativo, consulte a su administrador."
                    estatus = estatusLogIn.errorPassword
                End If
            Case estatusLogIn.resumePassword
            Case estatusLogIn.cambioPassword
                lblError.Text = "El password expiro, consulte a su administrador."
                estatus = estatusLogIn.errorPassword
            Case estatusLogIn.errorPassword
                lblError.Text = usr.ErrorStr
                estatus = estatusLogIn.errorPassword
            Case Else
                estatus = estatusLogIn.errorPassword
        End Select


        ' Any non-zero status counts as success, and every rejecting branch sets errorPassword
        ' (0). Only then is the persistent login cookie issued.
        If estatus Then
            MobileFormsAuthentication.RedirectFromLoginPage(_Usr, True)
        End If

        Return estatus
    End Function

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    Private Sub _errorResume()
        Dim varRF As New VariablesRF_Class
        Dim URLi As String

        URLi = varRF.ObtieneValor(Me.User.Identity.Name, "URL") 'obtiene ultima funcion ejecutada

        ' Accepting the error returns to the login form when the last function is this page or none
        ' is stored (a visitor not yet signed in), and otherwise to that function.
        If URLi = "/LORSANIX/Radio/ra_Index2.aspx" OrElse URLi = "" Then
            ActiveForm = frmSolDatos
        Else
            RedirectToMobilePage(URLi)
        End If

        varRF = Nothing

    End Sub

End Class
