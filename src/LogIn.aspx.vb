' Serves a login page with two separate forms that both authenticate through Usuario_Class and
' finish with a forms-authentication redirect. Page_Load first gates everything on three
' Licencia_Class checks and then signs out whoever the request came in as. The main form, driven
' by cmdAceptar_ServerClick, calls LogIn and branches on its estatusLogIn result: a forced
' password change, a reset after a successful change, or a second postback in which the user picks
' a company and profile when more than one exists. The chosen company and role travel between
' these steps in the session keys Cia, CiaDesc, Rol and RolDesc, and the dropdowns' visibility
' tells the handler which step it is on. The second form, through ra_LogIn, uses stricter rules,
' redirecting a status-1 login only for user type 2 with exactly one role, and InsertaSesion
' records a session row for both paths.
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Security

Partial Class prs_LogIn
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Placeholder declaration used by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Outcome of LogIn; okPassword, cambioPassword and errorPassword carry the same numbers (1,
    ''' -1, 0) as the raw status from Usuario_Class.LogIn that they stand for.
    ''' </summary>
    Private Enum estatusLogIn
        okPassword = 1
        cambioPassword = -1
        errorPassword = 0
        resumePassword = 2
        errorEnUser = 3
        licenciaCaducada = 4
        licenciaSuperada = 5
        licenciaNoExiste = 6
    End Enum
    ''' <summary>
    ''' Authenticates the user and prepares the company and role for the session, returning an
    ''' estatusLogIn for cmdAceptar_ServerClick; failure messages are written straight into lblMsg.
    ''' A raw status other than 1, -1 or 0 leaves _res at its default 0, which is errorPassword,
    ''' with no message set.
    ''' </summary>
    Private Function LogIn(ByVal _Usr As String, ByVal _Password As String, Optional ByVal _NewPassword As String = Nothing) As estatusLogIn
        Dim _res As estatusLogIn
        Dim oUsuario As Usuario_Class = New Usuario_Class
        Dim _stat As Integer
        ' Reads the first value of the Configuracion app setting, which decides below whether
        ' operative users are turned away.
        Dim modo As String = CType(System.Configuration.ConfigurationSettings.AppSettings.GetValues("Configuracion").GetValue(0), String)
        oUsuario.IDUsuario = _Usr
        oUsuario.Password = _Password
        ' The branches below treat 1 as a valid login, -1 as a password that must be changed and 0
        ' as a failure.
        _stat = oUsuario.LogIn(oUsuario)
        If _stat = 1 Then
            oUsuario.SeleccionaProceso()

            ' Only when the setting is exactly Release are type 2 users blocked from this form;
            ' they are logged out again so no open login remains.
            If modo <> "Debug" AndAlso modo = "Release" Then
                If oUsuario.IDTipoUsuario = 2 Then
                    lblMsg.Text = "Usuarios operativos no pueden acceder a los módulos administrativos."
                    oUsuario.LogOut(_Usr)
                    Return estatusLogIn.errorPassword
                End If
            End If

            Dim ds As DataSet
            Dim oUsuarioCia As New UsuarioBodegaCompania_Class

            oUsuarioCia.IDUsuario = oUsuario.IDUsuario
            Try
                ds = oUsuarioCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Companias)
                ' When Err is set the company step is skipped, leaving Cia and CiaDesc as they
                ' already were in the session.
                If Not oUsuarioCia.Err Then
                    ' With several companies the user must choose: the dropdown is filled and Cia
                    ' is cleared so cmdAceptar_ServerClick shows the selection step. With one row
                    ' it is stored directly; with zero rows Rows(0) throws and the Catch reports
                    ' an incomplete profile.
                    If ds.Tables(0).Rows.Count > 1 Then
                        ddlCompania.Items.Clear()
                        Dim i As Integer
                        For Each _Row As DataRow In ds.Tables(0).Rows
                            ' i is the index of the item just added, which lines up only because
                            ' the list was cleared first; column 1 is the display text and column
                            ' 0 the id.
                            ddlCompania.Items.Add(_Row.Item(1))
                            ddlCompania.Items(i).Value = _Row.Item(0)
                            i += 1
                        Next

                        lblCompania.Visible = True
                        ddlCompania.Visible = True

                        Session("Cia") = Nothing
                        Session("CiaDesc") = Nothing
                    Else
                        Session("Cia") = CType(ds.Tables(0).Rows(0).Item(0), Long)
                        Session("CiaDesc") = ds.Tables(0).Rows(0).Item(1)
                    End If
                End If
                Dim _ds As DataSet
                Dim UsuRol As UsuarioRol_Class = New UsuarioRol_Class
                ' Looks up the user's roles ordered by role name, so the dropdown lists them
                ' alphabetically.
                UsuRol.CampoBusca = "IDUsuario"
                UsuRol.ValorBusca = _Usr
                UsuRol.CampoOrdena = "R.Nombre"
                UsuRol.TipoOrdena = "ASC"
                _ds = UsuRol.SeleccionaBusca

                ' Same rule as for companies: more than one role needs a choice, exactly one goes
                ' straight into Rol and RolDesc, none throws into the Catch.
                If _ds.Tables(0).Rows.Count > 1 Then
                    ddlPerfil.Items.Clear()
                    Dim i As Integer
                    For Each _Row As DataRow In _ds.Tables(0).Rows
                        ddlPerfil.Items.Add(_Row.Item("NombreRol"))
                        ddlPerfil.Items(i).Value = _Row.Item("IDRol")
                        i += 1
                    Next

                    lblPerfil.Visible = True
                    ddlPerfil.Visible = True

                    Session("Rol") = Nothing
                Else
                    Session("Rol") = _ds.Tables(0).Rows(0).Item("IDRol")
                    Session("RolDesc") = _ds.Tables(0).Rows(0).Item("NombreRol")
                End If
                If _ds IsNot Nothing Then
                    ds.Dispose()
                    _ds = Nothing
                End If
                _res = estatusLogIn.okPassword
            Catch ex As Exception
                ' Any failure while loading companies or roles undoes the login and resets both
                ' dropdowns and all four session keys, so the next click starts again from the
                ' password step.
                oUsuario.LogOut(_Usr)
                ddlCompania.Items.Clear()
                lblCompania.Visible = False
                ddlCompania.Visible = False
                Session("Cia") = Nothing
                Session("CiaDesc") = Nothing
                ddlPerfil.Items.Clear()
                lblPerfil.Visible = False
                ddlPerfil.Visible = False
                Session("Rol") = Nothing
                Session("RolDesc") = Nothing
                lblMsg.Text = "Usuario con perfil incompleto"
                _res = estatusLogIn.errorEnUser
            End Try
        ElseIf _stat = -1 Then
            ' VB compares a string with Nothing as an empty string, so an empty new-password box
            ' returns cambioPassword and the page then shows the change fields.
            If _NewPassword <> Nothing Then
                ' On success the result resumePassword makes the caller clear the form so the user
                ' logs in again with the new password.
                oUsuario.CambiaPassword(_Usr, _Password, _NewPassword)
                If oUsuario.Err Then
                    lblMsg.Text = oUsuario.ErrorStr
                    _res = estatusLogIn.errorPassword
                Else
                    _res = estatusLogIn.resumePassword
                End If
            Else
                _res = estatusLogIn.cambioPassword
            End If
        ElseIf _stat = 0 Then
            lblMsg.Text = oUsuario.ErrorStr
            _res = estatusLogIn.errorPassword
        End If
        Return _res
    End Function
    ''' <summary>
    ''' Login for the second form, tracking its outcome in _stat: 0 means stop with lblErrorRa
    ''' showing an error, any other value redirects at the end. Unlike the main form it takes the
    ''' first company without asking and refuses users with more than one role.
    ''' </summary>
    Private Sub ra_LogIn(ByVal _Usr As String, ByVal _Password As String)
        Dim oUsuario As Usuario_Class = New Usuario_Class
        Dim oLic As New Licencia_Class
        Dim _stat As Integer
        Dim oDB As New DBNew_Class

        Try
            oUsuario.IDUsuario = _Usr
            oUsuario.Password = _Password
            _stat = oUsuario.LogIn(oUsuario)
            If _stat = 1 Then
                If oLic.controlLicencias() = True Then
                    oUsuario.SeleccionaProceso()

                    ' Only type 2 users may use this form; _stat is set to -1 to mean proceed,
                    ' which the final check treats as a redirect.
                    If (oUsuario.IDTipoUsuario = 2) Then
                        _stat = -1
                        Dim ds As DataSet
                        Dim oUsuarioCia As New UsuarioBodegaCompania_Class

                        oUsuarioCia.IDUsuario = oUsuario.IDUsuario
                        Try
                            ds = oUsuarioCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Companias)

                            ' Takes the first company; if the user has none, Rows(0) throws and
                            ' the Catch logs the user out with an incomplete-profile message.
                            Session("Cia") = CType(ds.Tables(0).Rows(0).Item(0), Long)
                            Session("CiaDesc") = ds.Tables(0).Rows(0).Item(1)

                            Dim UsuRol As UsuarioRol_Class = New UsuarioRol_Class
                            UsuRol.IDUsuario = _Usr
                            Dim _ds As DataSet = UsuRol.SeleccionaBuscaGeneral

                            ' More than one role cannot be chosen here, so the login is refused; a
                            ' single role registers the session and redirects.
                            If _ds.Tables(0).Rows.Count > 1 Then
                                _stat = 0
                                Session("Rol") = Nothing
                                lblErrorRa.Text = "Error de credenciales."
                            Else
                                InsertaSesion(_Usr)
                                FormsAuthentication.RedirectFromLoginPage(_Usr, False)
                                Session("Rol") = _ds.Tables(0).Rows(0).Item("IDRol")
                                Session("RolDesc") = _ds.Tables(0).Rows(0).Item("NombreRol")
                                _stat = -1
                            End If
                            If _ds IsNot Nothing Then
                                ds.Dispose()
                                _ds = Nothing
                            End If
                        Catch ex As Exception
                            oUsuario.LogOut(_Usr)
                            _stat = 0
                            Session("Rol") = Nothing
                            Session("Cia") = Nothing
                            Session("CiaDesc") = Nothing
                            lblErrorRa.Text = "Usuario con perfil incompleto, consulte a su administrador."
                        End Try
                        If Not ds Is Nothing Then
                            ds.Dispose()
                            ds = Nothing
                        End If
                    Else
                        ' Other user types are logged out and sent to the administrative form by
                        ' the message.
                        oUsuario.LogOut(_Usr)
                        _stat = 0
                        Session("Rol") = Nothing
                        Session("Cia") = Nothing
                        Session("CiaDesc") = Nothing
                        lblErrorRa.Text = "El usuario es de aplicación administrativo, consulte a su administrador."
                        _stat = 0
                    End If
                Else
                    _stat = 0
                    ' When the license control fails, idestadousuario is set to 1 for this user;
                    ' quotes in the name are doubled so it fits inside the SQL literal.
                    oDB.EjecutaQuery("update usuario set idestadousuario = 1 where idusuario = '" & Replace(_Usr, "'", "''") & "'")
                    lblErrorRa.Text = oLic.LicenciasError
                End If
            ElseIf _stat <> 2 Then
                If _stat = -1 Then
                    lblErrorRa.Text = "El password expiro, consulte a su administrador."
                ElseIf _stat = 0 Then
                    lblErrorRa.Text = oUsuario.ErrorStr
                End If
                _stat = 0
            End If
            If _stat <> 0 Then
                FormsAuthentication.RedirectFromLoginPage(_Usr, False)
            End If
        Catch ex As Exception
            ' An unexpected exception only shows its message; no logout or session cleanup happens
            ' here.
            lblErrorRa.Text = ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Runs the designer's empty initialization routine when the page is created.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ' The three license checks are combined with a non-short-circuit And, so all of them run;
        ' if any fails both forms are disabled and the page stops before signing anyone out.
        If (Licencia_Class.validaOriginal() And Licencia_Class.licCompleta() And Licencia_Class.licVigente()) = False Then
            cmdAceptar.Disabled = True
            txtUser.Enabled = False
            txtPassword.Enabled = False
            lblMsg.Text = "Error en el licenciamiento del producto [LORSANIX] - Verifique su licencia -"
            lblMsg.Visible = True

            txtUsrRa.Enabled = False
            txtPwdRa.Enabled = False
            cmdAceptarRA.Disabled = True
            lblErrorRa.Text = "Error en el licenciamiento del producto [LORSANIX] - Verifique su licencia -"
            lblErrorRa.Visible = True
            Exit Sub
        End If

        Try
            ' Runs on every request, postbacks included, so the forms-authentication ticket is
            ' dropped before either button handler runs and only a completed login sets a new one.
            ' User.Identity is read as the request arrived and is used to close that user's login;
            ' any error is ignored.
            FormsAuthentication.SignOut()
            If User.Identity.Name <> Nothing Then
                Dim oUsuario As Usuario_Class = New Usuario_Class
                oUsuario.LogOut(User.Identity.Name)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles both steps of the main form; both dropdowns hidden means the first step, where the
    ''' credentials are checked.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim oLic As New Licencia_Class
        Dim oDB As New DBNew_Class

        Try
            ' The user name is upper-cased before login, and this same text is used for the
            ' redirect and the session record.
            txtUser.Text = UCase(txtUser.Text)
            If ddlCompania.Visible = False And ddlPerfil.Visible = False Then
                Select Case LogIn(txtUser.Text, txtPassword.Text, txtNewPassword1.Text)
                    Case estatusLogIn.okPassword
                        If oLic.controlLicencias() = True Then

                            ' A missing company or role means LogIn filled a dropdown; the
                            ' password box is hidden and the user name locked so the next click
                            ' only submits the choices.
                            If (Session("Cia") = Nothing Or Session("Rol") = Nothing) Then
                                txtUser.Enabled = False
                                txtPassword.Visible = False
                                lblPassword.Visible = True
                                If Session("Cia") = Nothing Then
                                    lblCompania.Text = "COMPAÑIA:"
                                End If
                                If Session("Rol") = Nothing Then
                                    lblPerfil.Text = "PERFIL:"
                                End If

                            Else
                                FormsAuthentication.RedirectFromLoginPage(txtUser.Text, False)
                            End If
                            ' The session row is recorded on the first step whether or not the
                            ' redirect happens yet, so the second step does not record it again.
                            InsertaSesion(txtUser.Text)
                        Else
                            ' Same license-failure handling as ra_LogIn, with the error shown in
                            ' both message labels.
                            oDB.EjecutaQuery("update usuario set idestadousuario = 1 where idusuario = '" & Replace(txtUser.Text, "'", "''") & "'")
                            lblMsg.Text = oLic.LicenciasError
                            lblMsg2.Text = oLic.LicenciasError
                            lblMsg.Visible = True
                            lblMsg2.Visible = True
                            Exit Sub
                        End If
                    ' Shows the new-password and confirmation fields; the next click passes
                    ' txtNewPassword1 to LogIn as the new password.
                    Case estatusLogIn.cambioPassword
                        lblMsg.Visible = True
                        lblMsg2.Visible = True
                        txtUser.Enabled = False
                        txtPassword.Visible = True
                        lblPassword.Visible = False
                        lblNewPassword1.Text = "New Password"
                        lblNewPassword2.Text = "Confirmación"
                        txtNewPassword1.Visible = True
                        txtNewPassword2.Visible = True
                    ' Resets the form to its initial state after a successful change so the user
                    ' signs in with the new password.
                    Case estatusLogIn.resumePassword
                        lblMsg.Visible = False
                        lblMsg2.Visible = False
                        txtUser.Text = Nothing
                        txtUser.Enabled = True
                        txtPassword.Text = Nothing
                        txtPassword.Visible = True
                        lblPassword.Visible = False
                        lblNewPassword1.Text = Nothing
                        lblNewPassword2.Text = Nothing
                        txtNewPassword1.Text = Nothing
                        txtNewPassword1.Visible = False
                        txtNewPassword2.Text = Nothing
                        txtNewPassword2.Visible = False
                    Case estatusLogIn.errorPassword
                        lblMsg.Visible = True
                        lblMsg2.Visible = True
                    Case estatusLogIn.errorEnUser
                        lblMsg.Visible = True
                        lblMsg2.Visible = True
                End Select
            Else
                ' Second step: only the values still missing are taken from the dropdowns, so a
                ' company or role set automatically by LogIn is kept. Ids are converted to Long; a
                ' non-numeric value throws into the Catch.
                If (Session("Cia") = Nothing) Then
                    Session("Cia") = CType(ddlCompania.Items(ddlCompania.SelectedIndex).Value, Long)
                    Session("CiaDesc") = CType(ddlCompania.Items(ddlCompania.SelectedIndex).Text, String)
                End If
                If (Session("Rol") = Nothing) Then
                    Session("Rol") = CType(ddlPerfil.Items(ddlPerfil.SelectedIndex).Value, Long)
                    Session("RolDesc") = CType(ddlPerfil.Items(ddlPerfil.SelectedIndex).Text, String)
                End If

                FormsAuthentication.RedirectFromLoginPage(txtUser.Text, False)
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            lblMsg.Visible = True
        Finally
            oDB = Nothing
            oLic = Nothing
        End Try
    End Sub
    Private Sub cmdAceptarRA_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarRA.ServerClick
        ' Upper-cases the user name as the main form does before calling ra_LogIn.
        ra_LogIn(UCase(txtUsrRa.Text), txtPwdRa.Text)
    End Sub
    ''' <summary>
    ''' Shared, so it relies on HttpContext.Current instead of page members. The argument is only
    ''' read, and IDSesion and IDUsuario are stored only when IniciaSesion reports no error.
    ''' </summary>
    Friend Shared Sub InsertaSesion(ByRef usuario As String)
        Dim oSesion As Sesion_Class = New Sesion_Class
        Dim oDB As New DBNew_Class

        oSesion.IDUsuario = usuario
        ' REMOTE_ADDR is the address of the connecting client as seen by the server.
        oSesion.IP = HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")
        oSesion.IDRol = oSesion.RegresaIDRol(usuario)
        oSesion.IniciaSesion()
        If oSesion.err = False Then
            HttpContext.Current.Session("IDSesion") = oSesion.RegresaIDSesion
            ' The stored user id is trimmed of surrounding spaces.
            HttpContext.Current.Session("IDUsuario") = usuario.Trim
        End If
    End Sub
End Class
