' Drives a two-step handheld scanning flow: the user scans a master shipping label, then a
' location, and the location is written onto the matching CargaEmbarque rows. Progress is kept per
' user through VariablesRF_Class under the keys "URL", "FormaActual" and "EtiquetaMaestra". Each
' button handler first calls _ValidaForma to confirm that the stored URL is this page and that the
' stored form is the one the button belongs to. Page_Load checks permissions and the user's
' warehouse, then restores the stored step. Failures show frmError, whose button resumes the
' stored step.
Imports System.Web.UI.MobileControls
Imports System.Web.Security

Public Class ra_UbicaEtiquetaMaestra
    Inherits System.Web.UI.MobileControls.MobilePage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()

        ' Setup runs only on the first request; on postbacks the handlers choose ActiveForm, and
        ' styling below still runs on every request.
        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                'Si existe variable asignada me reubica en la página que debe
                _objVar_Class.SeleccionaProceso(User.Identity.Name, "URL")
                ' VB treats an empty string as equal to Nothing, so an empty stored URL counts as
                ' no URL. And does not short-circuit, so both conditions are always evaluated.
                If Not _objVar_Class.Err And _objVar_Class.Valor <> Nothing Then
                    If _objVar_Class.Valor <> "/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx" Then
                        RedirectToMobilePage(_objVar_Class.Valor)
                    End If
                End If

                ' _ValidaForma and _errorResume compare against this exact string, so it must
                ' match theirs character for character.
                _objVar_Class.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx")

                ' Forms are restored only when the user maps to exactly one warehouse and a role
                ' can be resolved.
                If _usuarioBodega() Then
                    ' A stored FormaActual is replayed through errorResume. A value outside its
                    ' three cases leaves the form unchanged.
                    _objVar_Class.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    If Not _objVar_Class.Err Then
                        'activo la pantalla que me pide el sistema
                        _ActivaPantalla(_objVar_Class.Valor)
                        errorResume()
                    Else
                        ' With no stored form, the process starts fresh at the label step.
                        _objVar_Class.Escribe(User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")

                        ActiveForm = frmSelEtiquetaMaestra
                    End If
                Else
                    ' Storing "Menu" makes a later resume from the error form call _goBack and
                    ' leave the page.
                    _objVar_Class.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                End If
            Else
                ' The no-access form's button later sends the user to the menu or to the timeout
                ' page, depending on Session("Rol").
                ActiveForm = frmNoAcceso
            End If
        End If



        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Label step. When the label exists and has the accepted state, the destination name is shown
    ''' on the location panel, the label is stored and FormaActual advances, so only the location
    ''' buttons pass _ValidaForma afterwards.
    ''' </summary>
    Public Sub cmdAceptaEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetaMaestra As TextBox = panelSelEtiquetaMaestra.Content.FindControl("txtEtiquetaMaestra")
        Dim lblNombreDestino As Label = panelSelUbicacion.Content.FindControl("lblNombreDestino")
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()
        Dim _Destino As String = Nothing

        If _ValidaForma("frmSelEtiquetaMaestra") Then
            If _ValidaEtiquetasMaestra(txtEtiquetaMaestra.Text, _Destino) Then
                lblNombreDestino.Text = _Destino
                ' The lookup used the raw text with quotes doubled, but the stored value has
                ' quotes removed and is trimmed. For example, "AB'C" is queried as 'AB''C' but
                ' stored as "ABC".
                _objVar_Class.Escribe(User.Identity.Name, "EtiquetaMaestra", txtEtiquetaMaestra.Text.Replace("'", "").Trim())
                _objVar_Class.Escribe(User.Identity.Name, "FormaActual", "frmSelUbicacion")
                ActiveForm = frmSelUbicacion
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        ' The textbox is cleared on every outcome, so the next scan starts empty.
        txtEtiquetaMaestra.Text = Nothing
        _objVar_Class = Nothing
    End Sub

    Public Sub cmdCancelaEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Cancel is accepted only at the label step. _goBack wipes all of the user's variables and
        ' leaves the page.
        If _ValidaForma("frmSelEtiquetaMaestra") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Looks up the label joined to its destination and checks only the first row. Only
    ''' IDEstadoCarga 1 is accepted. _NombreDestino is set only on success. On failure the message
    ''' goes to lblErrorMsg for frmError.
    ''' </summary>
    Private Function _ValidaEtiquetasMaestra(ByRef _EtiquetaMaestra As String, ByRef _NombreDestino As String) As Boolean
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _objDB As DBNew_Class = New DBNew_Class()
        Dim _ds As DataSet
        Dim _flgQuery As Boolean = False
        Dim _Qry As String

        _Qry = "  SELECT CE.IDEstadoCarga,D.Nombre NombreDestino"
        _Qry += " FROM CargaEmbarque CE"
        _Qry += "    INNER JOIN Destino D ON D.IDDestino=CE.IDDestino "
        _Qry += " WHERE CE.EtiquetaMaestra='" + Replace(_EtiquetaMaestra, "'", "''") + "';"

        _ds = _objDB.ObtienConsulta(_Qry)

        ' A result with no table and a result with no rows give the same message.
        If _ds.Tables.Count > 0 Then
            If _ds.Tables(0).Rows.Count > 0 Then
                'validar que no se encuentre cargada
                If CInt(_ds.Tables(0).Rows(0).Item("IDEstadoCarga")) = 1 Then
                    _NombreDestino = CStr(_ds.Tables(0).Rows(0).Item("NombreDestino"))

                    _flgQuery = True
                Else
                    msgerr.Text = "La etiqueta ya fue cargada"
                End If
            Else
                msgerr.Text = "La etiqueta maestra no existe"
            End If
        Else
            msgerr.Text = "La etiqueta maestra no existe"
        End If

        Return _flgQuery
    End Function

    ''' <summary>
    ''' Location step. It reads back the label stored by the label step. On success it deletes that
    ''' variable and returns to the label form for the next scan. On failure FormaActual stays
    ''' frmSelUbicacion, so resuming returns here with the label still stored.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDUbicacion As TextBox = panelSelUbicacion.Content.FindControl("txtIDUbicacion")
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()


        If _ValidaForma("frmSelUbicacion") Then
            If _ValidaUbicacion(_objVar_Class.ObtieneValor(User.Identity.Name, "EtiquetaMaestra"), txtIDUbicacion.Text) Then
                ' Elimina takes its user and variable name from these properties, so both must be
                ' set before the call.
                _objVar_Class.IDUsuario = User.Identity.Name
                _objVar_Class.NombreVariable = "EtiquetaMaestra"
                _objVar_Class.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                _objVar_Class.Escribe(User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")
                ActiveForm = frmSelEtiquetaMaestra
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If


        txtIDUbicacion.Text = Nothing
        _objVar_Class = Nothing
    End Sub

    ''' <summary>
    ''' Drops the stored label and returns to the label step without touching the database.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()

        If _ValidaForma("frmSelUbicacion") Then
            _objVar_Class.IDUsuario = User.Identity.Name
            _objVar_Class.NombreVariable = "EtiquetaMaestra"
            _objVar_Class.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

            _objVar_Class.Escribe(User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")
            ActiveForm = frmSelEtiquetaMaestra
        Else
            ActiveForm = frmError
        End If

        _objVar_Class = Nothing
    End Sub

    ''' <summary>
    ''' Checks that the location exists and has usage 7, then assigns it to every CargaEmbarque row
    ''' carrying the label. Success is reported once EjecutaQuery returns.
    ''' </summary>
    Private Function _ValidaUbicacion(ByRef _EtiquetaMaestra As String, ByRef _IDUbicacion As String) As Boolean
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _objDB As DBNew_Class = New DBNew_Class()
        Dim _ds As DataSet
        Dim _flgQuery As Boolean = False
        Dim _Qry As String
        Dim _NumUbicacion As Long

        _Qry = "  SELECT IDUbicacion, IDUsoUbicacion"
        _Qry += " FROM Ubicacion "
        _Qry += " WHERE IDUbicacion='" + Replace(_IDUbicacion, "'", "''") + "';"

        ' The lookup runs before the numeric check. For non-numeric input its result is simply
        ' ignored.
        _ds = _objDB.ObtienConsulta(_Qry)

        ' Integer style with the invariant culture allows surrounding spaces and a sign. " 15 "
        ' parses to 15, while "1.5" or "A3" gives the numeric error.
        If Long.TryParse(_IDUbicacion.Trim, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, _NumUbicacion) Then
            If _ds.Tables.Count > 0 Then
                If _ds.Tables(0).Rows.Count > 0 Then

                    'Validar que la ubicacion sea de carga IDUsoUbicacion=7
                    If CLng(_ds.Tables(0).Rows(0).Item("IDUsoUbicacion")) = 7 Then
                        'GUARDAR
                        _Qry = "UPDATE CargaEmbarque SET IDUbicacion=" + _NumUbicacion.ToString(System.Globalization.CultureInfo.InvariantCulture) + " WHERE EtiquetaMaestra='" + Replace(_EtiquetaMaestra, "'", "''") + "'"
                        _objDB.EjecutaQuery(_Qry)

                        _flgQuery = True
                    Else
                        msgerr.Text = "El IDUsoUbicacion de la ubicacion seleccionada, no corresponde para este modulo"
                    End If
                Else
                    msgerr.Text = "La ubicacion no existe"
                End If
            Else
                msgerr.Text = "La ubicacion no existe"
            End If
        Else
            msgerr.Text = "La ubicacion debe ser numerica"
        End If

        _objDB = Nothing

        Return _flgQuery
    End Function

    ''' <summary>
    ''' Records the result as PermisoModulo "SI" or "NO" for the user. Page_Load passes True, so
    ''' only the short message is shown on that path.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _objSeg As New Seguridad_Class
        Dim msgerr As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()
        Dim _flgQuery As Boolean = False


        ' The fixed numeric arguments are passed through to Seguridad_Class unchanged, together
        ' with the session role.
        If Not _objSeg.Valida(User.Identity.Name, Session("Rol"), 1, 8, 26, 5) Then
            msgerr.Text = "No se tiene permiso para accesar a este modulo. "

            If Not InicioProceso Then
                msgerr.Text += " Verifique los permisos con el administrador del sistema para el rol "
                msgerr.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                msgerr.Text += " porque se quedo el proceso del modulo sin terminar"
            End If

            _objVar_Class.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            _objVar_Class.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _flgQuery = True
        End If

        _objVar_Class = Nothing

        Return _flgQuery
    End Function

    ''' <summary>
    ''' Maps a stored form name to a form. "Menu" leaves the page, and unknown names leave
    ''' ActiveForm as it was. Unlike errorResume, it also accepts "frmError".
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma

            Case "frmSelEtiquetaMaestra"
                ActiveForm = frmSelEtiquetaMaestra

            Case "frmSelUbicacion"
                ActiveForm = frmSelUbicacion

            Case "Menu"
                _goBack()

            Case "frmError"
                ActiveForm = frmError

        End Select
    End Sub

    ''' <summary>
    ''' PorUsuario deletes every stored variable of the user, including URL and FormaActual, so the
    ''' next visit starts a new process.
    ''' </summary>
    Private Sub _goBack()
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class

        _objVar_Class.IDUsuario = User.Identity.Name
        _objVar_Class.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    ''' <summary>
    ''' Returns True only when exactly one warehouse is found and a role is available. It stores
    ''' IDBodega and keeps Session("Rol") and the stored IDRol in step.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _Usr As String = User.Identity.Name
        Dim _IDBodega As Long = Nothing
        Dim _flgQuery As Boolean = True
        Dim _objUsrBod As New UsuarioBodegaCompania_Class
        Dim _ds As DataSet
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class

        ' The label is cleared first, so a success leaves no stale message.
        msgerr.Text = Nothing

        _objUsrBod.IDUsuario = _Usr
        _ds = _objUsrBod.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not _objUsrBod.Err Then
            ' Tables(0) is read only after Err is false. Any row count other than one, including
            ' zero, takes the else branch.
            If _ds.Tables(0).Rows.Count = 1 Then
                _IDBodega = CLng(_ds.Tables(0).Rows(0).Item("IDBodega"))

                _objVar_Class.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString())

                ' After a lost session the role is restored from the stored IDRol. Otherwise the
                ' session role is saved for later recovery. A non-numeric stored value makes CLng
                ' throw.
                If Session("Rol") = Nothing Then
                    _objVar_Class.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _objVar_Class.Err Then
                        Session("Rol") = CLng(_objVar_Class.Valor)
                    Else
                        _flgQuery = False
                    End If
                Else
                    _objVar_Class.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString())
                End If

                If Not _flgQuery Then
                    msgerr.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _flgQuery = False
                'No se encontro la bodega debido a un error en la configuracion del usario
                msgerr.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _flgQuery = False
            msgerr.Text = _objUsrBod.ErrorStr
        End If

        _objUsrBod = Nothing
        _objVar_Class = Nothing

        ' The dataset is disposed only when Selecciona returned one.
        If Not _ds Is Nothing Then
            _ds.Dispose()
            _ds = Nothing
        End If

        Return _flgQuery
    End Function

    ''' <summary>
    ''' Guards against browser navigation. Both the stored URL and the stored FormaActual must
    ''' match, otherwise the caller shows frmError with this message.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class()
        Dim msgerr As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _flgRegresa As Boolean

        If _objVar_Class.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx" Then

            _objVar_Class.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> _objVar_Class.Valor Then
                msgerr.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _flgRegresa = False
            Else
                _flgRegresa = True
            End If
        Else
            msgerr.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _flgRegresa = False
        End If

        _objVar_Class = Nothing

        Return _flgRegresa
    End Function

    'Salir del error
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Returns to whichever step is stored, or to the stored page if it differs from this one.
        _errorResume()
    End Sub

    'Salir de acceso no autorizado
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A numeric role implies a live session and leads to the menu. A missing role leads to the
        ' timeout page.
        If IsNumeric(Session("Rol")) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If
    End Sub


    ''' <summary>
    ''' If another page is stored as URL, the user is sent there. Otherwise the stored form of this
    ''' page is reactivated.
    ''' </summary>
    Private Sub _errorResume()
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class

        Dim _NewValor As String = _objVar_Class.ObtieneValor(User.Identity.Name, "URL")
        If _NewValor = "/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx" Then
            _objVar_Class.SeleccionaProceso(User.Identity.Name, "FormaActual")

            _ActivaForma(_objVar_Class.Valor)
        Else
            RedirectToMobilePage(_NewValor)
        End If

        _objVar_Class = Nothing

    End Sub
    ''' <summary>
    ''' Called only from Page_Load. It skips the URL check and has no "frmError" case.
    ''' </summary>
    Private Sub errorResume()
        Dim _objVar_Class As VariablesRF_Class = New VariablesRF_Class

        _objVar_Class.SeleccionaProceso(User.Identity.Name, "FormaActual")

        Select Case _objVar_Class.Valor
            Case "frmSelEtiquetaMaestra"
                ActiveForm = frmSelEtiquetaMaestra
            Case "frmSelUbicacion"
                ActiveForm = frmSelUbicacion
            Case "Menu"
                _goBack()
        End Select

    End Sub

    Public Sub _ActivaPantalla(ByVal _pantalla As String)

    End Sub

End Class
