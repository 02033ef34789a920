' Edits one product-substitution rule (base product, substitute product, priority, two
' substitution factors and a date range) and applies it as a block to every destination checked in
' a grid. The first load picks add or edit mode from four query-string keys, checks permissions
' and fills the grid of destinations. In edit mode it also loads the existing record into the text
' boxes. On Accept or Delete, RecorreDestino walks the checked grid rows and calls Actualiza once
' per destination, passing start and end flags and one shared transaction object through
' ProductoSustituto_Class.ProcesaBloque, then makes one closing call. Success either clears the
' form for another entry or redirects to the listing page.
Imports System.Web.UI.WebControls

Public Class ProductoSustituto_ABCBloque
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProductoBase As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProductoBase As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProductoSustituto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProductoSustituto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPrioridad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFactorSustitucionA As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFactorSustitucionB As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicio As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaFin As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdProductoBase As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProductoSustituto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaInicio As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFin As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAceptar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdBorrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Button1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Grid of destinations; RecorreDestino reads the destination ID from the first cell of each
    ''' row and a CheckBox from its last column.
    ''' </summary>
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' Holds the sort field name that InicializaForma applies to the destination query.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Chosen operation, passed unchanged to ProcesaBloque and used by RecorreDestino to pick the
    ''' result message and what happens next.
    ''' </summary>
    Private Enum TipoOperacion
        Agrega
        Modifica
        Elimina
    End Enum

    ''' <summary>
    ''' Clears every editable field but keeps the company, then rebinds the destination grid; called
    ''' after a successful add so another rule can be entered for the same company.
    ''' </summary>
    Private Sub Inicializa()

        txtIDProductoBase.Text = Nothing
        txtNombreProductoBase.Text = Nothing
        txtIDProductoSustituto.Text = Nothing
        txtNombreProductoSustituto.Text = Nothing
        txtPrioridad.Text = Nothing
        txtFactorSustitucionA.Text = Nothing
        txtFactorSustitucionB.Text = Nothing
        txtFechaInicio.Text = Nothing
        txtFechaFin.Text = Nothing

        InicializaForma()

    End Sub

    ''' <summary>
    ''' Copies the editable values from the text boxes onto the business object; key fields are set
    ''' separately by Actualiza because their source depends on the operation.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _ProductoSustituto As ProductoSustituto_Class)

        _ProductoSustituto.Prioridad = txtPrioridad.Text
        _ProductoSustituto.FactorSustitucionA = txtFactorSustitucionA.Text
        _ProductoSustituto.FactorSustitucionB = txtFactorSustitucionB.Text

        _ProductoSustituto.FechaInicio = ConvierteFecha(txtFechaInicio.Text)
        _ProductoSustituto.FechaFin = ConvierteFecha(txtFechaFin.Text)

    End Sub

    ''' <summary>
    ''' Runs one step of the block operation for a single destination and returns False after
    ''' showing the object's error text. When _FinTransaccion is "NO" the object gets the form
    ''' values and its key; when it is "SI" nothing is assigned, and the new object carries only the
    ''' flags and the shared _TransaccionDB. That object is passed ByRef, so whatever ProcesaBloque
    ''' leaves in it is seen by the next call.
    ''' </summary>
    Private Function Actualiza(ByVal sIDDestino As String, _
                               ByVal bTipoOperacion As TipoOperacion, _
                               ByVal _InicioTransaccion As String, _
                               ByVal _FinTransaccion As String, _
                               ByRef _TransaccionDB As Object) As Boolean

        Dim _ProductoSustituto As New ProductoSustituto_Class

        If _FinTransaccion = "NO" Then
            AsignaPropiedades(_ProductoSustituto)
            Select Case bTipoOperacion
                ' In add mode the company comes from txtIDCompania and the product keys come from
                ' the text boxes, trimmed.
                Case TipoOperacion.Agrega
                    If _FinTransaccion = "NO" Then
                        _ProductoSustituto.IDDestino = sIDDestino
                        _ProductoSustituto.IDCompania = txtIDCompania.Text
                        _ProductoSustituto.IDProductoBase = txtIDProductoBase.Text.Trim
                        _ProductoSustituto.IDProductoSustituto = txtIDProductoSustituto.Text.Trim
                    End If
                ' Edit and delete take the key from the query string instead of the text boxes,
                ' which InhabilitaModifica has locked, so the key sent is the one the page was
                ' opened with.
                Case TipoOperacion.Modifica
                    If _FinTransaccion = "NO" Then
                        _ProductoSustituto.IDDestino = sIDDestino
                        _ProductoSustituto.IDCompania = Me.Request.QueryString.Get("IDCompania")
                        _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
                        _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim
                    End If
                Case TipoOperacion.Elimina
                    If _FinTransaccion = "NO" Then
                        _ProductoSustituto.IDDestino = sIDDestino
                        _ProductoSustituto.IDCompania = Me.Request.QueryString.Get("IDCompania")
                        _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
                        _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim
                    End If
                Case Else

            End Select
        End If

        _ProductoSustituto.ProcesaBloque(_InicioTransaccion, bTipoOperacion, _FinTransaccion, _TransaccionDB)
        If _ProductoSustituto.Err Then
            DisplayError(Me, _ProductoSustituto.ErrorStr)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Calls Actualiza for each checked destination and stops at the first failure. The first call
    ''' sends start "SI" and later ones send "NO"; after the loop, one extra closing call with end
    ''' "SI" is made only if every call succeeded. Example: checked IDs 4, 7 and 9 give calls (4,
    ''' SI, NO), (7, NO, NO), (9, NO, NO) and then (9, NO, SI); if 7 fails the loop exits and no
    ''' closing call is made.
    ''' </summary>
    Private Sub RecorreDestino(ByVal bTipoOperacion As TipoOperacion)

        Dim i As Long
        Dim iCount As Long = Me.DGDatos.Items.Count
        Dim _IDDestino As String

        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB As Object

        Dim _CheckBox As CheckBox
        Dim _ExisteMarcados As Boolean = False
        Dim _Resultado As Boolean = False

        For i = 0 To iCount - 1
            ' Expects the last column's cell to hold the CheckBox as its second child control; a
            ' different template layout makes this cast fail.
            _CheckBox = CType(DGDatos.Items(i).Cells(DGDatos.Columns.Count - 1).Controls(1), CheckBox)
            If _CheckBox.Checked Then
                _ExisteMarcados = True
                ' The destination ID is the text of the first cell; the last one seen is reused
                ' for the closing call.
                _IDDestino = DGDatos.Items(i).Cells(0).Text
                _Resultado = Actualiza(_IDDestino, bTipoOperacion, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If _Resultado = True Then
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "NO"
                Else
                    _Resultado = False
                    Exit For
                End If
            End If

        Next i

        ' With no checked rows nothing is sent and the user is asked to pick at least one
        ' destination.
        If _ExisteMarcados = True Then
            If _Resultado = True Then
                _InicioTransaccion = "NO"
                _FinTransaccion = "SI"
                _Resultado = Actualiza(_IDDestino, bTipoOperacion, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If _Resultado = True Then
                    Select Case bTipoOperacion
                        Case TipoOperacion.Agrega
                            DisplayMsg(Me, "Agrega", "Información agregada")
                            Inicializa()
                        Case TipoOperacion.Modifica
                            DisplayMsg(Me, "Modifica", "Información modificada")
                            ' After an edit or a delete the page goes to the listing page instead
                            ' of staying on the form.
                            Response.Redirect("/LORSANIX/Catalogos/ProductoSustituto.aspx")
                        Case TipoOperacion.Elimina
                            DisplayMsg(Me, "Elimina", "Información eliminada")
                            Response.Redirect("/LORSANIX/Catalogos/ProductoSustituto.aspx")
                        Case Else
                    End Select
                End If
            End If
        Else
            DisplayMsg(Me, "Producto sustituto", "Seleccionar al menos un destino")
        End If

    End Sub

    ''' <summary>
    ''' Fills the text boxes from a loaded record, including the display names for the company and
    ''' both products; dates go back to text through ConvierteFecha.
    ''' </summary>
    Private Sub AsignaControles(ByVal _ProductoSustituto As ProductoSustituto_Class)

        txtIDCompania.Text = _ProductoSustituto.IDCompania
        txtNombreCompania.Text = _ProductoSustituto.NombreCompania
        txtIDProductoBase.Text = _ProductoSustituto.IDProductoBase
        txtNombreProductoBase.Text = _ProductoSustituto.NombreProductoBase
        txtIDProductoSustituto.Text = _ProductoSustituto.IDProductoSustituto
        txtNombreProductoSustituto.Text = _ProductoSustituto.NombreProductoSustituto

        txtPrioridad.Text = _ProductoSustituto.Prioridad
        txtFactorSustitucionA.Text = _ProductoSustituto.FactorSustitucionA
        txtFactorSustitucionB.Text = _ProductoSustituto.FactorSustitucionB

        txtFechaInicio.Text = ConvierteFecha(_ProductoSustituto.FechaInicio)
        txtFechaFin.Text = ConvierteFecha(_ProductoSustituto.FechaFin)

    End Sub

    ''' <summary>
    ''' Loads the record named by the four query-string keys with SeleccionaProceso and shows it, or
    ''' shows the object's error text and leaves the fields as they are.
    ''' </summary>
    Private Sub refreshCampos()

        Dim _ProductoSustituto As New ProductoSustituto_Class

        _ProductoSustituto.IDDestino = Me.Request.QueryString.Get("IDDestino").Trim

        _ProductoSustituto.IDCompania = Me.Request.QueryString.Get("IDCompania")
        _ProductoSustituto.IDProductoBase = Me.Request.QueryString.Get("IDProductoBase").Trim
        _ProductoSustituto.IDProductoSustituto = Me.Request.QueryString.Get("IDProductoSustituto").Trim

        _ProductoSustituto.SeleccionaProceso()

        If _ProductoSustituto.Err Then
            DisplayError(Me, _ProductoSustituto.ErrorStr)
        Else
            AsignaControles(_ProductoSustituto)
        End If

        _ProductoSustituto = Nothing

    End Sub

    ''' <summary>
    ''' Read-only detail view: hides both action buttons and the date pickers and makes the value
    ''' fields uneditable.
    ''' </summary>
    Private Sub InhabilitaDetalle()
        cmdAceptar.Visible = False
        cmdBorrar.Visible = False

        NoEditable(txtPrioridad)
        NoEditable(txtFactorSustitucionA)
        NoEditable(txtFactorSustitucionB)

        NoEditable(txtFechaInicio)
        cmdFechaInicio.Visible = False

        NoEditable(txtFechaFin)
        cmdFechaFin.Visible = False

    End Sub

    ''' <summary>
    ''' Edit mode: the base and substitute product keys are locked and their lookup buttons hidden
    ''' because they identify the record; with Detalle=SI the rest of the form is locked too.
    ''' </summary>
    Private Sub InhabilitaModifica()

        cmdBorrar.Disabled = False


        NoEditable(txtIDProductoBase)
        cmdProductoBase.Visible = False

        NoEditable(txtIDProductoSustituto)
        cmdProductoSustituto.Visible = False

        If Request.QueryString.Get("Detalle") = "SI" Then
            InhabilitaDetalle()
        End If

    End Sub

    ''' <summary>
    ''' Queries all destinations sorted by IDDestino ascending, records the sort field in lblSort
    ''' and binds the grid, which rebuilds its rows and their check boxes.
    ''' </summary>
    Private Sub InicializaForma()

        Dim _Destino As New Destino_Class
        Dim _dsDatos As DataSet

        _Destino.CampoOrdena = "IDDestino"
        lblSort.Text = _Destino.CampoOrdena
        _Destino.TipoOrdena = "ASC"
        _dsDatos = _Destino.Selecciona(False)

        If _Destino.Err Then
            DisplayError(Me, _Destino.ErrorStr)
        Else
            Me.DGDatos.DataSource = _dsDatos

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()

                'Se agregó para mostrar correctamente el tamaño de la tabla y el número de páginas
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)

            Catch ex As Exception
                ' A bind can fail, for example when CurrentPageIndex is past the new page count
                ' after paging changed; going back to page 0 and binding again recovers.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                'Se agregó para mostrar correctamente el tamaño de la tabla y el número de páginas
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)

            End Try
        End If

        _Destino = Nothing

    End Sub

    ''' <summary>
    ''' Runs on every request. A user without base access to this form is sent to the invalid-access
    ''' page. Otherwise Accept is shown only with modify rights in edit mode or add rights in add
    ''' mode, and Delete only with delete rights.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim _Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            ' On postback the security cookie is dropped before the check is made again.
            _Seguridad.EliminaCookie(Page)
        End If
        If Not _Seguridad.Valida(Me.User.Identity.Name(), Session.Item("Rol"), 1, 5, EN_FORMULARIOS.CU_ProductoSustituto) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Same edit-mode test as in Page_Load and cmdAceptar_ServerClick: none of the four
            ' keys equals "0".
            If Request.QueryString.Get("IDDestino") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProductoBase") <> "0" And Request.QueryString.Get("IDProductoSustituto") <> "0" Then
                cmdAceptar.Visible = _Seguridad.Valida(Me.User.Identity.Name(), _
                                                       Session.Item("Rol"), _
                                                       1, _
                                                       5, _
                                                       EN_FORMULARIOS.CU_ProductoSustituto, _
                                                       TipoAcceso.Modifica)
            Else
                cmdAceptar.Visible = _Seguridad.Valida(Me.User.Identity.Name(), _
                                                        Session.Item("Rol"), _
                                                        1, _
                                                        5, _
                                                        EN_FORMULARIOS.CU_ProductoSustituto, _
                                                        TipoAcceso.Agrega)
            End If
            cmdBorrar.Visible = _Seguridad.Valida(Me.User.Identity.Name(), _
                                                  Session.Item("Rol"), _
                                                  1, _
                                                  5, _
                                                  EN_FORMULARIOS.CU_ProductoSustituto, _
                                                  TipoAcceso.Borra)

        End If
        _Seguridad = Nothing

    End Sub

    ''' <summary>
    ''' Permissions are set first, so on the first load InhabilitaModifica and InhabilitaDetalle can
    ''' still hide buttons afterwards.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ValidaPermisos()

        If Not (IsPostBack) Then

            lblUsuario.Text() = Me.User.Identity.Name


            'Se agrega condicional para el botón
            If Request.QueryString.Get("IDDestino") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProductoBase") <> "0" And Request.QueryString.Get("IDProductoSustituto") <> "0" Then
                ' Edit mode: the grid is bound before refreshCampos loads the record into the
                ' fields.
                cmdAceptar.Value = "Modificar"
                InhabilitaModifica()
                InicializaForma()
                refreshCampos()
            Else
                ' Add mode: the company is taken from the session values Cia and CiaDesc.
                txtIDCompania.Text = Session.Item("Cia")
                txtNombreCompania.Text() = Session("CiaDesc")
                InicializaForma()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Validates the dates, then applies the block as an edit or an add. An empty date box skips
    ''' the format check and counts as valid. A start date after the end date is rejected, while
    ''' equal dates, such as the same day for both, pass.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim _FechaInicio As Boolean = True
        Dim _FechaFin As Boolean = True

        If txtFechaInicio.Text <> Nothing Then
            _FechaInicio = ValidaFecha(txtFechaInicio.Text.Trim)
        End If

        If txtFechaFin.Text <> Nothing Then
            _FechaFin = ValidaFecha(txtFechaFin.Text.Trim)

        End If

        If _FechaInicio Then
            If _FechaFin Then

                Dim dtFechaInicio As Date = ConvierteFecha(txtFechaInicio.Text.Trim)
                Dim dtFechaFin As Date = ConvierteFecha(txtFechaFin.Text.Trim)

                If dtFechaInicio <= dtFechaFin Then

                    ' Edit when none of the four query-string keys is "0"; otherwise the rule is
                    ' added to each checked destination.
                    If Request.QueryString.Get("IDDestino") <> "0" And Request.QueryString.Get("IDCompania") <> "0" And Request.QueryString.Get("IDProductoBase") <> "0" And Request.QueryString.Get("IDProductoSustituto") <> "0" Then
                        RecorreDestino(TipoOperacion.Modifica)
                    Else
                        RecorreDestino(TipoOperacion.Agrega)
                    End If


                Else
                    DisplayError(Me, "La fecha de inicio debe ser menor o igual a la fecha fin")
                End If
            Else
                DisplayError(Me, "El formato de la fecha fin es incorrecto")
            End If
        Else
            DisplayError(Me, "El formato de la fecha de inicio es incorrecto")
        End If
    End Sub

    ''' <summary>
    ''' Deletes the rule for each checked destination, using the key from the query string.
    ''' </summary>
    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick

        RecorreDestino(TipoOperacion.Elimina)

    End Sub

    ''' <summary>
    ''' The DataGrid does not rebind itself on a page change, so the new index is set and the data
    ''' reloaded.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex() = e.NewPageIndex
        InicializaForma()

    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType
            ' The footer is bound after the rows, so Items.Count is the number of rows on the
            ' current page. With paging at 10 rows and 25 destinations, the last page shows 5.
            Case Is = ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = Me.DGDatos.Items.Count.ToString
        End Select

    End Sub

    ''' <summary>
    ''' Turning paging off shows every destination on one page; either way the grid is reloaded so
    ''' the change takes effect.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Me.chkPaginacion.Checked() = False Then
            Me.DGDatos.AllowPaging() = False
        Else
            Me.DGDatos.AllowPaging() = True
        End If

        InicializaForma()

    End Sub

End Class
