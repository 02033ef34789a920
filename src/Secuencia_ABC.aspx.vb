' Drives the add, edit and delete page for one sequence catalog record. The catalog is picked by
' the Entidad query string value and kept in lblNombreTabla across postbacks. Page_Load checks
' permissions first, then in edit mode loads the record through Clase and refreshCampos;
' everywhere in the page, IDBodega and IDCompania both equal to "0" in the query string mean add
' mode. The accept button validates the start date, then Actualiza copies the form into the entity
' object, checks that no sequence table already uses the prefix, and calls Agrega or Modifica. The
' delete button calls Elimina, and both buttons depend on the visibility ValidaPermisos set
' earlier in the same request.
Imports System.Diagnostics

Public Class Secuencia_ABC
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

    'Required by the Web Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the prefix typed in txtPrefijo (trimmed) has no rows in the given
    ''' SecuenciaB_Class table. A data error or an existing prefix shows a message and returns
    ''' False. For example, a count of 2 in the bitácora table shows "El prefijo ya existe en
    ''' Secuencia Bitácora".
    ''' </summary>
    Private Function ValidaPrefijoEnSecuenciaB(ByVal _NombreSecuencia As String, ByVal _Mensaje As String) As Boolean
        ' Callers pass the enum's Byte value, which arrives here as its digits in a String; CType
        ' turns those digits back into the SecuenciaB_Class entity.
        Dim ObjSecuencia As New SecuenciaB_Class(CType(_NombreSecuencia, SecuenciaB_Class.Entidad))
        Dim lValidaSecuencia As Long

        '*** Verifica si existe el prefijo
        ObjSecuencia.Prefijo = txtPrefijo.Text.Trim

        ' Counts rows matching the Prefijo just set; Err is checked before the count is trusted,
        ' so a failed query is never read as "no duplicates".
        lValidaSecuencia = ObjSecuencia.CuentaPorCondicion(SecuenciaB_Class.OpcionCuenta.CuentaPrefijo)
        If ObjSecuencia.Err Then
            Common_Class.DisplayError(Me, ObjSecuencia.ErrorStr, False)
            ValidaPrefijoEnSecuenciaB = False
        Else
            ' Any count above zero is a duplicate, whatever the number.
            If lValidaSecuencia > 0 Then
                Common_Class.DisplayError(Me, "El prefijo ya existe en " & _Mensaje, False)
                ValidaPrefijoEnSecuenciaB = False
            Else
                ValidaPrefijoEnSecuenciaB = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Same check as ValidaPrefijoEnSecuenciaB, but against the Secuencia_Class tables, with the
    ''' same Byte-to-String-to-enum round trip for the entity.
    ''' </summary>
    Private Function ValidaPrefijoEnSecuencia(ByVal _NombreSecuencia As String, ByVal _Mensaje As String) As Boolean
        Dim ObjSecuencia As New Secuencia_Class(CType(_NombreSecuencia, Secuencia_Class.Entidad))
        Dim lValidaSecuencia As Long

        '*** Verifica si existe el prefijo
        ObjSecuencia.Prefijo = txtPrefijo.Text.Trim

        ' The entity's own error state, not the count, decides whether the query failed.
        lValidaSecuencia = ObjSecuencia.CuentaPorCondicion(Secuencia_Class.OpcionCuenta.CuentaPrefijo)
        If ObjSecuencia.Err Then
            Common_Class.DisplayError(Me, ObjSecuencia.ErrorStr, False)
            ValidaPrefijoEnSecuencia = False
        Else
            If lValidaSecuencia > 0 Then
                Common_Class.DisplayError(Me, "El prefijo ya existe en " & _Mensaje, False)
                ValidaPrefijoEnSecuencia = False
            Else
                ValidaPrefijoEnSecuencia = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks the typed prefix against 17 sequence tables in a fixed order: 15 through
    ''' Secuencia_Class and 2 through SecuenciaB_Class. It stops at the first table that fails, so
    ''' the user sees only one message, naming the first table in this order that already holds the
    ''' prefix. Each table Clase can build is in this list, so the record's own table is checked
    ''' too.
    ''' </summary>
    Private Function ControlaValidaPrefijo() As Boolean
        '*** Valida si en alguna Secuencia ya está capturado el prefijo 
        If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaCitaTransporte, Byte), "Secuencia Cita Transporte") Then
            If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaConjunto, Byte), "Secuencia Conjunto") Then
                If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaContenedor, Byte), "Secuencia Contenedor") Then
                    If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso, Byte), "Secuencia Documento Ingreso") Then
                        If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaDocumentoSalida, Byte), "Secuencia Documento Salida") Then
                            If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaEmbarque, Byte), "Secuencia Embarque") Then
                                If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaEmpaque, Byte), "Secuencia Empaque") Then
                                    If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaLote, Byte), "Secuencia Lote") Then
                                        If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaPresurtido, Byte), "Secuencia Presurtido") Then
                                            If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte, Byte), "Secuencia Recepción Transporte") Then
                                                If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaTarea, Byte), "Secuencia Tarea") Then
                                                    If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaMovimientoInterno, Byte), "Secuencia Movimiento Interno") Then
                                                        ' The master label and bitácora tables go through
                                                        ' SecuenciaB_Class, so they use the B variant of the
                                                        ' check.
                                                        If ValidaPrefijoEnSecuenciaB(CType(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra, Byte), "Secuencia Etiqueta Maestra") Then
                                                            If ValidaPrefijoEnSecuenciaB(CType(SecuenciaB_Class.Entidad.SecuenciaBitacora, Byte), "Secuencia Bitácora") Then
                                                                If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecDoctoIngresoAlternativo, Byte), "Sec. Docto. Ingreso Alternativo") Then
                                                                    If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecDoctoSalidaAlternativo, Byte), "Sec. Docto. Salida Alternativo") Then
                                                                        If ValidaPrefijoEnSecuencia(CType(Secuencia_Class.Entidad.SecuenciaMovtoIntAlternativo, Byte), "Sec. Movto. Interno Alternativo") Then
                                                                            ' Reached only when all 17 checks passed; each Else
                                                                            ' below just passes a failure outward.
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
    ''' Builds the data object for the table named in lblNombreTabla, which Page_Load sets from the
    ''' Entidad query string. The result is typed Object, so callers reach its members through late
    ''' binding at run time. Any name outside these 15 cases leaves the result as Nothing.
    ''' </summary>
    Private Function Clase() As Object
        'Funcion que crea la Clase que se va a editar
        'Para ello, se basa en el nombre de la Entidad (tabla a editar)
        Select Case lblNombreTabla.Text
            Case "SecuenciaCitaTransporte"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaCitaTransporte)
            Case "SecuenciaConjunto"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
            Case "SecuenciaContenedor"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaContenedor)
            Case "SecuenciaDocumentoIngreso"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)
            Case "SecuenciaDocumentoSalida"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoSalida)
            Case "SecuenciaEmbarque"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
            Case "SecuenciaEmpaque"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmpaque)
            Case "SecuenciaLote"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
            Case "SecuenciaPresurtido"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaPresurtido)
            Case "SecuenciaRecepcionTransporte"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaRecepcionTransporte)
            Case "SecuenciaTarea"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)
            Case "SecuenciaMovimientoInterno"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovimientoInterno)
            Case "SecDoctoIngresoAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoIngresoAlternativo)
            Case "SecDoctoSalidaAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoSalidaAlternativo)
            Case "SecuenciaMovtoIntAlternativo"
                Clase = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaMovtoIntAlternativo)
        End Select

    End Function

    ''' <summary>
    ''' Deletes the record identified by the IDBodega and IDCompania query string values. The keys
    ''' are read from the URL rather than from the form, whose key fields are read-only in edit
    ''' mode.
    ''' </summary>
    Private Sub Elimina()
        Dim _Secuencia = Clase()

        'Funcion que elimina el registro en memoria        
        _Secuencia.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        ' CLng throws if the query string value is missing or not numeric.
        _Secuencia.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))

        ' Elimina reports failure through Err and ErrorStr instead of throwing, so the result is
        ' checked right after.
        _Secuencia.Elimina()
        If _Secuencia.Err Then
            Common_Class.DisplayError(Me, _Secuencia.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

            ' On success the user is sent back to the list page for the same entity.
            ' Response.Redirect ends the request here, so the cleanup line below runs only on
            ' failure.
            Response.Redirect("/LORSANIX/Catalogos/Secuencia.aspx?Entidad=" & lblNombreTabla.Text)
        End If
        '******************** FIN ELIMINAR REGISTRO EN BD ********************      
        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Clears the form after a successful add so the next record can be typed. txtIDCompania and
    ''' txtNombreCompania are left alone, so the company defaults from Page_Load stay for another
    ''' add.
    ''' </summary>
    Private Sub Inicializa()
        'Procedimiento que inicializa las propiedades y los campos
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
    ''' Copies the form fields into the entity before Agrega or Modifica. Actualiza later overwrites
    ''' IDBodega and IDCompania with CLng values, from the text boxes in add mode or from the query
    ''' string in edit mode.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _Secuencia As Secuencia_Class)
        'Asigna propiedades mediante los campos de la forma
        _Secuencia.IDBodega = txtIDBodega.Text
        _Secuencia.IDCompania = txtIDCompania.Text
        _Secuencia.IDPeriodoSecuencia = txtIDPeriodoSecuencia.Text
        _Secuencia.Secuencia = txtSecuencia.Text
        ' The date text is converted with ConvierteFecha; cmdAceptar_ServerClick has already
        ' checked its format with ValidaFecha.
        _Secuencia.FechaInicioSecuencia = ConvierteFecha(txtFechaInicioSecuencia.Text.Trim)
        ' The prefix is stored trimmed and in upper case, so " ab " is saved as "AB".
        _Secuencia.Prefijo = txtPrefijo.Text.Trim.ToUpper
        _Secuencia.ValorInicial = txtValorInicial.Text

    End Sub

    ''' <summary>
    ''' Saves the form as a new or changed record. Add mode (both query string IDs "0") always runs
    ''' the prefix check. Edit mode runs it only when the prefix differs from the one loaded into
    ''' txtPrefijoAnt. If the check fails, nothing is saved, and the only message is the one the
    ''' check already showed.
    ''' </summary>
    Private Sub Actualiza()
        'Declara el nombre de la clase
        Dim _Secuencia = Clase()
        '** Define una variable para valor de retorno de la validación del prefijo
        Dim lValidaPrefijo As Boolean = False

        '*** Asigna propiedades
        AsignaPropiedades(_Secuencia)
        ' Both IDs must be "0" for add mode; any other pair means an existing record is being
        ' edited.
        If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
            _Secuencia.IDBodega = CLng(txtIDBodega.Text)
            _Secuencia.IDCompania = CLng(txtIDCompania.Text)

            '*** Manda llamar la función para validar que no se duplique el prefijo entre las demás secuencias
            lValidaPrefijo = ControlaValidaPrefijo()
            ' Agrega runs only after all 17 prefix checks pass.
            If lValidaPrefijo = True Then
                _Secuencia.Agrega()
            End If
        Else
            ' In edit mode the keys come from the URL, so the saved record is the one that was
            ' loaded, whatever the text boxes hold.
            _Secuencia.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
            _Secuencia.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))

            '*** Solamente valida el prefijo si el anterior es diferente al actual (fue modificado)
            If txtPrefijo.Text.Trim() <> txtPrefijoAnt.Text.Trim() Then
                '*** Manda llamar la función para validar que no se duplique el prefijo entre las demás secuencias
                lValidaPrefijo = ControlaValidaPrefijo()
            Else
                ' An unchanged prefix skips the 17 table lookups; the trimmed values are compared
                ' as typed.
                lValidaPrefijo = True
            End If

            If lValidaPrefijo = True Then
                _Secuencia.Modifica()
            End If
        End If

        ' When the prefix check failed, neither Agrega nor Modifica ran, so Err is not inspected
        ' and no success message is shown.
        If lValidaPrefijo = True Then
            '*********************************
            '*** Si todas las secuencias no contienen el prefijo, entonces puede continuar con la actualización o modificación del catálogo
            '*********************************

            If _Secuencia.Err Then
                Common_Class.DisplayError(Me, _Secuencia.ErrorStr, False)
            Else
                ' The same add-mode test as above decides between staying on the page and
                ' returning to the list.
                If Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0" Then
                    Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)
                    ' After an add the page stays open with cleared fields, ready for another
                    ' record.
                    Inicializa()
                Else
                    Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)

                    ' After a modification the user goes back to the list for the same entity; the
                    ' redirect ends the request.
                    Response.Redirect("/LORSANIX/Catalogos/Secuencia.aspx?Entidad=" & lblNombreTabla.Text)
                End If
            End If
        End If

        ' Reached after an add, or when saving did not happen or failed; a successful modification
        ' has already left through the redirect.
        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Fills the form from a loaded entity. The prefix goes into both txtPrefijo and txtPrefijoAnt;
    ''' Actualiza compares the two to tell whether the user changed it.
    ''' </summary>
    Private Sub AsignaControles(ByVal _Secuencia As Secuencia_Class)

        'Asigna propiedades mediante los campos de la forma
        txtIDBodega.Text = _Secuencia.IDBodega
        txtNombreBodega.Text = _Secuencia.NombreBodega
        txtIDCompania.Text = _Secuencia.IDCompania
        txtNombreCompania.Text = _Secuencia.NombreCompania

        txtIDPeriodoSecuencia.Text = _Secuencia.IDPeriodoSecuencia
        txtNombrePeriodo.Text = _Secuencia.NombrePeriodo

        txtSecuencia.Text = _Secuencia.Secuencia
        txtFechaInicioSecuencia.Text = ConvierteFecha(_Secuencia.FechaInicioSecuencia)
        txtPrefijo.Text = _Secuencia.Prefijo
        ' txtPrefijoAnt holds the stored prefix across postbacks as the reference value for that
        ' comparison.
        txtPrefijoAnt.Text = _Secuencia.Prefijo
        txtValorInicial.Text = _Secuencia.ValorInicial
    End Sub

    ''' <summary>
    ''' Loads the record named by the query string keys and shows it. Page_Load calls it only on the
    ''' first request in edit mode, so changes typed by the user are not overwritten on postback.
    ''' </summary>
    Private Sub refreshCampos()
        Dim _Secuencia = Clase()
        _Secuencia.IDBodega = CLng(Page.Request.QueryString.Get("IDBodega"))
        _Secuencia.IDCompania = CLng(Page.Request.QueryString.Get("IDCompania"))
        ' SeleccionaProceso fills the entity's properties from storage; errors come back through
        ' Err, as with the other calls.
        _Secuencia.SeleccionaProceso()

        If _Secuencia.Err Then
            Common_Class.DisplayError(Me, _Secuencia.ErrorStr, False)
        Else
            '*** Solicita los datos de la secuencia a mostrar
            AsignaControles(_Secuencia)
        End If

        _Secuencia = Nothing
    End Sub

    ''' <summary>
    ''' Sets the page title from the entity name in lblNombreTabla. An unknown name leaves lblTitulo
    ''' as it was.
    ''' </summary>
    Private Sub ObtieneTitulo()
        '*** Obtiene el nombre de la tabla a editar y en base a ello el nombre del catálogo
        Select Case lblNombreTabla.Text
            Case "SecuenciaCitaTransporte"
                lblTitulo.Text = "Secuencia Cita Transporte"
            Case "SecuenciaConjunto"
                lblTitulo.Text = "Secuencia Conjunto"
            Case "SecuenciaContenedor"
                lblTitulo.Text = "Secuencia Contenedor"
            Case "SecuenciaDocumentoIngreso"
                lblTitulo.Text = "Secuencia Documento Ingreso"
            Case "SecuenciaDocumentoSalida"
                lblTitulo.Text = "Secuencia Documento Salida"
            Case "SecuenciaEmbarque"
                lblTitulo.Text = "Secuencia Embarque"
            Case "SecuenciaEmpaque"
                lblTitulo.Text = "Secuencia Empaque"
            Case "SecuenciaLote"
                lblTitulo.Text = "Secuencia Lote"
            Case "SecuenciaPresurtido"
                lblTitulo.Text = "Secuencia Presurtido"
            Case "SecuenciaRecepcionTransporte"
                lblTitulo.Text = "Secuencia Recepción Transporte"
            Case "SecuenciaTarea"
                lblTitulo.Text = "Secuencia Tarea"
            Case "SecuenciaMovimientoInterno"
                lblTitulo.Text = "Secuencia Movimiento Interno"
            ' The bitácora entity has a title here and a permission entry in ValidaPermisos,
            ' though Clase has no case for it.
            Case "SecuenciaBitacora"
                lblTitulo.Text = "Secuencia Bitácora"
            Case "SecDoctoIngresoAlternativo"
                lblTitulo.Text = "Secuencia Documento Ingreso Alternativo"
            Case "SecDoctoSalidaAlternativo"
                lblTitulo.Text = "Secuencia Documento Salida Alternativo"
            Case "SecuenciaMovtoIntAlternativo"
                lblTitulo.Text = "Secuencia Movimiento Interno Alternativo"
        End Select

    End Sub

    ''' <summary>
    ''' Only sets the title; it runs once, on the first load.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Call ObtieneTitulo()
    End Sub

    ''' <summary>
    ''' Edit mode: enables the delete button and locks the warehouse and company fields, whose
    ''' values form the record's key.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        txtIDBodega.ReadOnly = True
        cmdBodega.Disabled = True
        txtIDCompania.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Sends the user to the invalid access page when they lack access to the current entity's
    ''' menu. Otherwise it sets whether the accept and delete buttons are visible. Page_Load calls
    ''' it before anything else, and ASP.NET raises Load before button click events, so the click
    ''' handlers read visibility already set in this request.
    ''' </summary>
    Private Sub ValidaPermisos()
        'Valida permisos de seguridad
        Dim iRolUsuario As Integer
        Dim iMenu As Integer

        Dim oSeguridad As New Seguridad_Class
        ' On every postback the security cookie is removed through Seguridad_Class before the
        ' checks below run.
        If Page.IsPostBack = True Then oSeguridad.EliminaCookie(Page)

        ' On postback the entity kept in the label is the one the click handlers act on.
        Dim sEntidad As String = Page.Request.QueryString.Get("Entidad")
        If Page.IsPostBack = True Then sEntidad = lblNombreTabla.Text

        ' Every entity uses role 5 with its own menu number; an entity not listed leaves both at
        ' zero.
        Select Case sEntidad
            Case "SecuenciaCitaTransporte"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 60
            Case "SecuenciaConjunto"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 64
            Case "SecuenciaContenedor"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 222
            Case "SecuenciaDocumentoIngreso"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 62
            Case "SecuenciaDocumentoSalida"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 66
            Case "SecuenciaEmbarque"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 67
            Case "SecuenciaEmpaque"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 68
            Case "SecuenciaLote"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 63
            Case "SecuenciaPresurtido"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 182
            Case "SecuenciaRecepcionTransporte"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 61
            Case "SecuenciaTarea"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 65
            Case "SecuenciaMovimientoInterno"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 200
            Case "SecuenciaBitacora"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 200
            Case "SecDoctoIngresoAlternativo"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 234
            Case "SecDoctoSalidaAlternativo"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 235
            Case "SecuenciaMovtoIntAlternativo"
                iRolUsuario = 5 'Administrador de Sistema
                iMenu = 65
        End Select

        ' The five-argument call decides access to the page itself; failure redirects and ends the
        ' request.
        If oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, iRolUsuario, iMenu) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The accept button is checked with argument 4 in edit mode and 2 in add mode, using
            ' the same add-mode test as Actualiza.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0") Then
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, iRolUsuario, iMenu, 4)
            Else
                cmdAceptar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, iRolUsuario, iMenu, 2)
            End If
            ' Delete visibility uses argument 3 in both modes.
            cmdBorrar.Visible = oSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, iRolUsuario, iMenu, 3)

        End If

        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Permission checks run on every request; the rest runs only on the first one, because later
    ''' requests keep their values in the controls.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Valida permiso del usuario para entrar a la página
        ValidaPermisos()

        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            txtNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
            ' The entity is read from the query string only on the first load; the label keeps it
            ' in view state for Clase, ObtieneTitulo, ValidaPermisos and the redirects on
            ' postback.
            lblNombreTabla.Text = txtNombreTabla.Text
            'Obtiene el nombre del Catálogo
            Call IniciaCamposGrid()

            ' Any IDs other than both "0" mean edit mode, as in Actualiza; the record is loaded
            ' and its keys locked.
            If Not (Page.Request.QueryString.Get("IDBodega") = "0" And Page.Request.QueryString.Get("IDCompania") = "0") Then
                ' The button caption shows edit mode; Actualiza decides add or modify from the
                ' query string, not from this caption.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                Call refreshCampos()
            Else
                'Asigna datos por default
                txtIDCompania.Text = Session("Cia")
                txtNombreCompania.Text = Session("CiaDesc")
                txtFechaInicioSecuencia.Text = ConvierteFecha(Date.Now)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts the form only if the user may add or modify, the start date parses, and it is not
    ''' later than today. A start date of tomorrow, for example, is rejected with a message and
    ''' Actualiza is not called.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim d As Date = Date.Today

        '*** Solo procede si el usuario tiene permiso para agregar o modificar
        If cmdAceptar.Visible = False Then
            ' Visibility was set by ValidaPermisos earlier in this request, so a post from a
            ' hidden button is refused here.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        '*** Valida el formato de la fecha de inicio
        If ValidaFecha(txtFechaInicioSecuencia.Text.Trim) = True Then
            ' The parsed date is compared with Date.Today, which has no time part, so any date up
            ' to and including today passes.
            If ConvierteFecha(txtFechaInicioSecuencia.Text.Trim) <= d Then
                Call Actualiza()
            Else
                Common_Class.DisplayError(Me, "La fecha de inicio secuencia debe ser menor o igual a la fecha de hoy", False)
            End If

        Else
            Common_Class.DisplayError(Me, "El formato de la fecha de inicio secuencia es incorrecto", False)
        End If
    End Sub

    ''' <summary>
    ''' Deletes only when ValidaPermisos left the delete button visible for this user and entity in
    ''' the current request.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        '*** Solo procede si el usuario tiene permiso para eliminar
        If cmdBorrar.Visible = False Then
            ' The redirect ends the request, so Elimina is not reached without permission.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        Call Elimina()
    End Sub

End Class
