' Runs a mobile receiving workflow for inbound intake documents as one page with several forms.
' The operator picks a dock (anden), then a pending intake document, then a line or a product
' found by code, then optionally an assembly (armado), and finally enters quantity, quality state,
' lots and expiry before the receipt is recorded. Each step stores its choices and the name of the
' current form in per-user values keyed by the login name, so a later postback, the error screen
' or a fresh visit can resume at the stored form. Handlers call _ValidaForma first to reject
' events from a form that is not the stored current one. The configuration loaded by
' _SeleccionaConfiguracionIngreso decides which fields are asked for, how they are validated and
' which intake routine RecibeCompleto finally calls.
Option Strict Off
Imports System.Web.UI.MobileControls
Imports System.Web.Mobile
Public Class ra_IngresoDoctoIngreso
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "
    'Requerido por el Diseñador de Web Forms
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'NOTA: el Diseñador de Web Forms requiere esta llamada de método
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Cached id of the intake document. A page instance lasts for one request only, so methods
    ''' that need this id refill it from the stored IDDocumentoIngreso value when it is empty.
    ''' </summary>
    Dim _IDDocumentoIngreso As String
    ''' <summary>
    ''' Cached line id. As an Integer it reads as 0 when unset, and that is what the "= Nothing"
    ''' checks elsewhere test before reloading it from the stored IDDetalleIngreso value.
    ''' </summary>
    Dim _IDDetalleIngreso As Integer
    ''' <summary>
    ''' Number of pending lines found by the last _CargaDetalleIngreso call.
    ''' _ActivafrmDetalleIngreso and cmdAceptaDatos_Click branch on whether it is zero.
    ''' </summary>
    Dim _nDetallesIngreso As Integer
    Dim _IDEstadoCalidad As String
    ''' <summary>
    ''' Receives the rounded quantity once _ValidaCantidad accepts it.
    ''' </summary>
    Dim _Cantidad As Double
    Dim _Observacion As String

    ''' <summary>
    ''' Selection commands for the three object lists. They are recreated in every Page_Load because
    ''' fields do not survive between requests. All three are named Seleccionar, which is the
    ''' CommandName the list handlers test for.
    ''' </summary>
    Public cmdSelDetalleIngreso As ObjectListCommand
    Public cmdSelArmado As ObjectListCommand
    Public cmdSelDocumento As ObjectListCommand

    ''' <summary>
    ''' Validates the data form before a receipt is recorded and returns True when no rule failed.
    ''' Each rule follows a stored configuration flag: "OB" makes a field mandatory, and for the
    ''' expiry date "SI" also triggers the format checks when a value is typed. Only the first
    ''' failing rule sets the error text, because every later check also requires blnErrores to
    ''' still be False. On failure the error form is made active here, so callers only need to stop.
    ''' </summary>
    Private Function _ValidaDatos() As Boolean
        Dim _Cantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _IDEstadoCalidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtIDEstadoCalidad"), TextBox)
        Dim _LoteProveedor As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim _LoteFabricante As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim _FechaCaducidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        ' The per-user stored values are read with ObtieneValor(user, key). They were written
        ' earlier by _SeleccionaConfiguracionIngreso for the chosen product.
        Dim _Valores As New VariablesRF_Class
        Dim blnErrores As Boolean = False
        Dim strParametroFechaCaducidad, dias As String

        ' The expiry text is normalized by the shared helper before any check. As a result, the
        ' checks below and the value that cmdAceptaDatos_Click later reads all see the normalized
        ' text.
        If _FechaCaducidad.Text.Trim <> Nothing Then
            _FechaCaducidad.Text = LORSANIX.General_Module.ObtieneCaducidad(_FechaCaducidad.Text.Trim, Nothing)
        End If

        Dim _msgError As String
        ' A non-numeric quantity skips every other rule. The local _Cantidad here is the text box,
        ' not the field of the same name.
        If IsNumeric(_Cantidad.Text) Then
            If _Valores.ObtieneValor(User.Identity.Name, "SolicitaEstadoCalidad") = "OB" AndAlso _IDEstadoCalidad.Text.Trim = Nothing Then
                blnErrores = True
                _LblError.Text = "Debe indicar el estado de calidad."
            End If
            ' The plain And evaluates both sides. The lot check still runs only when no earlier
            ' rule failed and the flag is "OB".
            If (_Valores.ObtieneValor(User.Identity.Name, "SolicitaLoteProveedor") = "OB" And blnErrores = False) AndAlso _LoteProveedor.Text.Trim = Nothing Then
                blnErrores = True
                _LblError.Text = "Debe indicar el Lote Proveedor."
            End If
            If (_Valores.ObtieneValor(User.Identity.Name, "SolicitaLoteFabricante") = "OB" And blnErrores = False) AndAlso _LoteFabricante.Text.Trim = Nothing Then
                blnErrores = True
                _LblError.Text = "Debe indicar el Lote Fabricante."
            End If
            strParametroFechaCaducidad = _Valores.ObtieneValor(User.Identity.Name, "SolicitaFechaCaducidad")

            ' Example. With SolicitaFechaCaducidad = "SI" and an empty date, no error is raised,
            ' while "OB" with an empty date fails. When a date is typed, it must parse and pass
            ' ValidaFecha. When VerificaFechaCaducidad is "SI" or "OB", it must also pass the
            ' DiasCaducidad check, and that check's own message becomes the error text.
            If (strParametroFechaCaducidad = "OB" Or strParametroFechaCaducidad = "SI") And blnErrores = False Then
                Dim strVerificaFecha As String
                strVerificaFecha = _Valores.ObtieneValor(User.Identity.Name, "VerificaFechaCaducidad")
                dias = _Valores.ObtieneValor(User.Identity.Name, "DiasCaducidad")
                If _FechaCaducidad.Text.Trim <> Nothing Then
                    If IsDate(_FechaCaducidad.Text) Then
                        If Not LORSANIX.General_Module.ValidaFecha(_FechaCaducidad.Text) Then
                            blnErrores = True
                            _LblError.Text = "Formato de fecha caducidad incorrecta."
                        ElseIf (strVerificaFecha = "SI" Or strVerificaFecha = "OB") AndAlso Not LORSANIX.General_Module.ValidaDiasCaducidad(_FechaCaducidad.Text, dias, _msgError) Then
                            blnErrores = True
                            _LblError.Text = _msgError
                        End If
                    Else
                        blnErrores = True
                        _LblError.Text = "Formato de fecha caducidad incorrecta."
                    End If
                Else
                    If strParametroFechaCaducidad = "OB" Then
                        blnErrores = True
                        _LblError.Text = "Debe indicar la fecha de caducidad."
                    End If
                End If
            End If
        Else
            blnErrores = True
            _LblError.Text = "La cantidad de ser numerica."
        End If

        If blnErrores Then
            ActiveForm = frmError
        End If

        Return Not blnErrores
    End Function
    ''' <summary>
    ''' Fixes the assembly id when the configuration does not ask the operator to choose one.
    ''' "SINORIGEN" stores -2, and any value other than "SI" stores -1; the id is written both to
    ''' the per-user IDArmado value and to the hidden label. For "SI" nothing is written, because
    ''' the choice is made later in olArmados_command.
    ''' </summary>
    Private Sub _VerificaSolicitaArmado()

        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim _Usuario As String = User.Identity.Name.Trim
        Dim strSolicitaArmado As String
        strSolicitaArmado = _Valores.ObtieneValor(User.Identity.Name, "SolicitaArmado")
        ' _ActivafrmSeleccionArmado repeats this same mapping, so both places must be changed
        ' together.
        If strSolicitaArmado <> "SI" Then
            If strSolicitaArmado = "SINORIGEN" Then
                _Valores.Escribe(User.Identity.Name, "IDArmado", "-2")
                _Armado.Text = "-2"
            Else
                _Valores.Escribe(User.Identity.Name, "IDArmado", "-1")
                _Armado.Text = "-1"
            End If
        End If

        _Valores = Nothing

    End Sub
    ''' <summary>
    ''' Resolves a typed product id within the stored company. When the product is found, it stores
    ''' the product id, name, company and the typed quantity for later steps. On failure it only
    ''' sets the error text and leaves the form switch to the caller.
    ''' </summary>
    Private Function _validaProducto() As Boolean
        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)
        Dim _Producto As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtIDProducto"), TextBox)
        Dim _Cantidad As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCantidad"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = False

        Dim Producto As New Producto_Class
        Producto.IDCompania = _Valores.ObtieneValor(User.Identity.Name, "IDCompania")
        Producto.IDProducto = _Producto.Text
        Producto.SeleccionaProceso()

        ' The company is stored again from the product object, so later readers see the value the
        ' lookup returned.
        If Not Producto.Err Then
            _Valores.Escribe(User.Identity.Name, "IDProducto", Producto.IDProducto)
            _Valores.Escribe(User.Identity.Name, "NombreProducto", Producto.Nombre)
            _Valores.Escribe(User.Identity.Name, "IDCompania", CStr(Producto.IDCompania))
            _Valores.Escribe(User.Identity.Name, "Cantidad", _Cantidad.Text)
            resultado = True
        Else
            _LblError.Text = Producto.ErrorStr
        End If

        Return resultado

    End Function
    ''' <summary>
    ''' Looks up a scanned code as an EAN13. A single hit is accepted only if that row's EAN13 and
    ''' DUN14 differ, and a quantity of 1 is then stored. Several hits are bound to the product
    ''' detail list, and zero hits leave no message. In those cases, and in the equal-codes case,
    ''' False is returned, so cmdAceptaRecepcionPorCodigo_Click falls back to _buscaPorDUN14.
    ''' </summary>
    Private Function _buscaPorEAN13() As Boolean
        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)
        Dim _CodigoEAN13 As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCodigo"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = False

        Dim Producto As New Producto_Class
        Producto.EAN13 = _CodigoEAN13.Text
        Dim Lista As DataSet
        Lista = Producto.SeleccionaBuscaGeneral(False)
        If Not Producto.Err Then
            If Lista.Tables(0).Rows.Count > 0 Then
                If Lista.Tables(0).Rows.Count = 1 Then

                    Dim _EAN13 As String
                    ' Null columns become Nothing. Two null codes therefore compare equal, and
                    ' such a row is rejected just like a row whose two codes match.
                    _EAN13 = IIf(Lista.Tables(0).Rows(0).IsNull("EAN13"), Nothing, Lista.Tables(0).Rows(0).Item("EAN13"))
                    Dim _DUN14 As String
                    _DUN14 = IIf(Lista.Tables(0).Rows(0).IsNull("DUN14"), Nothing, Lista.Tables(0).Rows(0).Item("DUN14"))
                    If _EAN13 <> _DUN14 Then
                        _Valores.Escribe(User.Identity.Name, "IDProducto", CType(Lista.Tables(0).Rows(0).Item("IDProducto"), String))
                        _Valores.Escribe(User.Identity.Name, "NombreProducto", CType(Lista.Tables(0).Rows(0).Item("Nombre"), String))
                        _Valores.Escribe(User.Identity.Name, "IDCompania", CType(Lista.Tables(0).Rows(0).Item("IDCompania"), String))
                        _Valores.Escribe(User.Identity.Name, "Cantidad", CType(1, String))
                        resultado = True
                    Else
                        _LblError.Text = "El EAN13 es igual al DUN14"
                    End If
                ElseIf Lista.Tables(0).Rows.Count > 1 Then
                    _CargaDetalleProducto(Lista)
                End If
            End If
        Else
            _LblError.Text = Producto.ErrorStr
        End If

        Return resultado

    End Function
    ''' <summary>
    ''' Binds a multi-row lookup result to the product detail list and then disposes the DataSet.
    ''' </summary>
    Private Sub _CargaDetalleProducto(ByVal Lista As DataSet)

        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _objList As ObjectList = CType(PanelDetalleIngreso.Content.FindControl("olDetalleProducto"), ObjectList)
        Dim _Valores As New VariablesRF_Class

        _objList.DataSource = Lista
        _objList.DataBind()
        If Not Lista Is Nothing Then
            Lista.Dispose()
            Lista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Looks up the scanned code as a case code through the assembly data. A match fixes the
    ''' assembly id right away, in the stored value and in the hidden label. It also sets the stored
    ''' quantity to the units per case, so one scan of a case counts a full case. No match sets an
    ''' error that names the code.
    ''' </summary>
    Private Function _buscaPorDUN14() As Boolean
        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)
        Dim _CodigoDUN14 As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCodigo"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Producto As New Armado_Class
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = False
        Producto.DUN14 = _CodigoDUN14.Text
        Producto.SeleccionaProceso(Armado_Class.TipoConsulta.PorDUN14)

        If Not Producto.Err Then
            ' Refreshes the document field from the stored value, because this request may not
            ' have set it.
            _IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
            _Valores.Escribe(User.Identity.Name, "IDArmado", CType(Producto.IDArmado, String))
            _Valores.Escribe(User.Identity.Name, "IDProducto", Producto.IDProducto)
            _Valores.Escribe(User.Identity.Name, "NombreProducto", Producto.NombreProducto)
            _Valores.Escribe(User.Identity.Name, "IDCompania", CType(Producto.IDCompania, String))
            _Valores.Escribe(User.Identity.Name, "Cantidad", CType(Producto.UnidadXCaja, String))
            _Armado.Text = Trim(CType(Producto.IDArmado, String))
            resultado = True
        Else
            _LblError.Text = "No se han encontrado coincidencias para el codigo " & _CodigoDUN14.Text
        End If

        Producto = Nothing
        _Valores = Nothing
        Return resultado

    End Function

    ''' <summary>
    ''' Confirms that the stored product belongs to the stored intake document. When it does, it
    ''' stores the id of the first matching line and also loads that id into _IDDetalleIngreso. If
    ''' the product appears on several lines, only the first row returned is used.
    ''' </summary>
    Private Function _ValidaProductoDetalleIngreso() As Boolean
        Dim resultado As Boolean = False
        Dim _Valores As New VariablesRF_Class
        Dim _Detalle As New DetalleIngreso_Class
        Dim _DataSet As DataSet
        Dim _lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        _Detalle.IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        _Detalle.IDProducto = _Valores.ObtieneValor(User.Identity.Name, "IDProducto")
        _DataSet = _Detalle.SeleccionaBuscaGeneral()

        If Not _Detalle.Err Then
            ' An empty result is the only path to the "product not on document" message. A query
            ' error shows the data class's own text instead.
            If _DataSet.Tables(0).Rows.Count > 0 Then
                _Valores.Escribe(User.Identity.Name, "IDDetalleIngreso", CType(_DataSet.Tables(0).Rows(0).Item("IDDetalleIngreso"), String))
                _IDDetalleIngreso = CInt(_Valores.ObtieneValor(User.Identity.Name, "IDDetalleIngreso"))
                resultado = True
            Else
                _lblError.Text = "El producto no corresponde al Documento de ingreso"
            End If
        Else
            _lblError.Text = _Detalle.ErrorStr
        End If

        _Detalle = Nothing
        _Valores = Nothing

        Return resultado

    End Function
    ''' <summary>
    ''' Decides whether the code-receiving form holds one usable combination: a code alone, or a
    ''' product id with a quantity and no code. It returns True only for those two cases. Every
    ''' other mix sets a message describing what is missing or mixed, and returns False. Empty text
    ''' compares equal to Nothing in these tests.
    ''' </summary>
    Private Function _ValidaDatosRecepcionPorCodigo() As Boolean
        Dim _IDProducto As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtIDProducto"), TextBox)
        Dim _Cantidad As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCantidad"), TextBox)
        Dim _CodigoEan As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCodigo"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim blnErrores As Boolean = False

        If _CodigoEan.Text = Nothing Then
            If _IDProducto.Text = Nothing Then
                If _Cantidad.Text = Nothing Then
                    _LblError.Text = "Debe ingresar los datos"
                Else
                    _LblError.Text = "Debe Ingresar el producto"
                End If
            Else
                If _Cantidad.Text = Nothing Then
                    _LblError.Text = "Debe ingresar la cantidad"
                Else
                    blnErrores = True
                End If
            End If
        ElseIf _Cantidad.Text = Nothing And _IDProducto.Text = Nothing Then
            blnErrores = True
        Else
            _LblError.Text = "Debe hacer la recepcion solo por producto-cantidad o codigo"
        End If

        Return blnErrores

    End Function
    ''' <summary>
    ''' Checks module access for the user's session role against fixed module identifiers and
    ''' records the result as PermisoModulo "SI" or "NO". When InicioProceso is False, the message
    ''' also explains that the process was left unfinished and names the role and the user.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim _Seguridad As New Seguridad_Class
        Dim _LblError As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = False

        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 58, 5) = False Then
            _LblError.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                _LblError.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                _LblError.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                _LblError.Text &= " porque se quedo el proceso del modulo sin terminar"

            End If
            _Valores.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            _Valores.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            resultado = True
        End If

        _Valores = Nothing

        Return resultado

    End Function
    ''' <summary>
    ''' Resets the controls of the named form before it is shown. For frmSolDatos it also shows
    ''' fields again that _ActivafrmSolDatos may have hidden, and pre-fills lots and quality state
    ''' from the stored line. It finds that line through the _IDDocumentoIngreso and
    ''' _IDDetalleIngreso fields, so those must be set before this call.
    ''' </summary>
    Private Sub _LimpiaControles(ByVal NombreForma As String)
        Dim _LblTextoEstadoCalidad As Label = CType(PanelSolDatos.Content.FindControl("lblEstadoCalidad"), Label)
        Dim _CtlEstadoCalidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtIDEstadoCalidad"), TextBox)
        Dim _lblLoteProveedor As Label = CType(PanelSolDatos.Content.FindControl("lblLoteProveedor"), Label)
        Dim _txtLoteProveedor As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim _lblLoteFabricante As Label = CType(PanelSolDatos.Content.FindControl("lblLoteFabricante"), Label)
        Dim _txtLoteFabricante As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim _lblFechaCaducidad As Label = CType(PanelSolDatos.Content.FindControl("lblFechaCaducidad"), Label)
        Dim _txtFechaCaducidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim _txtObservacion As TextBox = CType(PanelSolDatos.Content.FindControl("txtObservacion"), TextBox)
        Dim _txtNota1 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota1"), TextBox)
        Dim _txtNota2 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota2"), TextBox)
        Dim _txtCantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _txtAnden As TextBox = CType(PanelSolAnden.Content.FindControl("txtIDAnden"), TextBox)
        Dim _IDProducto As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtIDProducto"), TextBox)
        Dim _Cantidad As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCantidad"), TextBox)
        Dim _CodigoEan As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCodigo"), TextBox)

        ' A form name that is not listed changes nothing. frmSolDocumentoIngreso deliberately
        ' keeps its bound document list.
        Select Case NombreForma
            Case "frmSolAnden"
                _txtAnden.Text = Nothing
                Return
            Case "frmSolDocumentoIngreso"
                Return
            Case "frmSolDatos"
                _CtlEstadoCalidad.Visible = True
                _LblTextoEstadoCalidad.Visible = True
                _CtlEstadoCalidad.Text = Nothing
                _lblLoteProveedor.Visible = True
                _txtLoteProveedor.Visible = True
                _txtLoteProveedor.Text = Nothing
                _lblLoteFabricante.Visible = True

                Dim _detalle As New DetalleIngreso_Class
                _detalle.IDDocumentoIngreso = _IDDocumentoIngreso
                _detalle.IDDetalleIngreso = _IDDetalleIngreso
                _detalle.SeleccionaProceso()
                If Not _detalle.Err Then
                    _txtLoteProveedor.Text = _detalle.LoteProveedor
                    _txtLoteFabricante.Text = _detalle.LoteFabricante
                    ' An empty quality state on the line keeps the cleared text box, so the stored
                    ' default can still be used when _ActivafrmSolDatos fills it.
                    If _detalle.IDEstadoCalidad <> Nothing Then
                        _CtlEstadoCalidad.Text = _detalle.IDEstadoCalidad
                    End If
                End If
                _detalle = Nothing
            Case "frmRecepcionXCodigo"
                _IDProducto.Text = Nothing
                _Cantidad.Text = Nothing
                _CodigoEan.Text = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Checks a typed quantity against the ordered quantity plus the extra percentage allowed by
    ''' the intake configuration for the document's warehouse, company and intake type. The caller
    ''' supplies the three data objects, which are filled as a side effect. An accepted value is
    ''' kept in the _Cantidad field.
    ''' </summary>
    Private Function _ValidaCantidad(ByVal _DocumentoIngreso As DocumentoIngreso_Class, ByVal _DetalleIngreso As DetalleIngreso_Class, ByVal _ConfiguracionIngreso As ConfiguracionIngreso_Class) As Boolean
        Dim _Valores As New VariablesRF_Class
        Dim _lbl As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Cantidad As Double
        Dim CantidadReal As Double
        Dim Resultado As Boolean = False

        If LTrim(_lbl.Text) <> Nothing Then
            If IsNumeric(LTrim(_lbl.Text)) Then
                ' The value is rounded to nDECIMALES places before the comparison, so a quantity
                ' that exceeds the limit only in further decimals is accepted.
                Cantidad = System.Math.Round(CDbl(LTrim(_lbl.Text)), nDECIMALES)

                _DocumentoIngreso.IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
                _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not _DocumentoIngreso.Err Then
                    _DetalleIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
                    _DetalleIngreso.IDDetalleIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")
                    _DetalleIngreso.SeleccionaProceso()
                    If Not _DetalleIngreso.Err Then
                        _ConfiguracionIngreso.IDBodega = _DocumentoIngreso.IDBodega
                        _ConfiguracionIngreso.IDCompania = _DocumentoIngreso.IDCompania
                        _ConfiguracionIngreso.IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
                        _ConfiguracionIngreso.SeleccionaProceso()
                        If Not _ConfiguracionIngreso.Err Then
                            CantidadReal = _DetalleIngreso.CantidadPedida
                            ' Example: ordered 100 with 10 percent extra gives a limit of 110.
                            ' With 95 already received, 15 passes because the total is exactly
                            ' 110, and 16 fails.
                            CantidadReal += _ConfiguracionIngreso.PorcentajeReciboAdicional / 100 * _DetalleIngreso.CantidadPedida
                            If (_DetalleIngreso.CantidadRecibida + Cantidad) <= CantidadReal Then
                                _Cantidad = Cantidad
                                Resultado = True
                            Else
                                _LblError.Text = "No se puede ingresar mas cantidad de la solicitada"
                            End If
                        Else
                            _LblError.Text = _ConfiguracionIngreso.ErrorStr
                        End If
                    Else
                        _LblError.Text = _DetalleIngreso.ErrorStr
                    End If
                Else
                    _LblError.Text = _DocumentoIngreso.ErrorStr
                End If
            Else
                _LblError.Text = "La cantidad debe ser un valor numerico"
            End If
        Else
            _LblError.Text = "No ha especificado la cantidad a ingresar"
        End If
        Return Resultado
    End Function
    ''' <summary>
    ''' Prepares and shows the data form for the selected line. Each field whose configuration flag
    ''' is exactly "NO" is hidden and pre-filled from the stored default; any other flag value
    ''' leaves the field visible. The line is then reloaded. Only a line whose status is below 3
    ''' opens the form and becomes FormaActual.
    ''' </summary>
    Private Sub _ActivafrmSolDatos()
        Dim _LblTextoEstadoCalidad As Label = CType(PanelSolDatos.Content.FindControl("lblEstadoCalidad"), Label)
        Dim _CtlEstadoCalidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtIDEstadoCalidad"), TextBox)
        Dim _lblLoteProveedor As Label = CType(PanelSolDatos.Content.FindControl("lblLoteProveedor"), Label)
        Dim _txtLoteProveedor As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim _lblLoteFabricante As Label = CType(PanelSolDatos.Content.FindControl("lblLoteFabricante"), Label)
        Dim _txtLoteFabricante As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim _lblFechaCaducidad As Label = CType(PanelSolDatos.Content.FindControl("lblFechaCaducidad"), Label)
        Dim _txtFechaCaducidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim _lblObsDatos As Label = CType(PanelSolDatos.Content.FindControl("lblObservacion"), Label)
        Dim _txtObsDatos As TextBox = CType(PanelSolDatos.Content.FindControl("txtObservacion"), TextBox)
        Dim _lblNota1 As Label = CType(PanelSolDatos.Content.FindControl("lblNota1"), Label)
        Dim _txtNota1 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota1"), TextBox)

        Dim _lblNota2 As Label = CType(PanelSolDatos.Content.FindControl("lblNota2"), Label)
        Dim _txtNota2 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota2"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim _detalle As New DetalleIngreso_Class

        ' The fields are empty on a fresh request, so the ids are refilled from stored values. The
        ' line id converts implicitly from text because Option Strict is Off.
        If _IDDocumentoIngreso = Nothing Then
            _IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        End If
        If _IDDetalleIngreso = Nothing Then
            _IDDetalleIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")
        End If
        If _Valores.ObtieneValor(User.Identity.Name, "SolicitaEstadoCalidad") = "NO" Then
            _CtlEstadoCalidad.Text = _Valores.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
            _CtlEstadoCalidad.Visible = False
            _LblTextoEstadoCalidad.Visible = False
        End If
        If _Valores.ObtieneValor(User.Identity.Name, "SolicitaLoteProveedor") = "NO" Then
            _txtLoteProveedor.Text = _Valores.ObtieneValor(User.Identity.Name, "LoteProveedor")
            _txtLoteProveedor.Visible = False
            _lblLoteProveedor.Visible = False
        End If
        If _Valores.ObtieneValor(User.Identity.Name, "SolicitaLoteFabricante") = "NO" Then
            _txtLoteFabricante.Text = _Valores.ObtieneValor(User.Identity.Name, "LoteFabricante")
            _txtLoteFabricante.Visible = False
            _lblLoteFabricante.Visible = False
        End If
        If _Valores.ObtieneValor(User.Identity.Name, "SolicitaFechaCaducidad") = "NO" Then
            _txtFechaCaducidad.Text = _Valores.ObtieneValor(User.Identity.Name, "FechaCaducidad")
            _txtFechaCaducidad.Visible = False
            _lblFechaCaducidad.Visible = False
        End If
        ' The observation flag also controls both note fields. Note 1 and note 2 are hidden
        ' together with it but keep whatever text they had.
        If _Valores.ObtieneValor(User.Identity.Name, "SolicitaObservacion") = "NO" Then
            _txtObsDatos.Text = _Valores.ObtieneValor(User.Identity.Name, "Observacion")
            _txtObsDatos.Visible = False
            _lblObsDatos.Visible = False
            _txtNota1.Visible = False
            _lblNota1.Visible = False
            _txtNota2.Visible = False
            _lblNota2.Visible = False
        End If

        _detalle.IDDocumentoIngreso = _IDDocumentoIngreso
        _detalle.IDDetalleIngreso = _IDDetalleIngreso
        _detalle.SeleccionaProceso()

        If Not _detalle.Err Then
            ' A line at status 3 or above sets an error text and points FormaActual back to the
            ' line list, without changing the active form here.
            If _detalle.IDEstadoIngreso < 3 Then
                If _detalle.IDEstadoCalidad <> Nothing Then
                    _CtlEstadoCalidad.Text = _detalle.IDEstadoCalidad
                End If
                _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolDatos")
                Me.ActiveForm = frmSolDatos
            Else
                _LblError.Text = "El producto " & _detalle.IDProducto & " para el documento "
                _LblError.Text &= _detalle.IDDocumentoIngreso & " ya fue recibido"
                _Valores.Escribe(User.Identity.Name, "FormaActual", "frmDetalleIngreso")
            End If
        Else
            _LblError.Text = _detalle.ErrorStr
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmDetalleIngreso")
        End If
        _detalle = Nothing
    End Sub
    ''' <summary>
    ''' Loads the pending lines of the current document into the line list and sets
    ''' _nDetallesIngreso to their count. A query error or an empty result leaves the count at 0 and
    ''' sets an error text, and callers use that count to decide where to go next.
    ''' </summary>
    Private Sub _CargaDetalleIngreso()
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _objList As ObjectList = CType(PanelDetalleIngreso.Content.FindControl("olDetalleIngreso"), ObjectList)
        Dim _Lista As DataSet
        Dim _Detalle As New DetalleIngreso_Class
        Dim _Valores As New VariablesRF_Class

        _nDetallesIngreso = 0
        If _IDDocumentoIngreso = Nothing Then
            _IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
        End If
        _Detalle.IDDocumentoIngreso = _IDDocumentoIngreso
        ' Only lines pending for this receiving mode are listed, so fully received lines drop out
        ' after each receipt.
        _Lista = _Detalle.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPendientesRF)
        If Not _Detalle.Err Then
            _nDetallesIngreso = _Lista.Tables(0).Rows.Count
            If _nDetallesIngreso > 0 Then
                _objList.DataSource = _Lista
                _objList.DataBind()
            Else
                _LblError.Text = "No existen productos por recibirse para el documento"
            End If
        Else
            _LblError.Text = _Detalle.ErrorStr
        End If
        _Valores = Nothing
        _Detalle = Nothing
        If Not _Lista Is Nothing Then
            _Lista.Dispose()
            _Lista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Shows the line list when lines are still pending. When none are left, it copies the stored
    ''' dock into the dock text box instead. cmdAceptaDatos_Click relies on this when it then calls
    ''' cmdAceptaAnden_Click to list the dock's remaining documents.
    ''' </summary>
    Private Sub _ActivafrmDetalleIngreso()
        Dim _Anden As TextBox = CType(PanelSolAnden.Content.FindControl("txtIDAnden"), TextBox)
        Dim _Valores As New VariablesRF_Class

        _CargaDetalleIngreso()
        If _nDetallesIngreso > 0 Then
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmDetalleIngreso")
            Me.ActiveForm = frmDetalleIngreso
        Else
            _Anden.Text = _Valores.ObtieneValor(User.Identity.Name, "IDAnden")
        End If
    End Sub

    Private Sub _ActivafrmSolDocumentoIngreso()
        Me.ActiveForm = frmSolDocumentoIngreso
    End Sub
    ''' <summary>
    ''' Guards against stale postbacks. The form that raised the event must equal the stored
    ''' FormaActual, and the stored URL must be this page's own path. Any mismatch sets the redirect
    ''' message and returns False. Callers then show the error form, whose accept button resumes the
    ''' stored form through _errorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _Valores As New VariablesRF_Class
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim resultado As Boolean

        If _Valores.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx" Then
            _Valores.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> _Valores.Valor Then
                _LblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                resultado = False
            Else
                resultado = True
            End If
        Else
            _LblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            resultado = False
        End If

        _Valores = Nothing

        Return resultado
    End Function
    ''' <summary>
    ''' Requires the user to have exactly one warehouse and stores it as IDBodega. It also keeps the
    ''' session role and the stored IDRol in step: a missing session role is restored from the
    ''' store, and otherwise the session role is written to the store. Any row count other than one
    ''' gives the configuration message, and a failed role lookup gives the session message.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _IDUsuario As String = User.Identity.Name
        Dim _IDBodega As Long = 0
        Dim _resultado As Boolean = True
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim _ds As DataSet
        Dim _Valores As New VariablesRF_Class

        _lblError.Text = Nothing
        _UsuarioBodegaCompania.IDUsuario = _IDUsuario
        _ds = _UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not _UsuarioBodegaCompania.Err Then
            If _ds.Tables(0).Rows.Count = 1 Then
                _IDBodega = _ds.Tables(0).Rows(0).Item("IDBodega")
                _Valores.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString)
                ' The stored role is converted to Long, and that value becomes the role later
                ' passed to ValidaPermisos through the session.
                If Me.Session("Rol") = Nothing Then
                    _Valores.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _Valores.Err Then
                        Me.Session("Rol") = CType(_Valores.Valor, Long)
                    Else
                        _resultado = False
                    End If
                Else
                    _Valores.Escribe(User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If Not _resultado Then
                    _lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _resultado = False
                _lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _resultado = False
            _lblError.Text = _UsuarioBodegaCompania.ErrorStr
        End If
        _UsuarioBodegaCompania = Nothing
        _Valores = Nothing
        If Not _ds Is Nothing Then
            _ds.Dispose()
            _ds = Nothing
        End If
        Return _resultado
    End Function
    ''' <summary>
    ''' Ends the process by deleting all stored values of the user. The next visit then finds no URL
    ''' or FormaActual and starts again at the warehouse check. After that, the page redirects to
    ''' the menu.
    ''' </summary>
    Private Sub _goBack()
        Dim _Valores As New VariablesRF_Class

        _Valores.IDUsuario = User.Identity.Name
        _Valores.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub
    ''' <summary>
    ''' Maps a stored form name to the routine that shows it. "OtroProducto" behaves like
    ''' "frmDetalleIngreso", "Menu" leaves the process, and a name not listed leaves the current
    ''' form unchanged.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSolAnden"
                Me.ActiveForm = frmSolAnden
            Case "frmSolDocumentoIngreso"
                _ActivafrmSolDocumentoIngreso()
            Case "frmDetalleIngreso"
                _ActivafrmDetalleIngreso()
            Case "frmSeleccionArmado"
                _ActivafrmSeleccionArmado()
            Case "frmSolDatos"
                _ActivafrmSolDatos()
            Case "OtroProducto"
                _ActivafrmDetalleIngreso()
            Case "frmRecepcionXCodigo"
                Me.ActiveForm = frmRecepcionXCodigo
            Case "Menu"
                _goBack()
            Case "frmError"
                Me.ActiveForm = frmError
        End Select


    End Sub
    ''' <summary>
    ''' Runs when the error form is accepted. Inside this page it reopens the stored FormaActual.
    ''' When the stored URL belongs to another page, it redirects there instead.
    ''' </summary>
    Private Sub _errorResume()
        Dim _Valores As New VariablesRF_Class
        Dim URL As String

        URL = _Valores.ObtieneValor(User.Identity.Name, "URL")
        If URL = "/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx" Then
            _Valores.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(_Valores.Valor)
        Else
            RedirectToMobilePage(URL)
        End If
        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Backs out of code receiving to the line list. FormaActual is written first;
    ''' _ActivafrmDetalleIngreso writes it again only when lines remain.
    ''' </summary>
    Public Sub cmdCancelaRecepcionPorCodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmRecepcionXCodigo") Then
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmDetalleIngreso")
            _ActivafrmDetalleIngreso()
        Else
            Me.ActiveForm = frmError
        End If
        _Valores = Nothing

    End Sub
    ''' <summary>
    ''' Resolves the product from the code form and moves on to the data form. A code is tried first
    ''' as an EAN13 and then as a DUN14, while a product id with a quantity is checked directly.
    ''' Once the product is confirmed to be on the document, its configuration is loaded and the
    ''' assembly id is fixed when no choice is needed.
    ''' </summary>
    Public Sub cmdAceptaRecepcionPorCodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _CodigoEan As TextBox = CType(pnlRecepcionXCodigo.Content.FindControl("txtCodigo"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)
        Dim _lblProductoDatos As Label = CType(PanelSolDatos.Content.FindControl("lblProductoDatos"), Label)
        Dim _Cantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _lblCantidad As Label = CType(PanelSolDatos.Content.FindControl("lblCantidad"), Label)
        Dim _ArmadoEan As New Armado_Class
        Dim _Producto As New Producto_Class
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = False

        ' An invalid combination leaves resultado False, so the error form shows the message set
        ' by _ValidaDatosRecepcionPorCodigo.
        If _ValidaDatosRecepcionPorCodigo() Then
            If _CodigoEan.Text <> Nothing Then
                If _buscaPorEAN13() Then
                    resultado = True
                Else
                    ' Calling the DUN14 search overwrites any message left by the EAN13 search, so
                    ' the operator sees only the last one.
                    resultado = _buscaPorDUN14()
                End If
            Else
                resultado = _validaProducto()
            End If
        End If

        If resultado Then
            If _ValidaProductoDetalleIngreso() Then 'Se valida que el producto exista para el documento
                Dim ID As Long = CLng(_Valores.ObtieneValor(User.Identity.Name, "IDCompania"))
                Dim Producto As String = _Valores.ObtieneValor(User.Identity.Name, "IDProducto")
                ' The configuration is loaded before _VerificaSolicitaArmado, because that method
                ' reads the SolicitaArmado value written here.
                _SeleccionaConfiguracionIngreso(ID, Producto) 'Se selecciona la configuracion del producto
                _VerificaSolicitaArmado()  'Verifica si el armado esta predestinado

                _lblProductoDatos.Text = _Valores.ObtieneValor(User.Identity.Name, "NombreProducto")
                ' The quantity found or typed is copied into the data form and hidden, so
                ' _ValidaDatos and cmdAceptaDatos_Click use that value instead of a new entry.
                _Cantidad.Text = _Valores.ObtieneValor(User.Identity.Name, "Cantidad")
                _Cantidad.Visible = False
                _lblCantidad.Visible = False
                _ActivafrmSolDatos()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

        _Valores = Nothing

    End Sub
    ''' <summary>
    ''' Records one receipt from the data form. After _ValidaDatos passes, the line is reloaded and
    ''' blank observation and notes fall back to the line's own values. The quantity is then checked
    ''' against the ordered amount widened by PorcentajeReciboAdicional. Finally, the stored
    ''' SolicitaArmado value sets boxes per set and units per box before RecibeCompleto writes the
    ''' receipt.
    ''' </summary>
    Public Sub cmdAceptaDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _txtCantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _CtlEstadoCalidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtIDEstadoCalidad"), TextBox)
        Dim _txtLoteProveedor As TextBox
        Dim _txtLoteFabricante As TextBox
        Dim _txtFechaCaducidad As TextBox
        Dim _txtObservacion As TextBox
        Dim _txtNota1 As TextBox
        Dim _txtNota2 As TextBox
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Valores As New VariablesRF_Class

        _txtLoteProveedor = CType(PanelSolDatos.Content.FindControl("txtLoteProveedor"), TextBox)
        _txtLoteFabricante = CType(PanelSolDatos.Content.FindControl("txtLoteFabricante"), TextBox)
        _txtFechaCaducidad = CType(PanelSolDatos.Content.FindControl("txtFechaCaducidad"), TextBox)
        _txtObservacion = CType(PanelSolDatos.Content.FindControl("txtObservacion"), TextBox)
        _txtNota1 = CType(PanelSolDatos.Content.FindControl("txtNota1"), TextBox)
        _txtNota2 = CType(PanelSolDatos.Content.FindControl("txtNota2"), TextBox)
        '-- Fuerza que se imprima un reporte de ingresos por cada aviso.
        Me.Session("ImpresionIngreso") = "SI"
        Dim _IDArmado As Integer = -1
        Dim cajaXConj As Long
        Dim unidadxcaja As Double
        Dim _CantidadPedida As Double
        Dim _CantidadRecibida As Double
        Dim _ID_Rol As Integer

        If _ValidaDatos() Then
            Dim _IDDocumentoIngreso As String
            Dim _IDDetalleIngreso As String
            Dim _ID As Long
            Dim _detalle As New DetalleIngreso_Class
            Dim _IDAnden As Integer
            Dim _IDDestino As String = Nothing

            ' These locals shadow the page fields of the same names, and the field is updated only
            ' after a successful receipt.
            _IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
            _IDDetalleIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")
            _ID = _Valores.ObtieneValor(User.Identity.Name, "IDBodega")
            _ID_Rol = _Valores.ObtieneValor(User.Identity.Name, "IDRol")
            _IDAnden = CInt(_Valores.ObtieneValor(User.Identity.Name, "IDAnden"))

            _detalle.IDDocumentoIngreso = _IDDocumentoIngreso
            _detalle.IDDetalleIngreso = _IDDetalleIngreso
            _detalle.SeleccionaProceso()
            If Not _detalle.Err Then
                Dim _VerificacionAutomatica As String
                Dim _UbicacionAutomatica As String
                Dim _ConfirmacionAutomatica As String

                Dim _Cantidad As Double = CDbl(_txtCantidad.Text)

                Dim _IDEstadoCalidad As String = _CtlEstadoCalidad.Text.ToUpper
                Dim _LoteFabricante As String = _txtLoteFabricante.Text.Trim
                Dim _LoteProveedor As String = _txtLoteProveedor.Text.Trim
                ' Text that is not a date becomes the Date default value. IIf evaluates both
                ' branches, but neither branch has side effects here.
                Dim _FechaCaducidad As Date = IIf(IsDate(_txtFechaCaducidad.Text.Trim), _txtFechaCaducidad.Text.Trim, Nothing)
                Dim _FacturaOriginal As String = _detalle.FacturaOriginal
                Dim _FechaFactura As Date = _detalle.FechaFactura
                Dim _NumeroPartidaOriginal As Integer = _detalle.NumeroPartidaOriginal
                Dim _Observaciones As String
                If _txtObservacion.Text = Nothing Then
                    _Observaciones = _detalle.Observacion
                Else
                    _Observaciones = _txtObservacion.Text
                End If

                Dim _Nota1 As String
                If _txtNota1.Text = Nothing Then
                    _Nota1 = _detalle.Nota1
                Else
                    _Nota1 = _txtNota1.Text
                End If

                Dim _Nota2 As String
                If _txtNota2.Text = Nothing Then
                    _Nota2 = _detalle.Nota2
                Else
                    _Nota2 = _txtNota2.Text
                End If

                ' The assembly id comes from the stored value, which is -1 or -2 when no choice
                ' was asked for and the chosen assembly otherwise.
                _IDArmado = _Valores.ObtieneValor(User.Identity.Name, "IDArmado")

                ' Example: ordered 100 with porcentaje 5 gives a limit of 105. With 100 already
                ' received, entering 5 is accepted and 6 is rejected.
                Dim porcentaje As Double = _Valores.ObtieneValor(User.Identity.Name, "PorcentajeReciboAdicional")
                _CantidadPedida = _detalle.CantidadPedida * (1 + (porcentaje / 100))
                _CantidadRecibida = _detalle.CantidadRecibida
                If (_Cantidad + _CantidadRecibida) <= _CantidadPedida Then

                    _VerificacionAutomatica = _Valores.ObtieneValor(User.Identity.Name, "VerificacionAutomatica")
                    _UbicacionAutomatica = _Valores.ObtieneValor(User.Identity.Name, "UbicacionAutomatica")
                    _ConfirmacionAutomatica = _Valores.ObtieneValor(User.Identity.Name, "ConfirmacionAutomatica")
                    Dim _IDNivelImpresion As Integer = CInt(_Valores.ObtieneValor(User.Identity.Name, "IDNivelImpresion"))
                    Dim _IDTipoContenedor As Integer = CInt(_Valores.ObtieneValor(User.Identity.Name, "IDTipoContenedor"))
                    Dim _TipoContenedor As String = _Valores.ObtieneValor(User.Identity.Name, "SolicitaArmado")

                    ' Only the four listed values set the packing. For any other value, including
                    ' "SI" and "SINORIGEN", cajaXConj and unidadxcaja keep their default of 0.
                    ' Example: "CXPIGUAL1" with quantity 12 gives one box of 12 units, while
                    ' "IGUALCANTIDAD" gives 12 boxes of 1 unit.
                    Select Case _TipoContenedor
                        Case "IGUALCANTIDAD"
                            cajaXConj = CLng(_Cantidad)
                            unidadxcaja = 1
                        Case "UXCIGUAL1"
                            unidadxcaja = 1
                            cajaXConj = CLng(_Cantidad)
                        Case "CXPIGUAL1"
                            cajaXConj = 1
                            unidadxcaja = _Cantidad
                        Case "UXCYCXP1"
                            cajaXConj = 1
                            unidadxcaja = 1
                    End Select

                    ' The id text is converted to the numeric parameters of the called routines
                    ' because Option Strict is Off. When RecibeCompleto fails, it has already
                    ' shown the error form.
                    If RecibeCompleto(_ID, _IDDocumentoIngreso, _IDDetalleIngreso, _IDEstadoCalidad, _Cantidad, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _FechaFactura, _NumeroPartidaOriginal, _FechaCaducidad, _Observaciones, _Nota1, _Nota2, _VerificacionAutomatica, _UbicacionAutomatica, _ConfirmacionAutomatica, _IDNivelImpresion, _IDTipoContenedor, _IDArmado, cajaXConj, unidadxcaja, _IDDestino, _ID_Rol, _IDAnden) Then
                        Me._IDDocumentoIngreso = _IDDocumentoIngreso
                        _ActivafrmDetalleIngreso()
                        ' When the last pending line is done, the flow returns to the dock step.
                        ' It reruns the dock search with the dock that _ActivafrmDetalleIngreso
                        ' put in its text box, so the remaining documents of that dock are listed.
                        If _nDetallesIngreso = 0 Then
                            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolAnden")
                            cmdAceptaAnden_Click(sender, e)
                        End If
                    End If
                Else
                    _LblError.Text = "La cantidad no puede ser mayor a la cantidad pedida.."
                    Me.ActiveForm = frmError
                End If
            Else
                _LblError.Text = _detalle.ErrorStr
                Me.ActiveForm = frmError
            End If
            _detalle = Nothing
        End If
        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Goes back one step from the data form: to the assembly list when the configuration asks for
    ''' a choice, and otherwise to the line list.
    ''' </summary>
    Public Sub cmdCancelaDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmSolDatos") Then
            If _Valores.ObtieneValor(User.Identity.Name, "SolicitaArmado") = "SI" Then
                Me.ActivaPantalla("frmSeleccionArmado")
            Else
                _ActivafrmDetalleIngreso()
            End If
        Else
            Me.ActiveForm = frmError
        End If
        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Switches from the line list to code receiving. FormaActual is written before the form is
    ''' cleared and shown, so a later postback from that form passes _ValidaForma.
    ''' </summary>
    Public Sub cmdRecepcionPorCodigo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmDetalleIngreso") Then
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmRecepcionXCodigo")
            _LimpiaControles("frmRecepcionXCodigo")
            _ActivaForma("frmRecepcionXCodigo")
        Else
            Me.ActiveForm = frmError
        End If
        _Valores = Nothing

    End Sub

    ''' <summary>
    ''' Returns from the line list to document selection, which keeps the list it already bound.
    ''' </summary>
    Public Sub cmdCancelaDetalleIngreso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmDetalleIngreso") Then
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")
            _LimpiaControles("frmSolDocumentoIngreso")
            _ActivafrmSolDocumentoIngreso()
        Else
            Me.ActiveForm = frmError
        End If

        _Valores = Nothing

    End Sub
    ''' <summary>
    ''' Adds the selection command only when the list has none with that name yet, so repeated
    ''' show-commands events do not add it twice.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        With CType(PanelDetalleIngreso.Content.FindControl("olDetalleIngreso"), ObjectList).Commands
            If .IndexOf(cmdSelDetalleIngreso.Name) < 0 Then .Add(cmdSelDetalleIngreso)
        End With
    End Sub
    ''' <summary>
    ''' Handles the choice of a pending line. Values are read by position from the bound row: item 0
    ''' is the name, 1 the product id, 3 the line id and 4 the company. These positions must
    ''' therefore match the column order of the pending-lines query.
    ''' </summary>
    Public Sub olDetalleIngreso_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim _lblProducto As Label = CType(PanelSeleccionArmado.Content.FindControl("lblProductoArmado"), Label)
        Dim _lblProductoDatos As Label = CType(PanelSolDatos.Content.FindControl("lblProductoDatos"), Label)
        Dim _Cantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _lblCantidad As Label = CType(PanelSolDatos.Content.FindControl("lblCantidad"), Label)
        Dim _Valores As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            _Valores.Escribe(User.Identity.Name, "IDCompania", Trim(e.ListItem.Item(4)))
            _Valores.Escribe(User.Identity.Name, "IDDetalleIngreso", Trim(e.ListItem.Item(3)))
            _Valores.Escribe(User.Identity.Name, "IDProducto", Trim(e.ListItem.Item(1)))
            _lblProducto.Text = Trim(e.ListItem.Item(1)) & " " & Trim(e.ListItem.Item(0))
            _lblProductoDatos.Text = Trim(e.ListItem.Item(1)) & " " & Trim(e.ListItem.Item(0))
            ' The quantity field is shown again, because code receiving may have hidden it for an
            ' earlier product.
            _lblCantidad.Visible = True
            _Cantidad.Visible = True
            ' The assembly step opens only when a configuration could be loaded. Otherwise
            ' _SeleccionaConfiguracionIngreso has already shown the error form.
            If _SeleccionaConfiguracionIngreso(CLng(Trim(e.ListItem.Item(4))), Trim(e.ListItem.Item(1))) Then
                _ActivaForma("frmSeleccionArmado")
            End If
        End If
        _Valores = Nothing
    End Sub


    ''' <summary>
    ''' Returns from document selection to the dock form and clears the dock first.
    ''' </summary>
    Public Sub cmdCancelaDocumentoIngreso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class
        If _ValidaForma("frmSolDocumentoIngreso") Then
            _LimpiaControles("frmSolAnden")
            _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolAnden")
            Me.ActivaPantalla("frmSolAnden")
        Else
            Me.ActiveForm = frmError
        End If

        _Valores = Nothing
    End Sub
    Public Sub ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    ''' <summary>
    ''' Leaves the module from the no-access form without deleting any stored values.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=AndenPatio")
    End Sub

    ''' <summary>
    ''' Rebuilds the list commands on every request. Only on the first request does it check
    ''' permission, claim the stored URL for this page and resume the stored FormaActual. Postbacks
    ''' skip all of this and are handled by the command handlers.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Valores As New VariablesRF_Class

        cmdSelDetalleIngreso = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelArmado = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelDocumento = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisos(True) Then
                _Valores.SeleccionaProceso(User.Identity.Name, "URL")
                If Not _Valores.Err Then
                    If _Valores.Valor <> Nothing Then
                        ' A stored URL of another page means the user's stored process stands
                        ' there, so the user is sent to it.
                        If _Valores.Valor <> "/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx" Then
                            RedirectToMobilePage(_Valores.Valor)
                        End If
                    End If
                End If
                _Valores.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx")

                ' A failed FormaActual lookup means no process is under way. The user starts at
                ' the dock form after the warehouse check. A failed check goes to the error form
                ' with FormaActual set to Menu, so accepting the error leaves the module.
                _Valores.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not _Valores.Err Then
                    _ActivaForma(_Valores.Valor)
                Else
                    If Not _usuarioBodega() Then
                        _Valores.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolAnden")
                        _LimpiaControles("frmSolAnden")
                        Me.ActiveForm = frmSolAnden
                    End If
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If
        _Valores = Nothing
        ' Runs during Load, before any postback command handler changes the active form.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub


    ''' <summary>
    ''' Lists the pending intake documents for the typed dock in the stored warehouse. It first
    ''' counts pending receptions for that dock and shows an error when there are none. Otherwise it
    ''' takes the dock's reception, binds its pending documents, and stores the dock and the next
    ''' FormaActual. cmdAceptaDatos_Click also calls it once a document has no pending lines left.
    ''' </summary>
    Public Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Anden As TextBox = CType(PanelSolAnden.Content.FindControl("txtIDAnden"), TextBox)
        Dim _listDoctos As ObjectList = CType(PanelSolDocumentoIngreso.Content.FindControl("olDocumentoIngreso"), ObjectList)
        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim _RecepcionTransporte As New RecepcionTransporte_Class
        Dim RecepcionesPendientes As Long
        Dim _Valores As New VariablesRF_Class

        _RecepcionTransporte.IDBodega = CInt(_Valores.ObtieneValor(User.Identity.Name, "IDBodega"))
        _RecepcionTransporte.IDAnden = CInt(_Anden.Text)
        RecepcionesPendientes = _RecepcionTransporte.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)

        If Not _RecepcionTransporte.Err Then
            If RecepcionesPendientes > 0 Then
                _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                If Not _RecepcionTransporte.Err Then
                    ' The documents are sorted by document id in ascending order, using the column
                    ' name the data class expects.
                    _RecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
                    _RecepcionDoctoIngreso.TipoOrdena = "ASC"
                    _RecepcionDoctoIngreso.IDRecepcionTransporte = _RecepcionTransporte.IDRecepcionTransporte
                    Dim _ds As DataSet = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionPendientes)
                    If Not _RecepcionDoctoIngreso.Err Then
                        _listDoctos.DataSource = _ds
                        _listDoctos.DataBind()
                        _Valores.Escribe(User.Identity.Name, "IDAnden", _Anden.Text)
                        _Valores.Escribe(User.Identity.Name, "FormaActual", "frmSolDocumentoIngreso")
                        _LimpiaControles("frmSolDocumentoIngreso")
                        _ActivafrmSolDocumentoIngreso()
                    Else
                        Me.ActiveForm = frmError
                        _LblError.Text = _RecepcionDoctoIngreso.ErrorStr
                    End If
                Else
                    Me.ActiveForm = frmError
                    _LblError.Text = _RecepcionTransporte.ErrorStr
                End If
            Else
                Me.ActiveForm = frmError
                _LblError.Text = "No hay documento(s) asociado(s) al anden seleccionado"
            End If
        End If
        _Valores = Nothing
        _RecepcionTransporte = Nothing
        _RecepcionDoctoIngreso = Nothing
    End Sub

    Public Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmSolAnden") Then
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If


        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Handles the choice of a document. Item 0 is the document id, 2 the intake type and 9 the
    ''' company, by position in the bound row. _SeleccionaConfiguracionIngreso uses the intake type
    ''' later when no product-level configuration exists.
    ''' </summary>
    Public Sub olDocumentoIngreso_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim _Valores As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            _Valores.Escribe(User.Identity.Name, "IDDocumentoIngreso", Trim(e.ListItem.Item(0)))
            _Valores.Escribe(User.Identity.Name, "IDCompania", Trim(e.ListItem.Item(9)))
            _Valores.Escribe(User.Identity.Name, "IDTipoIngreso", Trim(e.ListItem.Item(2)))
            _IDDocumentoIngreso = Trim(e.ListItem.Item(0))
            _ActivafrmDetalleIngreso()
        End If
        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Adds the selection command to the document list each time the list asks for its commands.
    ''' </summary>
    Public Sub addCommandDocumento(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        CType(PanelSolDocumentoIngreso.Content.FindControl("olDocumentoIngreso"), ObjectList).Commands.Add(cmdSelDocumento)
    End Sub


    ''' <summary>
    ''' Handles the choice of an assembly, taken from item 1 of the row. Both id fields are set
    ''' before _LimpiaControles, because its frmSolDatos case reads them to pre-fill the stored line
    ''' values.
    ''' </summary>
    Public Sub olArmados_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim _textbox As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)

        Dim _Valores As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            _IDDocumentoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDocumentoIngreso")
            _Valores.Escribe(User.Identity.Name, "IDArmado", Trim(e.ListItem.Item(1)))
            _IDDetalleIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDDetalleIngreso")
            _textbox.Text = Trim(e.ListItem.Item(1))
            _LimpiaControles("frmSolDatos")
            _ActivafrmSolDatos()
        End If
        _Valores = Nothing
    End Sub

    Public Sub addCommandArmados(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        CType(PanelSeleccionArmado.Content.FindControl("olArmados"), ObjectList).Commands.Add(cmdSelArmado)
    End Sub

    ''' <summary>
    ''' Leaves the assembly list and returns to the pending lines of the same document.
    ''' </summary>
    Public Sub cmdCancelaArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _Valores As New VariablesRF_Class

        If _ValidaForma("frmSeleccionArmado") Then
            _ActivafrmDetalleIngreso()
        Else
            Me.ActiveForm = frmError
        End If
        _Valores = Nothing
    End Sub

    ''' <summary>
    ''' Opens the assembly step. With SolicitaArmado "SI" the operator must pick one of the
    ''' product's assemblies, and an empty or failed load shows the error form. For any other value
    ''' the assembly id is fixed as in _VerificaSolicitaArmado and the flow goes straight to the
    ''' data form.
    ''' </summary>
    Private Sub _ActivafrmSeleccionArmado()

        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Armado As Label = CType(PanelSolDatos.Content.FindControl("lblArmadoID"), Label)

        Dim _Valores As New VariablesRF_Class
        Dim _Usuario As String = User.Identity.Name.Trim
        Dim strSolicitaArmado As String

        _LblError.Text = Nothing
        strSolicitaArmado = _Valores.ObtieneValor(User.Identity.Name, "SolicitaArmado")
        If strSolicitaArmado = "SI" Then
            If _CargaArmados() Then
                _Valores.Escribe(_Usuario, "FormaActual", "frmSeleccionArmado")
                Me.ActiveForm = frmSeleccionArmado
            Else
                _ActivaForma("frmError")
            End If
        Else
            If (strSolicitaArmado = "SINORIGEN") Then
                _Valores.Escribe(User.Identity.Name, "IDArmado", "-2")
                _Armado.Text = "-2"
            Else
                _Valores.Escribe(User.Identity.Name, "IDArmado", "-1")
                _Armado.Text = "-1"
            End If
            _LimpiaControles("frmSolDatos")
            _ActivafrmSolDatos()
        End If

        _Valores = Nothing

    End Sub
    ''' <summary>
    ''' Binds the assemblies of the stored company and product to the assembly list. It returns True
    ''' only when at least one assembly exists. A missing stored warehouse stops the load, and the
    ''' DataSet is disposed after binding.
    ''' </summary>
    Private Function _CargaArmados() As Boolean
        Dim _objList As ObjectList = CType(PanelSeleccionArmado.Content.FindControl("olArmados"), ObjectList)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _Valores As New VariablesRF_Class
        Dim _Armado As New Armado_Class
        Dim _Lista As DataSet
        Dim _Compania As Long
        Dim _Producto As String
        Dim resultado As Boolean = False

        _Valores.SeleccionaProceso(User.Identity.Name, "IDBodega")
        ' The plain And evaluates both sides. The branch runs only when there is no lookup error
        ' and a warehouse value is present.
        If Not _Valores.Err And _Valores.Valor <> Nothing Then
            _Compania = _Valores.ObtieneValor(User.Identity.Name, "IDCompania")
            _Producto = Trim(_Valores.ObtieneValor(User.Identity.Name, "IDProducto"))
            _Armado.IDCompania = _Compania
            _Armado.IDProducto = _Producto
            'Sólo se obtendrán los artículos pertenecientes al producto
            Try
                ' Exceptions from the query or the binding are caught below and turned into the
                ' error text, so the caller receives False rather than an unhandled error.
                _Lista = _Armado.Selecciona(Armado_Class.TipoConsulta.PorProductoXUxCyCxC)

                If Not _Armado.Err Then
                    If _Lista.Tables(0).Rows.Count > 0 Then
                        _objList.DataSource = _Lista
                        _objList.DataBind()
                        resultado = True
                    Else
                        _LblError.Text = "El producto no tiene armado"
                    End If
                Else
                    _LblError.Text = _Armado.ErrorStr
                End If
            Catch ex As Exception

                _LblError.Text = ex.Message
            End Try

        Else
            _LblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        _Armado = Nothing
        _Valores = Nothing
        If Not _Lista Is Nothing Then
            _Lista.Dispose()
            _Lista = Nothing
        End If

        Return resultado

    End Function

    ''' <summary>
    ''' Loads the receiving settings into the stored values that later steps read. A configuration
    ''' for the company, warehouse and product takes precedence. When that one cannot be loaded, the
    ''' intake configuration for the company, warehouse and the document's intake type is used. Both
    ''' branches write the same fifteen keys, so later readers need not know which one applied.
    ''' </summary>
    Private Function _SeleccionaConfiguracionIngreso(ByRef _IDCompania As Long, ByRef _IDProducto As String) As Boolean
        Dim _lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _ConfiguracionProducto As New ConfiguracionProductoIngreso_Class
        Dim _ConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim _Valores As New VariablesRF_Class
        Dim resultado As Boolean = True

        Dim _IDBodega As Long = _Valores.ObtieneValor(User.Identity.Name, "IDBodega")
        _ConfiguracionProducto.IDCompania = _IDCompania
        _ConfiguracionProducto.IDBodega = _IDBodega
        _ConfiguracionProducto.IDProducto = _IDProducto
        _ConfiguracionProducto.SeleccionaProceso()

        If Not _ConfiguracionProducto.Err Then
            _Valores.Escribe(User.Identity.Name, "VerificacionAutomatica", _ConfiguracionProducto.VerificacionAutomatica)
            _Valores.Escribe(User.Identity.Name, "UbicacionAutomatica", _ConfiguracionProducto.UbicacionAutomatica)
            _Valores.Escribe(User.Identity.Name, "ConfirmacionAutomatica", _ConfiguracionProducto.ConfirmacionAutomatica)
            _Valores.Escribe(User.Identity.Name, "IDNivelImpresion", CStr(_ConfiguracionProducto.IDNivelImpresion))
            _Valores.Escribe(User.Identity.Name, "IDTipoContenedor", CStr(_ConfiguracionProducto.IDTipoContenedor))
            _Valores.Escribe(User.Identity.Name, "PorcentajeReciboAdicional", CStr(_ConfiguracionProducto.PorcentajeReciboAdicional))
            _Valores.Escribe(User.Identity.Name, "SolicitaArmado", _ConfiguracionProducto.SolicitaArmado)
            _Valores.Escribe(User.Identity.Name, "SolicitaEstadoCalidad", _ConfiguracionProducto.SolicitaEstadoCalidad)
            _Valores.Escribe(User.Identity.Name, "IDEstadoCalidad", _ConfiguracionProducto.IDEstadoCalidad)
            _Valores.Escribe(User.Identity.Name, "SolicitaLoteProveedor", _ConfiguracionProducto.SolicitaLoteProveedor)
            _Valores.Escribe(User.Identity.Name, "SolicitaLoteFabricante", _ConfiguracionProducto.SolicitaLoteFabricante)
            _Valores.Escribe(User.Identity.Name, "SolicitaFechaCaducidad", _ConfiguracionProducto.SolicitaFechaCaducidad)
            _Valores.Escribe(User.Identity.Name, "SolicitaObservacion", _ConfiguracionProducto.SolicitaObservacion)
            _Valores.Escribe(User.Identity.Name, "VerificaFechaCaducidad", _ConfiguracionProducto.VerificaFechaCaducidad)
            _Valores.Escribe(User.Identity.Name, "DiasCaducidad", CStr(_ConfiguracionProducto.DiasCaducidad))
        Else
            ' The intake type comes from the value stored in olDocumentoIngreso_command. Only when
            ' this fallback also fails does the method return False and show the error form.
            _ConfiguracionIngreso.IDCompania = _IDCompania
            _ConfiguracionIngreso.IDBodega = _IDBodega
            _ConfiguracionIngreso.IDTipoIngreso = _Valores.ObtieneValor(User.Identity.Name, "IDTipoIngreso")
            _ConfiguracionIngreso.SeleccionaProceso()
            If Not _ConfiguracionIngreso.Err Then
                _Valores.Escribe(User.Identity.Name, "VerificacionAutomatica", _ConfiguracionIngreso.VerificacionAutomatica)
                _Valores.Escribe(User.Identity.Name, "UbicacionAutomatica", _ConfiguracionIngreso.UbicacionAutomatica)
                _Valores.Escribe(User.Identity.Name, "ConfirmacionAutomatica", _ConfiguracionIngreso.ConfirmacionAutomatica)
                _Valores.Escribe(User.Identity.Name, "IDNivelImpresion", CStr(_ConfiguracionIngreso.IDNivelImpresion))
                _Valores.Escribe(User.Identity.Name, "IDTipoContenedor", CStr(_ConfiguracionIngreso.IDTipoContenedor))
                _Valores.Escribe(User.Identity.Name, "PorcentajeReciboAdicional", CStr(_ConfiguracionIngreso.PorcentajeReciboAdicional))
                _Valores.Escribe(User.Identity.Name, "SolicitaArmado", _ConfiguracionIngreso.SolicitaArmado)
                _Valores.Escribe(User.Identity.Name, "SolicitaEstadoCalidad", _ConfiguracionIngreso.SolicitaEstadoCalidad)
                _Valores.Escribe(User.Identity.Name, "IDEstadoCalidad", _ConfiguracionIngreso.IDEstadoCalidad)
                _Valores.Escribe(User.Identity.Name, "SolicitaLoteProveedor", _ConfiguracionIngreso.SolicitaLoteProveedor)
                _Valores.Escribe(User.Identity.Name, "SolicitaLoteFabricante", _ConfiguracionIngreso.SolicitaLoteFabricante)
                _Valores.Escribe(User.Identity.Name, "SolicitaFechaCaducidad", _ConfiguracionIngreso.SolicitaFechaCaducidad)
                _Valores.Escribe(User.Identity.Name, "SolicitaObservacion", _ConfiguracionIngreso.SolicitaObservacion)
                _Valores.Escribe(User.Identity.Name, "VerificaFechaCaducidad", _ConfiguracionIngreso.VerificaFechaCaducidad)
                _Valores.Escribe(User.Identity.Name, "DiasCaducidad", CStr(_ConfiguracionIngreso.DiasCaducidad))
            Else
                _lblError.Text = _ConfiguracionIngreso.ErrorStr
                Me.ActiveForm = frmError
                resultado = False
            End If
        End If
        _Valores = Nothing
        _ConfiguracionIngreso = Nothing
        _ConfiguracionProducto = Nothing
        Return resultado

    End Function
    ''' <summary>
    ''' Finds the location tied to the warehouse and dock and returns it through _IDUbicacion. On
    ''' failure it shows the error form.
    ''' </summary>
    Private Function Ubicacion(ByRef _IDbodega As Integer, ByRef _IDAnden As Integer, ByRef _IDUbicacion As Long) As Boolean
        Dim _lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim _UbicacionAnden As New UbicacionAnden_Class
        Dim resultado As Boolean = False

        _UbicacionAnden.IDBodega = _IDbodega
        _UbicacionAnden.IDAnden = _IDAnden
        _UbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
        If _UbicacionAnden.Err Then
            _lblError.Text = _UbicacionAnden.ErrorStr
            Me.ActiveForm = frmError
        Else
            resultado = True
            _IDUbicacion = _UbicacionAnden.IDUbicacion
        End If

        _UbicacionAnden = Nothing

        Return resultado

    End Function
    ''' <summary>
    ''' Records the receipt at the dock's location. TipoIngreso chooses the intake routine, and
    ''' success is judged by the error flag of the Ingreso instance that is passed to it. On success
    ''' the data fields are cleared for the next entry. When the location lookup fails, the method
    ''' returns False with the error form already shown.
    ''' </summary>
    Private Function RecibeCompleto(ByRef _IDBodega As Long, ByRef _IDDocumentoIngreso As String, ByRef _IDDetalleIngreso As String, ByRef _IDEstadoCalidad As String, ByVal _Cantidad As Double, _
                                   ByRef _LoteFabricante As String, ByRef _LoteProveedor As String, ByRef _FacturaOriginal As String, ByVal _FechaFactura As Date, ByRef _NumeroPartidaOriginal As Integer, ByRef _FechaCaducidad As Date, _
                                   ByRef _Observacion As String, ByRef _Nota1 As String, ByRef _Nota2 As String, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String, _
                                   ByRef _ConfirmacionAutomatica As String, ByRef _IDNivelImpresionEtiqueta As Integer, ByRef _IDTipoContenedor As Integer, ByRef _IDArmado As Integer, ByRef _CajaXConjunto As Long, ByRef _UnidadXCaja As Double, ByRef _IDDestino As String, ByRef _IDRol As Integer, ByRef _IDAnden As Integer) As Boolean

        Dim _txtObservacion As TextBox = CType(PanelSolDatos.Content.FindControl("txtObservacion"), TextBox)
        Dim _txtNota1 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota1"), TextBox)
        Dim _txtNota2 As TextBox = CType(PanelSolDatos.Content.FindControl("txtNota2"), TextBox)
        Dim _txtCantidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtCantidad"), TextBox)
        Dim _txtLoteProveedor As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim _txtLoteFabricante As TextBox = CType(PanelSolDatos.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim _txtFechaCaducidad As TextBox = CType(PanelSolDatos.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim _LblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim _Ingreso As New Ingreso_Class
        Dim usuario As String = User.Identity.Name
        Dim _IDUbicacion As Long
        Dim resultado As Boolean = False
        Dim _TipoMensaje As Integer

        If Ubicacion(_IDBodega, _IDAnden, _IDUbicacion) Then

            TipoIngreso(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, usuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje, _VerificacionAutomatica, _UbicacionAutomatica, _ConfirmacionAutomatica, _IDDestino)
            ' The same Ingreso instance is handed to TipoIngreso by reference, so any error the
            ' intake routines record is visible here.
            If Not _Ingreso.Err Then
                resultado = True
                _txtObservacion.Text = Nothing
                _txtNota1.Text = Nothing
                _txtNota2.Text = Nothing
                _txtCantidad.Text = Nothing
                _txtLoteProveedor.Text = Nothing
                _txtLoteFabricante.Text = Nothing
                _txtFechaCaducidad.Text = Nothing
            Else
                _LblError.Text = _Ingreso.ErrorStr
                Me.ActiveForm = frmError
            End If
        End If

        _Ingreso = Nothing

        Return resultado
    End Function
    ''' <summary>
    ''' Chooses the intake routine from the three automation flags. VerificacionAutomatica "NO"
    ''' creates a plain detail and sets message type 1. "SI" with UbicacionAutomatica "NO" adds
    ''' verification and sets type 2. "SI" with "SI" adds placing and sets type 3 when
    ''' ConfirmacionAutomatica is "NO", and adds confirmation with type 4 otherwise. Other flag
    ''' values call no routine.
    ''' </summary>
    Private Sub TipoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, _
                            ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, _
                            ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, _
                            ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
                            ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String, ByRef _ConfirmacionAutomatica As String, ByRef _IDDestino As String)
        Dim _Incidencia As String = Nothing

        ' The line id arrives as text from cmdAceptaDatos_Click and is converted to Integer at
        ' this call.
        If _VerificacionAutomatica = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _Incidencia, _IDDestino, _CajaXConjunto, _UnidadXCaja, Nothing)
            _TipoMensaje = 1
        End If


        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
        End If

        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            Else
                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, _Ingreso, _TipoMensaje)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Creates the detail with verification but without placing, and sets message type 2.
    ''' </summary>
    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
                                ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, _
                                ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
                                ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
        _TipoMensaje = 2
    End Sub

    ''' <summary>
    ''' Creates the detail with verification and placing, and sets message type 3.
    ''' </summary>
    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
            ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, _
            ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
            ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja)
        _TipoMensaje = 3
    End Sub

    ''' <summary>
    ''' Creates the detail with verification, placing and confirmation, and sets message type 4.
    ''' </summary>
    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, _
        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String, ByVal _Nota1 As String, ByVal _Nota2 As String, ByVal _Cantidad As Double, _
        ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double, _
        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _Observacion, _Nota1, _Nota2, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _CajaXConjunto, _UnidadXCaja, Nothing)
        _TipoMensaje = 4
    End Sub

End Class
