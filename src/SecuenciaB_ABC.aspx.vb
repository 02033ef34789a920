' Adds, edits or deletes one warehouse's sequence record for one of two entities, picked by the
' "Entidad" query string value. The "IDBodega" query string value sets the mode: "0" means a new
' record, and any other value loads that warehouse's record for editing. Page_Load checks
' permissions on every request, then fills the controls through refreshCampos and AsignaControles.
' The accept button checks the start date and calls Actualiza, which copies the controls into the
' record and, when the prefix is new or changed, checks it against the other sequence tables
' before saving. lblNombreTabla is set only on the first request, and Clase, ObtieneTitulo and the
' redirect URLs all read it on later postbacks.
#Region "Imports"
Imports System
#End Region

Partial Class SecuenciaB_ABC
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object
#End Region

#Region "Métodos y Eventos"
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Returns True unless the count lookup fails or finds records with the trimmed prefix in the
    ''' SecuenciaB-backed table named by _NombreSecuencia. Either failure shows an error on the
    ''' page: the data layer's message, or "already exists in" followed by _Mensaje.
    ''' </summary>
    Private Function ValidaPrefijoEnSecuenciaB(ByVal _NombreSecuencia As String, ByVal _Mensaje As String) As Boolean
        ' Assigning the function name sets the default result, so when neither branch below
        ' returns, the function yields True.
        ValidaPrefijoEnSecuenciaB = True
        Dim vSecuencia As New LORSANIX.SecuenciaB_Class(_NombreSecuencia)
        vSecuencia.Prefijo = txtPrefijo.Text.Trim
        Dim vCuenta As Long = vSecuencia.CuentaPorCondicion(LORSANIX.SecuenciaB_Class.OpcionCuenta.CuentaPrefijo)

        ' Err is checked first because the count is only used when the lookup succeeded.
        If vSecuencia.Err Then
            Call Common_Class.DisplayError(Me, vSecuencia.ErrorStr)
            Return False
        ElseIf vCuenta > 0 Then
            Call Common_Class.DisplayError(Me, "El prefijo ya existe en " + _Mensaje)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does the same check as ValidaPrefijoEnSecuenciaB, but against the Secuencia_Class tables
    ''' with that class's count option.
    ''' </summary>
    Private Function ValidaPrefijoEnSecuencia(ByVal _NombreSecuencia As String, ByVal _Mensaje As String) As Boolean
        ValidaPrefijoEnSecuencia = True
        Dim vSecuencia As New LORSANIX.Secuencia_Class(_NombreSecuencia)
        vSecuencia.Prefijo = txtPrefijo.Text.Trim
        Dim vCuenta As Long = vSecuencia.CuentaPorCondicion(LORSANIX.Secuencia_Class.OpcionCuenta.CuentaPrefijo)
        If vSecuencia.Err Then
            Call Common_Class.DisplayError(Me, vSecuencia.ErrorStr)
            Return False
        ElseIf vCuenta > 0 Then
            Call Common_Class.DisplayError(Me, "El prefijo ya existe en " + _Mensaje)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks the prefix against eleven Secuencia tables and then two SecuenciaB tables, and stops
    ''' at the first failure, so the user sees at most one error message. The list includes both
    ''' entities this page edits.
    ''' </summary>
    Private Function ControlaValidaPrefijo() As Boolean
        If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaCitaTransporte, "Secuencia Cita Transporte") Then
            If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaConjunto, "Secuencia Conjunto") Then
                If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaDocumentoIngreso, "Secuencia Documento Ingreso") Then
                    If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaDocumentoSalida, "Secuencia Documento Salida") Then
                        If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaEmbarque, "Secuencia Embarque") Then
                            If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaEmpaque, "Secuencia Empaque") Then
                                If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaLote, "Secuencia Lote") Then
                                    If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaPresurtido, "Secuencia Presurtido") Then
                                        If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaRecepcionTransporte, "Secuencia Recepcion Transporte") Then
                                            If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaTarea, "Secuencia Tarea") Then
                                                If ValidaPrefijoEnSecuencia(LORSANIX.Secuencia_Class.Entidad.SecuenciaMovimientoInterno, "Secuencia Movimiento Interno") Then
                                                    If ValidaPrefijoEnSecuenciaB(LORSANIX.SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra, "Secuencia Etiqueta Maestra") Then
                                                        If ValidaPrefijoEnSecuenciaB(LORSANIX.SecuenciaB_Class.Entidad.SecuenciaBitacora, "Secuencia Bitácora") Then
                                                            Return True
                                                        Else
                                                            Return False
                                                        End If
                                                    Else
                                                        Return False
                                                    End If
                                                Else
                                                    Return False
                                                End If
                                            Else
                                                Return False
                                            End If
                                        Else
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Has no declared type, so it returns Object, and callers bind IDBodega, Elimina, Agrega and
    ''' the other members at run time. A table name that matches neither case leaves the result as
    ''' Nothing.
    ''' </summary>
    Private Function Clase()
        Select Case lblNombreTabla.Text
            Case "SecuenciaEtiquetaMaestra"
                Clase = New LORSANIX.SecuenciaB_Class(LORSANIX.SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
            Case "SecuenciaBitacora"
                Clase = New LORSANIX.SecuenciaB_Class(LORSANIX.SecuenciaB_Class.Entidad.SecuenciaBitacora)
        End Select
    End Function
    ''' <summary>
    ''' Deletes the record for the warehouse in the query string. On success it returns to the list
    ''' page for the same entity. CLng throws if that query value is missing or not numeric.
    ''' </summary>
    Private Sub Elimina()
        Dim objeto = Clase()
        objeto.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objeto.Elimina()
        If objeto.Err Then
            Call Common_Class.DisplayError(Me, objeto.ErrorStr)
        Else
            Call Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada")
            Response.Redirect("/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=" + lblNombreTabla.Text)
        End If
        objeto = Nothing
    End Sub
    ''' <summary>
    ''' Clears every field after a successful add, including the saved previous prefix, so the next
    ''' record starts empty.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Nothing
        txtNombreBodega.Text = Nothing
        txtIDPeriodoSecuencia.Text = Nothing
        txtNombrePeriodo.Text = Nothing
        txtSecuencia.Text = Nothing
        txtFechaInicioSecuencia.Text = Nothing
        txtPrefijo.Text = Nothing
        txtPrefijoAnt.Text = Nothing
        txtValorInicial.Text = Nothing
    End Sub
    ''' <summary>
    ''' Copies the controls into the record. The prefix is stored trimmed and upper-cased, and the
    ''' start date goes through ConvierteFecha. Actualiza overwrites IDBodega after this call.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Secuencia As LORSANIX.SecuenciaB_Class)
        _Secuencia.IDBodega = txtIDBodega.Text
        _Secuencia.IDPeriodoSecuencia = txtIDPeriodoSecuencia.Text
        _Secuencia.Secuencia = txtSecuencia.Text
        _Secuencia.FechaInicioSecuencia = ConvierteFecha(txtFechaInicioSecuencia.Text.Trim)
        _Secuencia.Prefijo = txtPrefijo.Text.Trim.ToUpper
        _Secuencia.ValorInicial = txtValorInicial.Text
    End Sub
    Private Sub Actualiza()
        Dim objeto = Clase()
        Dim vResultado As Boolean = False
        AsignaPropiedades(objeto)
        ' A value of "0" means a new record: the warehouse comes from the text box and the prefix
        ' is always checked.
        If Page.Request.QueryString.Get("IDBodega") = "0" Then
            objeto.IDBodega = CLng(txtIDBodega.Text)
            vResultado = ControlaValidaPrefijo()
            If vResultado Then
                objeto.Agrega()
            End If
        Else
            objeto.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            ' In edit mode the prefix is checked only when it differs from the value loaded into
            ' txtPrefijoAnt, so saving an unchanged prefix does not clash with itself. The
            ' comparison is case-sensitive, so typing "ab" over a loaded "AB" still triggers the
            ' check.
            If txtPrefijo.Text.Trim <> txtPrefijoAnt.Text.Trim Then
                vResultado = ControlaValidaPrefijo()
            Else
                vResultado = True
            End If
            If vResultado Then
                objeto.Modifica()
            End If
        End If
        ' A False result means a validation call has already shown its error, so nothing more is
        ' shown and nothing was saved.
        If vResultado Then
            If objeto.Err Then
                Call Common_Class.DisplayError(Me, objeto.ErrorStr)
            Else
                ' After an add the page stays and is cleared for another entry. After a modify it
                ' returns to the list.
                If Page.Request.QueryString.Get("IDBodega") = "0" Then
                    Call Common_Class.DisplayMsg(Me, "Agrega", "Información agregada")
                    Inicializa()
                Else
                    Call Common_Class.DisplayMsg(Me, "Modifica", "Información modificada")
                    Response.Redirect("/LORSANIX/Catalogos/SecuenciaB.aspx?Entidad=" + lblNombreTabla.Text)
                End If
            End If
        End If
        objeto = Nothing
    End Sub
    ''' <summary>
    ''' Fills the controls from a loaded record. txtPrefijoAnt gets the same prefix, which gives
    ''' Actualiza its baseline for detecting a change.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Secuencia As LORSANIX.SecuenciaB_Class)
        txtIDBodega.Text = _Secuencia.IDBodega
        txtNombreBodega.Text = _Secuencia.NombreBodega
        txtIDPeriodoSecuencia.Text = _Secuencia.IDPeriodoSecuencia
        txtNombrePeriodo.Text = _Secuencia.NombrePeriodo
        txtSecuencia.Text = _Secuencia.Secuencia
        txtFechaInicioSecuencia.Text = _Secuencia.FechaInicioSecuencia
        txtPrefijo.Text = _Secuencia.Prefijo
        txtPrefijoAnt.Text = _Secuencia.Prefijo
        txtValorInicial.Text = _Secuencia.ValorInicial
    End Sub
    ''' <summary>
    ''' Loads the record for the query string warehouse through SeleccionaProceso, and fills the
    ''' controls only if the load reports no error.
    ''' </summary>
    Private Sub refreshCampos()
        Dim objeto = Clase()
        objeto.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        objeto.SeleccionaProceso()
        If objeto.Err Then
            Call Common_Class.DisplayError(Me, objeto.ErrorStr)
        Else
            AsignaControles(objeto)
        End If
        objeto = Nothing
    End Sub
    ''' <summary>
    ''' An unrecognised table name leaves the title as it was.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "SecuenciaEtiquetaMaestra"
                lblTitulo.Text = "Secuencia Etiqueta Maestra"
            Case "SecuenciaBitacora"
                lblTitulo.Text = "Secuencia Bitácora"
        End Select
    End Sub
    Private Sub IniciaCamposGrid()
        ObtieneTitulo()
    End Sub
    ''' <summary>
    ''' In edit mode the warehouse id box and its picker are locked, and delete is enabled. Saves
    ''' use the query string warehouse anyway.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Disabled = True
    End Sub
    Private Sub ValidaPermisos()
        Dim objSeguridad As New LORSANIX.Seguridad_Class
        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        Dim vIDModulo As Integer
        Dim vIDSubMenu As Integer

        ' Both entities map to the same module and submenu. Any other value leaves both at 0.
        Select Case Page.Request.QueryString.Get("Entidad")
            Case "SecuenciaEtiquetaMaestra"
                vIDModulo = 5
                vIDSubMenu = 69
            Case "SecuenciaBitacora"
                vIDModulo = 5
                vIDSubMenu = 69
        End Select

        ' This call has no permission argument and gates all access. Failing it redirects to the
        ' invalid-access page.
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, vIDModulo, vIDSubMenu) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Edit permission is used when IDBodega differs from "0", as Page_Load and Actualiza read
            ' edit mode.
            If Page.Request.QueryString.Get("IDBodega") <> "0" Then
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, vIDModulo, vIDSubMenu, 4)
            Else
                cmdAceptar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, vIDModulo, vIDSubMenu, 2)
            End If
            ' The delete button's visibility follows permission 3 in both modes.
            cmdBorrar.Visible = objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, vIDModulo, vIDSubMenu, 3)
        End If
        objSeguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions run first on every request, postbacks included, so a user who loses access is
    ''' redirected before any handler runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The entity name is copied into the label only here, on the first request. Later
            ' postbacks read it from the label.
            txtNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
            lblNombreTabla.Text = txtNombreTabla.Text
            IniciaCamposGrid()
            If Page.Request.QueryString.Get("IDBodega") <> "0" Then
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                refreshCampos()
            Else
                ' A new record defaults its start date to the current moment, which passes the
                ' not-after-today check on submit.
                txtFechaInicioSecuencia.Text = ConvierteFecha(Date.Now)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The start date must parse and must not be later than Date.Today. For example, today's date
    ''' is saved and tomorrow's is rejected with a message.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(sender As Object, e As EventArgs) Handles cmdAceptar.ServerClick
        Dim vFechaHoy = Date.Today
        If ValidaFecha(txtFechaInicioSecuencia.Text.Trim) Then
            If ConvierteFecha(txtFechaInicioSecuencia.Text.Trim) <= vFechaHoy Then
                Call Actualiza()
            Else
                Call Common_Class.DisplayError(Me, "La fecha de inicio secuencia debe ser menor o igual a la fecha de hoy")
            End If
        Else
            Call Common_Class.DisplayError(Me, "El formato de la fecha de inicio secuencia es incorrecto")
        End If
    End Sub
    ''' <summary>
    ''' Deletes immediately without asking for confirmation. Whether the button shows depends on the
    ''' permission set in ValidaPermisos.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(sender As Object, e As EventArgs) Handles cmdBorrar.ServerClick
        Call Elimina()
    End Sub
#End Region
End Class
