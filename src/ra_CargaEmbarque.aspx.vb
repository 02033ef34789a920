' A mobile page that guides a user through loading master labels onto a shipment for one
' destination. Page_Load checks module permission, records this page as the user's resume URL,
' requires the user to have exactly one warehouse, and reopens the form stored in the per-user
' "FormaActual" variable. After a destination with labels in load state 1 is chosen, the next
' pending label and its location are shown. Each scanned label is checked, set to state 2 with a
' shipment ID, and logged to an interface table, until no pending labels remain. Per-user
' variables kept through VariablesRF_Class (URL, FormaActual, IDDestino, IDBodega, IDRol) carry
' state between requests, and the four destination and label handlers call _ValidaForma before
' doing anything.
Imports System.Web.UI.MobileControls
Imports System.Web.HttpContext
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Partial Class ra_CargaEmbarque

    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Setup runs only on the first request. Its order matters: permission check, then redirect to
    ''' any other stored resume page, then claim the URL, then the warehouse check.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Dim Variables As New VariablesRF_Class()
        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                '**Estas dos instrucciones son para verificar que esta pagina sea la oficial para el resume html de errores, si no,redirecciona a la ultima pagina oficial
                Variables.SeleccionaProceso(User.Identity.Name, "URL")
                ' If the lookup succeeded and the stored URL names a different page, the user is
                ' sent there, so an unfinished process elsewhere is resumed first.
                If (Not Variables.Err And Variables.Valor <> Nothing And Variables.Valor <> "/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx") Then RedirectToMobilePage(Variables.Valor)
                ' _ValidaForma and _errorResume compare against this exact string, so it must
                ' match theirs character for character.
                Variables.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx")
                '**Se verifica que tenga asignado un centro como usuario
                If _usuarioBodega() Then
                    'Recupera variable de pantalla
                    Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    ' A stored form means an earlier session on this page is resumed. Otherwise
                    ' the process starts at destination selection, and that name is stored so
                    ' _ValidaForma accepts its buttons.
                    If Not Variables.Err Then
                        _ActivaPantalla(Variables.Valor)
                        errorResume()
                    Else
                        Variables.Escribe(User.Identity.Name, "FormaActual", "frmSelDestino")
                        ActiveForm = frmSelDestino
                    End If
                Else
                    ' Storing "Menu" makes any later resume of this page go through _goBack, which
                    ' clears the user's variables and returns to the submenu.
                    Variables.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        ' Runs on postbacks too, after ActiveForm has been chosen, so whichever form is shown gets
        ' the RF style.
        AsignaEstiloRF(ActiveForm)
    End Sub
#End Region

    ''' <summary>
    ''' Looks up the typed destination and requires at least one pending label for it. It then shows
    ''' the top label and moves FormaActual to the label form. Every failure lands on frmError with
    ''' a message.
    ''' </summary>
    Public Sub cmdAceptaDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim txtIDDestino As TextBox
        Dim lblNombreDestino As Label
        Dim Variables As New VariablesRF_Class

        Dim Destino As New Destino_Class
        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtIDDestino = CType(PanelSelDestino.Content.FindControl("txtIDDestino"), TextBox)
        ' The destination name label sits on the label-selection panel, so it is filled here for
        ' display on the next screen.
        lblNombreDestino = CType(panelSelEtiquetaMaestra.Content.FindControl("lblNombreDestino"), Label)
        If _ValidaForma("frmSelDestino") Then
            ' Single quotes are stripped from the typed ID before it is used for the lookup.
            Destino.IDDestino = txtIDDestino.Text.Replace("'", "")
            Destino.SeleccionaProceso()
            If Not Destino.Err Then
                ' Only labels in IDEstadoCarga=1 count. For example, a destination with 3 such
                ' labels proceeds, while one whose labels are all in state 2 gives the "no labels"
                ' error.
                If CuentaEtiquetasMaestrasXDestino(Destino.IDDestino) > 0 Then
                    CargaDatosEtiqueta(Destino.IDDestino)
                    lblNombreDestino.Text = Destino.Nombre
                    ' Stored so that cmdAceptaEtiqueta, on a later postback, knows which
                    ' destination is being loaded.
                    Variables.Escribe(User.Identity.Name, "IDDestino", Destino.IDDestino)
                    Variables.Escribe(User.Identity.Name, "FormaActual", "frmSelEtiquetaMaestra")
                    ActiveForm = frmSelEtiquetaMaestra
                Else
                    lblErrorMsg.Text = "No existen etiquetas por cargar"
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = Destino.ErrorStr
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        ' The input box is cleared on every path, success or error.
        txtIDDestino.Text = Nothing
        Variables = Nothing
    End Sub

    Public Sub cmdCancelaDestino_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSelDestino") Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Counts the destination's labels still in load state 1. Any non-numeric first value from the
    ''' query, such as an empty result, is read as 0.
    ''' </summary>
    Function CuentaEtiquetasMaestrasXDestino(ByRef _IDDestino As String) As Long
        Dim DBLocal As New DBNew_Class
        Dim _sConsulta As String
        Dim _sNumero As String
        _sConsulta = "SELECT COUNT(*)FROM CargaEmbarque WHERE IDDestino='" & _TextoSQL(_IDDestino) & "' AND IDEstadoCarga=1;"
        _sNumero = DBLocal.ObtienePrimerDato(_sConsulta)
        If Not IsNumeric(_sNumero) Then _sNumero = "0"
        Return CLng(_sNumero)
    End Function

    ''' <summary>
    ''' Fills the label form with the single pending label to load next, plus its aisle, side and
    ''' X,Y position. Returns True only when such a label was found.
    ''' </summary>
    Function CargaDatosEtiqueta(ByRef _IDDestino As String) As Boolean
        Dim lblEtiquetaMaestra As Label
        Dim lblIDPasillo As Label
        Dim lblIDLado As Label
        Dim lblXY As Label
        Dim _b As Boolean = False
        Dim DBLocal As New DBNew_Class
        Dim _sConsulta As String
        Dim _Ds As DataSet

        lblEtiquetaMaestra = CType(panelSelEtiquetaMaestra.Content.FindControl("lblEtiquetaMaestra"), Label)
        lblIDPasillo = CType(panelSelEtiquetaMaestra.Content.FindControl("lblIDPasillo"), Label)
        lblIDLado = CType(panelSelEtiquetaMaestra.Content.FindControl("lblIDLado"), Label)
        lblXY = CType(panelSelEtiquetaMaestra.Content.FindControl("lblXY"), Label)

        'Creando consulta
        _sConsulta = "  SELECT TOP 1 CE.EtiquetaMaestra,U.IDUbicacion,U.IDPasillo,U.IDLado,U.PosX, U.PosY" & vbCrLf
        _sConsulta = _sConsulta & " FROM CargaEmbarque CE(NOLOCK)" & vbCrLf
        ' The LEFT JOIN keeps labels that have no matching location row. Their U columns come back
        ' null.
        _sConsulta = _sConsulta & "    LEFT JOIN Ubicacion U(NOLOCK)ON CE.IDBodega=U.IDBodega AND CE.IDUbicacion=U.IDUbicacion" & vbCrLf
        _sConsulta = _sConsulta & " WHERE CE.IDDestino='" & _TextoSQL(_IDDestino) & "' AND CE.IDEstadoCarga=1 " & vbCrLf
        ' A null Prioridad sorts as 99. Within the same priority, labels without a location get
        ' tomorrow's date, so they come after located labels timed up to now. For example, a
        ' located label from yesterday is shown before an unlocated one.
        _sConsulta = _sConsulta & " ORDER BY ISNULL(Prioridad,99) ASC,CASE WHEN CE.IDUbicacion IS NULL THEN DATEADD(DAY,1,GETDATE()) ELSE ISNULL(CE.FechaHora,GETDATE()) END ASC" & vbCrLf

        _Ds = DBLocal.ObtienConsulta(_sConsulta)
        If _Ds.Tables.Count > 0 Then
            If _Ds.Tables(0).Rows.Count > 0 Then
                lblEtiquetaMaestra.Text = CType(_Ds.Tables(0).Rows(0).Item("EtiquetaMaestra"), String)
                ' U.IDUbicacion is null either when the label has no location or when the join
                ' found no row. In both cases the location labels are blanked instead of left
                ' showing the previous label's values.
                If Not _Ds.Tables(0).Rows(0).IsNull("IDUbicacion") Then
                    lblIDPasillo.Text = CType(_Ds.Tables(0).Rows(0).Item("IDPasillo"), String)
                    lblIDLado.Text = CType(_Ds.Tables(0).Rows(0).Item("IDLado"), String)
                    ' Shows the position as "PosX, PosY", for example "3, 7".
                    lblXY.Text = CType(_Ds.Tables(0).Rows(0).Item("PosX") & ", " & _Ds.Tables(0).Rows(0).Item("PosY"), String)
                Else
                    lblIDPasillo.Text = Nothing
                    lblIDLado.Text = Nothing
                    lblXY.Text = Nothing
                End If
                _b = True
            End If
        End If
        Return _b
    End Function

    ''' <summary>
    ''' Validates and loads the scanned label for the stored destination. On success it stays on the
    ''' label form and shows the next pending label, or returns to destination selection when none
    ''' are left.
    ''' </summary>
    Public Sub cmdAceptaEtiqueta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim txtEtiquetaMaestra As TextBox
        Dim Variables As New VariablesRF_Class
        Dim _IDDestino As String
        Dim _IDBodega As Long

        lblErrorMsg = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtEtiquetaMaestra = CType(panelSelEtiquetaMaestra.Content.FindControl("txtEtiquetaMaestra"), TextBox)
        If _ValidaForma("frmSelEtiquetaMaestra") Then
            _IDDestino = Variables.ObtieneValor(User.Identity.Name, "IDDestino")
            ' IDBodega was written by _usuarioBodega during Page_Load. CLng fails if that variable
            ' cannot be read as a number.
            _IDBodega = CLng(Variables.ObtieneValor(User.Identity.Name, "IDBodega"))
            If _ValidaEtiquetasMaestra(txtEtiquetaMaestra.Text, _IDDestino) Then
                If _CargaEtiquetaMaestra(txtEtiquetaMaestra.Text, _IDDestino, _IDBodega) Then
                    ' Recounting after the update shows whether this was the destination's last
                    ' pending label.
                    If CuentaEtiquetasMaestrasXDestino(_IDDestino) > 0 Then
                        'Cargar datos de la etiqueta con prioridad
                        CargaDatosEtiqueta(_IDDestino)
                    Else
                        ' FormaActual is reset before the error screen appears, so its OK button
                        ' (_errorResume) reopens destination selection.
                        Variables.Escribe(User.Identity.Name, "FormaActual", "frmSelDestino")
                        lblErrorMsg.Text = "No existen Etiquetas para el destino por cargar"
                        ActiveForm = frmError
                    End If
                Else
                    ' _ValidaEtiquetasMaestra or _CargaEtiquetaMaestra has already put the reason
                    ' in lblErrorMsg. FormaActual is unchanged, so OK returns to the label form.
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        txtEtiquetaMaestra.Text = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Drops only the IDDestino variable and goes back to destination selection. The other per-user
    ''' variables are kept.
    ''' </summary>
    Public Sub cmdCancelaEtiqueta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblNombreDestino As Label
        Dim Variables As New VariablesRF_Class

        lblNombreDestino = CType(panelSelEtiquetaMaestra.Content.FindControl("lblNombreDestino"), Label)
        If _ValidaForma("frmSelEtiquetaMaestra") Then
            Variables.IDUsuario = User.Identity.Name
            Variables.NombreVariable = "IDDestino"
            Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
            Variables.Escribe(User.Identity.Name, "FormaActual", "frmSelDestino")
            ActiveForm = frmSelDestino
        Else
            ActiveForm = frmError
        End If
        lblNombreDestino.Text = Nothing
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Checks, in this order, that the label exists, is still in state 1, and belongs to the chosen
    ''' destination. Each failure writes its own message. Only the first returned row is examined.
    ''' </summary>
    Private Function _ValidaEtiquetasMaestra(ByRef _EtiquetaMaestra As String, ByRef _IDDestino As String) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim DBLocal As New DBNew_Class
        Dim _sConsulta As String
        Dim _b As Boolean = False
        Dim _Ds As DataSet

        _sConsulta = "SELECT IDEstadoCarga,IDDestino FROM CargaEmbarque WHERE EtiquetaMaestra='" & _TextoSQL(_EtiquetaMaestra) & "';"
        _Ds = DBLocal.ObtienConsulta(_sConsulta)
        If _Ds.Tables.Count > 0 Then
            If _Ds.Tables(0).Rows.Count > 0 Then
                If CInt(_Ds.Tables(0).Rows(0).Item("IDEstadoCarga")) = 1 Then
                    ' Compares the stored destination string with the row's IDDestino value, both
                    ' as they stand.
                    If _IDDestino = _Ds.Tables(0).Rows(0).Item("IDDestino") Then
                        _b = True
                    Else
                        lblErrorMsg.Text = "La etiqueta maestra no corresponde al destino seleccionado"
                    End If
                Else
                    lblErrorMsg.Text = "La etiqueta ya fue cargada"
                End If
            Else
                lblErrorMsg.Text = "La etiqueta maestra no existe"
            End If
        Else
            lblErrorMsg.Text = "La etiqueta maestra no existe"
        End If
        Return _b
    End Function

    ''' <summary>
    ''' Marks the label as loaded under the destination's shipment ID. It then records it in the
    ''' interface database, and on failure puts the SQL error text in lblErrorMsg.
    ''' </summary>
    Public Function _CargaEtiquetaMaestra(ByRef _EtiquetaMaestra As String, ByRef _IDDestino As String, ByRef _IDBodega As Long) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim DBLocal As New DBNew_Class
        Dim _sQuery As String
        Dim _b As Boolean = False
        Dim _ID As String
        Dim _sResultado As String

        ' The shipment ID is resolved before the update, so the first label of a destination
        ' creates it and the later ones reuse it.
        _ID = SecuenciaEmbarque(_IDBodega, _IDDestino)
        _sQuery = "  BEGIN TRY" & vbCrLf
        _sQuery = _sQuery & " BEGIN TRAN" & vbCrLf
        ' The update is filtered by warehouse and label only. The destination match was checked
        ' earlier by _ValidaEtiquetasMaestra.
        _sQuery = _sQuery & "    UPDATE CargaEmbarque SET IDEmbarque='" & _TextoSQL(_ID) & "', IDEstadoCarga=2, IDUsuario='" & _TextoSQL(User.Identity.Name) & "', FechaHora=GETDATE() WHERE IDBodega=" & _IDBodega.ToString & " AND EtiquetaMaestra='" & _TextoSQL(_EtiquetaMaestra) & "'"
        ' The batch's first value is 'EXITO' when the update commits, or the SQL error message
        ' from the CATCH block. The caller branches on that single value.
        _sQuery = _sQuery & vbTab & "SELECT 'EXITO'" & vbCrLf
        _sQuery = _sQuery & vbTab & "COMMIT " & vbCrLf
        _sQuery = _sQuery & " END TRY" & vbCrLf
        _sQuery = _sQuery & " BEGIN CATCH " & vbCrLf
        _sQuery = _sQuery & vbTab & "SELECT error_message()" & vbCrLf
        _sQuery = _sQuery & vbTab & "ROLLBACK TRAN" & vbCrLf
        _sQuery = _sQuery & " END CATCH" & vbCrLf
        _sResultado = DBLocal.ObtienePrimerDato(_sQuery)
        If _sResultado = "EXITO" Then
            ' Switching TipoDB sends the following query to the "strConnInterfaz" connection. This
            ' insert runs only after the update reported success, and separately from its
            ' transaction.
            DBLocal.TipoDB = "strConnInterfaz"
            _sQuery = "INSERT INTO DetalleCargaExportacion(IDCarga,EtiquetaMaestra,IDEstadoInterfaz,DateTime)VALUES('" & _TextoSQL(_ID) & "','" & _TextoSQL(_EtiquetaMaestra) & "',1,GETDATE())"
            DBLocal.EjecutaQuery(_sQuery)
            _b = True
        Else
            lblErrorMsg.Text = _sResultado
        End If
        DBLocal = Nothing
        Return _b
    End Function

    'Funcion que obtiene la SecuenciaEmbarque, sino ha sido asignada creara una nueva
    Private Function SecuenciaEmbarque(ByRef _IDBodega As Long, ByRef _IDDestino As String) As String
        ' Reuses the IDEmbarque of any label already in state 2 for this warehouse and
        ' destination. If none exists, it generates a new sequence for the warehouse and the
        ' company in Session("Cia").
        Dim oSecuencia As Secuencia_Class = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
        Dim DBLocal As DBNew_Class = New DBNew_Class()
        Dim _sDato As String

        _sDato = DBLocal.ObtienePrimerDato("SELECT IDEmbarque FROM CargaEmbarque WHERE IDBodega=" & _IDBodega.ToString & " AND IDDestino='" & _TextoSQL(_IDDestino) & "' AND IDEstadoCarga=2")
        ' An empty result means nothing has been loaded yet for this destination, so a new
        ' shipment sequence is generated.
        If _sDato = Nothing Then
            oSecuencia.IDBodega = _IDBodega
            oSecuencia.IDCompania = CType(Session("Cia"), Long)
            '**Obtiene una secuencia cuando no ha sido generado
            _sDato = oSecuencia.GeneraSecuencia()
        End If
        oSecuencia = Nothing
        Return _sDato
    End Function

    'Duplica las comillas simples de un valor de texto para usarlo dentro de una consulta
    Private Function _TextoSQL(ByVal _Valor As String) As String
        ' Nothing passes through unchanged. Otherwise each single quote is doubled, so ab'c
        ' becomes ab''c inside a quoted SQL literal.
        If _Valor Is Nothing Then Return Nothing
        Return _Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns True only when the stored URL is this page and the stored FormaActual equals the
    ''' form the clicked button belongs to. Otherwise it sets the out-of-sequence message for the
    ''' caller to show on frmError.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim Variables As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim b As Boolean

        If Variables.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx" Then
            Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> Variables.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                b = False
            Else
                b = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            b = False
        End If
        Variables = Nothing
        Return b
    End Function

    ''' <summary>
    ''' Used when leaving the error screen. It also accepts "frmError", and a name it does not list
    ''' leaves ActiveForm unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSelDestino"
                ActiveForm = frmSelDestino
            Case "frmSelEtiquetaMaestra"
                ActiveForm = frmSelEtiquetaMaestra
            Case "Menu"
                _goBack()
            Case "frmError"
                ActiveForm = frmError
        End Select
    End Sub

    ''' <summary>
    ''' Removes every stored variable of this user (PorUsuario) before returning to the load
    ''' submenu.
    ''' </summary>
    Private Sub _goBack()
        'Se agrega nuevamente que elimine los recursos de la sesión del Usuario
        Dim Variables As New VariablesRF_Class
        Variables.IDUsuario = User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    ''' <summary>
    ''' Checks the session role against fixed module, submodule and process IDs. It records the
    ''' result as PermisoModulo SI/NO and returns whether access is allowed.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim oSeguridad As New Seguridad_Class

        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim Variables As New VariablesRF_Class
        Dim _b As Boolean = False
        'Id Modulo, Id SubModulo, Id Proceso
        If oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 8, 26, 5) = False Then
            '**Usuario NO autorizado a realizar proceso
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            ' The longer message is built only when InicioProceso is False. Page_Load passes True.
            If Not InicioProceso Then
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            '**Desactiva acceso Web
            Variables.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            _b = True
        End If
        Variables = Nothing
        Return _b
    End Function

    ''' <summary>
    ''' Requires exactly one warehouse row for the user, stores its IDBodega, and keeps the session
    ''' role and the stored IDRol in step. Any row count other than one returns False.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _IDUsuario As String
        Dim _IDBodega As Long
        Dim _b As Boolean
        Dim _Ds As DataSet
        Dim _ubcglocal As UsuarioBodegaCompania_Class
        Dim Variables As New VariablesRF_Class

        _IDUsuario = User.Identity.Name
        _IDBodega = 0
        _b = True
        _ubcglocal = New UsuarioBodegaCompania_Class
        lblErrorMsg.Text = Nothing
        With _ubcglocal
            .IDUsuario = _IDUsuario
            _Ds = .Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

            If Not .Err Then
                If _Ds.Tables(0).Rows.Count = 1 Then
                    _IDBodega = CType(_Ds.Tables(0).Rows(0).Item("IDBodega"), Long)
                    Variables.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString)
                    ' An empty session role is restored from the stored IDRol. A present one is
                    ' written back so a later request can recover it.
                    If Session("Rol") = Nothing Then
                        Variables.SeleccionaProceso(User.Identity.Name, "IDRol")
                        If Not Variables.Err Then
                            Session("Rol") = CType(Variables.Valor, Long)
                        Else
                            _b = False
                        End If
                    Else
                        Variables.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                    End If
                    If Not _b Then
                        lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    End If
                Else
                    _b = False
                    lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                End If
            Else
                _b = False
                lblErrorMsg.Text = .ErrorStr
            End If
        End With
        _ubcglocal = Nothing
        Variables = Nothing
        ' _Ds may still be Nothing here, so it is disposed only after this check.
        If Not _Ds Is Nothing Then
            _Ds.Dispose()
            _Ds = Nothing
        End If
        Return _b
    End Function

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' A numeric Session("Rol") is taken to mean the session is still alive, so the user goes back
    ''' to the submenu instead of the timeout page.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '**Verifica que no sea un time out el que genero el error
        If IsNumeric(Session("Rol")) Then
            '**Envia al inicio del modulo
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Handles OK on the error screen. If this page is still the resume URL, the stored form is
    ''' reopened. Otherwise the user is redirected to whatever URL is stored.
    ''' </summary>
    Private Sub _errorResume()
        Dim Variables As New VariablesRF_Class
        Dim ResumeURL As String
        'Verifica pagina resume si es oficial
        ResumeURL = Variables.ObtieneValor(User.Identity.Name, "URL")
        If ResumeURL = "/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx" Then
            'Recupera variable de pantalla
            Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(ResumeURL)
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Maps the stored FormaActual to a form during Page_Load. A name it does not list leaves
    ''' ActiveForm as it was.
    ''' </summary>
    Private Sub errorResume()
        Dim Variables As New VariablesRF_Class
        'Recupera variable de pantalla
        Dim _FormaActual As String
        Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _FormaActual = Variables.Valor
        Select Case _FormaActual
            Case "frmSelDestino"
                ActiveForm = frmSelDestino
            Case "frmSelEtiquetaMaestra"
                ActiveForm = frmSelEtiquetaMaestra
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Maps frmSelDestino and frmSelEtiquetaMaestra to their forms and "Menu" to _goBack. Any other
    ''' value changes nothing.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Select Case _pantalla
            Case "frmSelDestino"
                ActiveForm = frmSelDestino
            Case "frmSelEtiquetaMaestra"
                ActiveForm = frmSelEtiquetaMaestra
            Case "Menu"
                _goBack()
        End Select
    End Sub

End Class
