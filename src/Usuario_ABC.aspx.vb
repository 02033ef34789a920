' Handles adding, editing, viewing and deleting one user record on an ASP.NET Web Forms page,
' keyed by the IDUsuario query-string value, where "0" means a new user. Page_Load checks
' permissions on every request, then on the first request either loads the existing user into the
' controls or prepares a blank form with a fixed starting state and expiry date. The accept button
' validates the dates, copies the controls into a Usuario_Class and adds or modifies it, checking
' the user licence limit when adding or when the stored state was Inactivo. The record's data
' travels between requests only through the controls and the query string.
Option Strict Off
Option Explicit On

Public Class Usuario_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtNombre As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCorreoElectronico As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtApellidoPaterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstado As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCURP As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtApellidoMaterno As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaNacimiento As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtRFC As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaCaducidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFechaCaducidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaNacimiento As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ddlSexo As System.Web.UI.WebControls.DropDownList
    Protected WithEvents cmdEstado As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdTipo As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the state as loaded from the database by AsignaControles, while txtIDEstadoUsuario
    ''' holds the value to be saved; Actualiza reads this one to decide whether the licence limit
    ''' must be checked.
    ''' </summary>
    Protected WithEvents txtIDEdoUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkUsuarioBodegaCompania As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' NoConectado is the state every new user starts in (InicializaForma), and Inactivo marks a
    ''' stored user whose modification goes through the licence check in ValidaModificar.
    ''' </summary>
    Private Enum EstadoUsuario
        NoConectado = 1
        Inactivo = 4
    End Enum

    ''' <summary>
    ''' Deletes the user named in the query string, not the one shown in txtIDUsuario. On success
    ''' the page redirects to the user list, so the message shown just before it comes from the same
    ''' response that is being redirected.
    ''' </summary>
    Private Sub Elimina()
        Dim Usuario As New Usuario_Class

        Usuario.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
        Usuario.Elimina()
        If Usuario.Err Then
            Common_Class.DisplayError(Me, Usuario.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/Usuario.aspx")
        End If
        Usuario = Nothing

    End Sub

    ''' <summary>
    ''' Stores, under the logged-in user's name, a start URL for the user-warehouse-company page
    ''' with all three IDs set to zero.
    ''' </summary>
    Private Sub EscribeValores()
        Dim objVariablesPC As New VariablesPC_Class

        objVariablesPC.Escribe(Me.lblUsuario.Text, "/LORSANIX/Catalogos/UsuarioBodegaCompania_ABC.aspx.Url", "/LORSANIX/Catalogos/UsuarioBodegaCompania_ABC.aspx?IDUsuario=0&IDBodega=0&IDCompania=0")
        If objVariablesPC.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so another user can be entered; the sex list goes
    ''' back to its first item rather than to an empty value.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDUsuario.Text = Nothing
        Me.txtIDEstadoUsuario.Text = Nothing
        Me.txtNombreEstado.Text = Nothing
        Me.txtIDTipoUsuario.Text = Nothing
        Me.txtNombreTipo.Text = Nothing
        Me.txtFechaCaducidad.Text = Nothing
        Me.txtNombre.Text = Nothing
        Me.txtApellidoPaterno.Text = Nothing
        Me.txtApellidoMaterno.Text = Nothing
        Me.ddlSexo.SelectedIndex = 0
        Me.txtFechaNacimiento.Text = Nothing
        Me.txtRFC.Text = Nothing
        Me.txtCURP.Text = Nothing
        Me.txtCorreoElectronico.Text = Nothing
        Me.txtObservacion.Text = Nothing
    End Sub

    Private Sub AsignaPropiedades(ByVal _Usuario As Usuario_Class)
        ' CInt throws if the state or type box is empty or not numeric, so both must be filled
        ' before saving.
        _Usuario.IDEstadoUsuario = CInt(Me.txtIDEstadoUsuario.Text)
        _Usuario.IDTipoUsuario = CInt(Me.txtIDTipoUsuario.Text)
        _Usuario.FechaCaducidad = ConvierteFecha(Trim(Me.txtFechaCaducidad.Text))
        ' Name, RFC, e-mail and observation are passed through BuscaEliminaCadena with an
        ' apostrophe argument; the surnames and CURP are only trimmed.
        _Usuario.Nombre = BuscaEliminaCadena("'", Me.txtNombre.Text.Trim)
        _Usuario.ApellidoPaterno = Trim(Me.txtApellidoPaterno.Text)
        _Usuario.ApellidoMaterno = Trim(Me.txtApellidoMaterno.Text)
        _Usuario.Sexo = Trim(Me.ddlSexo.SelectedValue)
        ' In VB an empty Text compares equal to Nothing, so a blank birth date leaves
        ' FechaNacimiento at whatever value Usuario_Class starts with.
        If Me.txtFechaNacimiento.Text <> Nothing Then
            _Usuario.FechaNacimiento = ConvierteFecha(Trim(Me.txtFechaNacimiento.Text))
        End If
        _Usuario.RFC = BuscaEliminaCadena("'", Me.txtRFC.Text.Trim)
        _Usuario.CURP = Trim(Me.txtCURP.Text)
        _Usuario.CorreoElectronico = BuscaEliminaCadena("'", Me.txtCorreoElectronico.Text.Trim)
        If Me.txtObservacion.Text.Trim <> Nothing Then
            ' Mid keeps at most the first 200 characters, so a 250-character note is saved as its
            ' first 200 and a shorter one is unchanged.
            _Usuario.Observacion = Mid(BuscaEliminaCadena("'", Me.txtObservacion.Text.Trim), 1, 200)
        End If
    End Sub

    ''' <summary>
    ''' Used when an Inactivo user is modified. The current active count plus one must not exceed
    ''' licUsuarios: with a licence of 10, nine active users give 10 and the change proceeds, ten
    ''' give 11 and an error is shown. Errors from Modifica are left on _Usuario for Actualiza to
    ''' report.
    ''' </summary>
    Private Sub ValidaModificar(ByVal _Usuario As Usuario_Class)
        Dim nCuenta As Integer
        Dim nLic As Integer

        nLic = Licencia_Class.licUsuarios
        nCuenta = _Usuario.CuentaPorCondicion(Usuario_Class.OpcionCuenta.CuentaActivo) + 1
        If _Usuario.Err Then
            Common_Class.DisplayError(Me, _Usuario.ErrorStr)
        Else
            If nCuenta <= nLic Then
                _Usuario.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
                _Usuario.Password = _Usuario.Password
                _Usuario.Modifica()
            Else
                Common_Class.DisplayError(Me, "La licencia con la que se cuenta solo permite un numero maximo de usuarios igual a " + nLic.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same licence rule as ValidaModificar, but the new ID comes from the text box and the initial
    ''' password is set equal to that ID.
    ''' </summary>
    Private Sub ValidaAgregar(ByVal _Usuario As Usuario_Class)
        Dim nCuenta As Integer
        Dim nLic As Integer

        nLic = Licencia_Class.licUsuarios
        nCuenta = _Usuario.CuentaPorCondicion(Usuario_Class.OpcionCuenta.CuentaActivo) + 1
        If _Usuario.Err Then
            Common_Class.DisplayError(Me, _Usuario.ErrorStr)
        Else
            If nCuenta <= nLic Then
                _Usuario.IDUsuario = Trim(Me.txtIDUsuario.Text)
                _Usuario.Password = _Usuario.IDUsuario
                _Usuario.Agrega()
            Else
                Common_Class.DisplayError(Me, "La licencia con la que se cuenta solo permite un numero maximo de usuarios igual a " + nLic.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the user from the controls, then chooses the operation: query-string ID "0" adds, any
    ''' other ID modifies. Only a user whose stored state is Inactivo goes through the licence count
    ''' before modifying.
    ''' </summary>
    Private Sub Actualiza()
        Dim Usuario As New Usuario_Class

        AsignaPropiedades(Usuario)
        If Request.QueryString.Get("IDUsuario") = "0" Then
            ValidaAgregar(Usuario)
        Else
            If CInt(Me.txtIDEdoUsuario.Text) <> EstadoUsuario.Inactivo Then
                Usuario.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
                Usuario.Password = Usuario.Password
                Usuario.Modifica()
            Else
                ValidaModificar(Usuario)
            End If
        End If
        ' Err here covers a failed count as well as a failed Agrega or Modifica, since both
        ' validation routines work on this same object.
        If Usuario.Err Then
            Common_Class.DisplayError(Me, Usuario.ErrorStr)
        Else
            If Me.Request.QueryString.Get("IDUsuario") = "0" Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                ' After an add the page stays open; Inicializa clears the fields and
                ' InicializaForma puts back the starting state and today's expiry date.
                Inicializa()
                InicializaForma()
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                Response.Redirect("/LORSANIX/Catalogos/Usuario.aspx")
            End If
        End If
        Usuario = Nothing
    End Sub

    ''' <summary>
    ''' Copies a loaded user into the controls; ConvierteFecha is used here to turn dates into text,
    ''' while elsewhere it turns text into dates.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Usuario As Usuario_Class)
        Dim dFecha As Date = Nothing

        Me.txtIDUsuario.Text = _Usuario.IDUsuario
        ' These integer-to-Text assignments rely on Option Strict Off for the implicit conversion.
        Me.txtIDEstadoUsuario.Text = _Usuario.IDEstadoUsuario
        Me.txtIDEdoUsuario.Text = _Usuario.IDEstadoUsuario
        Me.txtNombreEstado.Text = _Usuario.NombreEstado
        Me.txtIDTipoUsuario.Text = _Usuario.IDTipoUsuario
        Me.txtNombreTipo.Text = _Usuario.NombreTipo
        Me.txtNombre.Text = _Usuario.Nombre
        Me.txtFechaCaducidad.Text = ConvierteFecha(_Usuario.FechaCaducidad)
        Me.txtApellidoPaterno.Text = _Usuario.ApellidoPaterno
        Me.txtApellidoMaterno.Text = _Usuario.ApellidoMaterno
        Me.ddlSexo.SelectedIndex = Common_Class.BuscaEnCombo(Me.ddlSexo, _Usuario.Sexo)
        ' dFecha holds the default Date, so a birth date never set shows as an empty box rather
        ' than that minimum date.
        Me.txtFechaNacimiento.Text = IIf(CDate(Trim(_Usuario.FechaNacimiento)) = dFecha, Nothing, ConvierteFecha(_Usuario.FechaNacimiento))
        Me.txtRFC.Text = _Usuario.RFC
        Me.txtCURP.Text = _Usuario.CURP
        Me.txtCorreoElectronico.Text = _Usuario.CorreoElectronico
        Me.txtObservacion.Text = _Usuario.Observacion
    End Sub

    ''' <summary>
    ''' Loads the existing user named in the query string through SeleccionaProceso and, only on
    ''' success, fills the controls.
    ''' </summary>
    Private Sub refreshCampos()
        Dim Usuario As New Usuario_Class

        Usuario.IDUsuario = Trim(Request.QueryString.Get("IDUsuario"))
        Usuario.SeleccionaProceso()
        If Usuario.Err Then
            Common_Class.DisplayError(Me, Usuario.ErrorStr)
        Else
            AsignaControles(Usuario)
        End If
        Usuario = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the state fields for a new user: the state is fixed to NoConectado, its name is
    ''' read through EntidadC_Class, and the state and expiry fields are locked with their picker
    ''' buttons hidden. The expiry defaults to now, which passes the not-before-today check in
    ''' cmdAceptar_ServerClick.
    ''' </summary>
    Private Sub InicializaForma()
        Dim objEstadoUsuario As New EntidadC_Class(EntidadC_Class.Entidad.EstadoUsuario)

        Me.txtIDEstadoUsuario.Text = EstadoUsuario.NoConectado
        objEstadoUsuario.ID = CInt(Me.txtIDEstadoUsuario.Text)
        objEstadoUsuario.SeleccionaProceso(False)
        If objEstadoUsuario.Err Then
            Common_Class.DisplayError(Me, objEstadoUsuario.ErrorStr)
        Else
            Me.txtNombreEstado.Text = objEstadoUsuario.Nombre
            Me.txtIDEstadoUsuario.ReadOnly = True
            Me.cmdEstado.Visible = False
            Me.txtFechaCaducidad.Text = ConvierteFecha(Date.Now)
            Me.txtFechaCaducidad.ReadOnly = True
            Me.cmdFechaCaducidad.Visible = False
        End If
        objEstadoUsuario = Nothing
    End Sub

    Private Sub refreshCampos(ByVal bAlta As Boolean)
        ' Se invoca esta rutina cuando es un alta.
        InicializaForma()
        ' IniciaIrURL receives the logged-in user's name, the current page path and this check
        ' box.
        Me.chkUsuarioBodegaCompania.Enabled = True ' Por que es un alta, permite asignar las Bodegas y Companias para el Usuario
        Common_Class.IniciaIrURL(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkUsuarioBodegaCompania)
    End Sub

    ''' <summary>
    ''' Puts the page in read-only viewing mode: both action buttons are hidden and every editable
    ''' field and picker is locked.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        Me.cmdAceptar.Visible = False
        Me.cmdBorrar.Visible = False
        Me.txtIDEstadoUsuario.ReadOnly = True
        Me.cmdEstado.Visible = False
        Me.txtIDTipoUsuario.ReadOnly = True
        Me.cmdTipo.Visible = False
        Me.txtFechaCaducidad.ReadOnly = True
        Me.cmdFechaCaducidad.Visible = False
        Me.txtNombre.ReadOnly = True
        Me.txtApellidoPaterno.ReadOnly = True
        Me.txtApellidoMaterno.ReadOnly = True
        Me.ddlSexo.enabled = False
        Me.txtFechaNacimiento.ReadOnly = True
        Me.cmdFechaNacimiento.Visible = False
        Me.txtRFC.ReadOnly = True
        Me.txtCURP.ReadOnly = True
        Me.txtCorreoElectronico.ReadOnly = True
        Me.txtObservacion.ReadOnly = True
    End Sub

    ''' <summary>
    ''' For an existing user the ID box is locked, because saving and deleting take the ID from the
    ''' query string. Detalle=SI further turns the page into a read-only view.
    ''' </summary>
    Private Sub InhabilitaModifica()
        Me.cmdBorrar.Disabled = False
        Me.txtIDUsuario.ReadOnly = True
        If Me.Request.QueryString.GET("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any other work in Page_Load. Valida with 1, 6, 5 decides
    ''' whether the page may be opened at all; the same call with a fourth argument of 4, 2 or 3
    ''' decides whether the modify button, the add button or the delete button is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        If Me.IsPostBack() Then
            seguridad.EliminaCookie(Page)
        End If
        ' Si no tiene permisos para accesar a esta opción, enviar a pagina de acceso invalido.
        If Not seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Determina si el usuario tiene permiso para ver el botón de agregar o modificar
            If Me.Request.QueryString.GET("IDUsuario") <> "0" Then

                Me.cmdAceptar.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 5, 4)
            Else
                Me.cmdAceptar.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 5, 2)
            End If
            ' Determina si el usuario tiene permiso para ver el botón de borrar
            Me.cmdBorrar.Visible = seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 6, 5, 3)
        End If
        seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Not IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Common_Class.LlenaComboSexo(Me.ddlSexo)
            ' A missing IDUsuario compares as an empty string here, so it also takes the
            ' existing-user branch.
            If Me.Request.QueryString.Get("IDUsuario") <> "0" Then
                Me.cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                ' Persona ya existe
                refreshCampos()
            Else ' Alta de Usuario
                refreshCampos(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The birth date is optional and validated only when typed. The expiry date must be valid and
    ''' not earlier than today; an expiry equal to today passes because Date.Today has no time part.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim dtFechaHoy As Date = Date.Today
        Dim bRes As Boolean = True

        If Me.txtFechaNacimiento.Text <> Nothing Then
            bRes = ValidaFecha(Me.txtFechaNacimiento.Text.Trim) ' Fecha es de Nacimiento
        End If
        If bRes Then
            If ValidaFecha(Me.txtFechaCaducidad.Text.Trim) Then
                If ConvierteFecha(Me.txtFechaCaducidad.Text.Trim) >= dtFechaHoy Then
                    Actualiza()
                Else
                    Common_Class.DisplayError(Me, "La fecha de caducidad debe ser mayor o igual a la fecha de hoy")
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecto")
            End If
        Else
            Common_Class.DisplayError(Me, "El formato de la fecha de nacimiento es incorrecto")
        End If
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' Records, for the logged-in user and this page's path, whether the check box is now checked.
    ''' </summary>
    Private Sub chkUsuarioBodegaCompania_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsuarioBodegaCompania.CheckedChanged
        Common_Class.EscribeIrURL(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, Me.chkUsuarioBodegaCompania.Checked)
    End Sub

End Class
