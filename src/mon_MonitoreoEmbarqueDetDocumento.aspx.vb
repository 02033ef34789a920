' Shows one shipment detail, identified by query-string keys, as a header plus six chained
' DataGrids: output documents, their detail lines, task breakdown rows, tasks, task detail rows
' and picking records. Selecting or auto-selecting a row copies its keys into hidden textboxes and
' refreshes the next grid, and when a filtered grid binds with no rows the grids below it are
' cleared too. Grids 2 to 6 each have a checkbox that switches between rows for the current
' selection and all rows of the shipment detail, served by matching Grid/refreshGrid overload
' pairs, while lblSort and ViewState hold the sort field and direction between postbacks. Two
' buttons change data: one cancels picking through a single transaction object, and the other
' moves the detail to the ready-for-close state once its task totals match and no record is
' PorUbicarEnAnden, optionally running partial-load SQL first.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class mon_MonitoreoEmbarqueDetDocumento
    Inherits System.Web.UI.Page
#Region "Variables con WebForm Designer generated code."
    ''' <summary>
    ''' Shipment states as integer ids; values count up from 1, so Programado is 2,
    ''' SurtidoCargandoListoCierre is 6 and CanceladoPorDevolucion is 10. VerificaEstadoEmbarque
    ''' writes these numbers into DetalleEmbarque_Class properties.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Programado
        Liberado
        Surtiendo
        Empacando
        SurtidoCargandoListoCierre
        Cerrado
        EnTransito
        EntregaConfirmada
        CanceladoPorDevolucion
    End Enum

    ''' <summary>
    ''' Picking states numbered from 1: SurtidoIncompleto is 4, Surtiendo 5 and Surtido 6.
    ''' Inicializa compares the query-string picking state with SurtidoIncompleto, so only 4 and
    ''' above show the action buttons.
    ''' </summary>
    Private Enum EstadoSurtido
        PorSurtir = 1
        SurtidoParcial
        SurtidoCompleto
        SurtidoIncompleto
        Surtiendo
        Surtido
    End Enum


    ''' <summary>
    ''' Loading states numbered from 1, so Cargado, the only value this page writes, is 3.
    ''' </summary>
    Private Enum EstadoCarga
        PorCargar = 1
        EnProceso
        Cargado
    End Enum

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Result flag of the last _Procesa call on this page instance; CancelaSurtido reads it right
    ''' after committing to decide whether to report success.
    ''' </summary>
    Private bErrorProcesa As Boolean

#End Region
    ''Funciones para el manejo de errores
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rolls back a late-bound transaction object. An exception from rollback is shown to the user,
    ''' and afterwards the object's own Err flag is checked as well, so one failure can show both an
    ''' exception message and the object's ErrorStr. The reference is not reassigned despite ByRef.
    ''' </summary>
    Public Sub _Rollback(ByRef TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            ' Runs whether or not rollback threw, covering failures the object records in Err
            ' instead of raising.
            If TransaccionDB.Err Then
                Call Common_Class.DisplayError(Me, TransaccionDB.ErrorStr, False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Commits the transaction and records the outcome in bErrorProcesa, which callers must test
    ''' after the call because nothing is returned. A thrown commit is reported through
    ''' DisplayError; an Err flag left on the object triggers _Rollback, which shows ErrorStr.
    ''' </summary>
    Public Sub _Procesa(ByRef TransaccionDB As Object)
        Try
            ' Cleared first because the field outlives a single call; without this a failure from
            ' an earlier commit in the same request would still read as an error.
            bErrorProcesa = False
            TransaccionDB.commit()
        Catch ex As Exception
            bErrorProcesa = True
            Call Common_Class.DisplayError(Me, ex.Message, False)
        Finally
            ' Checked in Finally so a commit that sets Err without throwing still marks the
            ' failure and is rolled back.
            If TransaccionDB.Err Then
                bErrorProcesa = True
                Call _Rollback(TransaccionDB)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Cancels picking for the current shipment detail in two steps that share one transaction
    ''' object: Tarea_Class and then DetalleTareaSurtido_Class are both given DB.cmd and run their
    ''' CancelaSurtido modification. The first failing step rolls back, shows its ErrorStr and
    ''' returns; only when both succeed is _Procesa called to commit. On a clean commit a message is
    ''' shown and the cancel button is hidden for this response.
    ''' </summary>
    Private Sub CancelaSurtido()

        Dim _Tarea As New Tarea_Class
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim DB As Object
        ' The returned object is used late-bound; this method relies only on its cmd, commit,
        ' rollback, Err and ErrorStr members.
        DB = TipoTransaccionDB("strConnSQL")


        'Modifica las tareas
        _Tarea.Comando = DB.cmd
        _Tarea.IDEmbarque = txtIDEmbarque.Text.Trim
        ' CInt throws InvalidCastException if the textbox text is not numeric; the value comes
        ' from the IDDetalleEmbarque query-string key copied in Inicializa.
        _Tarea.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        _Tarea.Modifica(Tarea_Class.TipoModificacion.CancelaSurtido)
        ' Task changes are checked before the sub-task changes start, so a failure here leaves the
        ' second class untouched.
        If _Tarea.Err Then
            Call _Rollback(DB)
            Call Common_Class.DisplayError(Me, _Tarea.ErrorStr, False)
            Exit Sub
        End If

        'Modifica las subtareas
        _DetalleTareaSurtido.Comando = DB.cmd
        _DetalleTareaSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleTareaSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        _DetalleTareaSurtido.Modifica(DetalleTareaSurtido_Class.TipoModicacion.CancelaSurtido)
        ' Rollback is called on the same DB object whose cmd was handed to both classes, so it
        ' covers the statements of both steps.
        If _DetalleTareaSurtido.Err Then
            Call _Rollback(DB)
            Call Common_Class.DisplayError(Me, _DetalleTareaSurtido.ErrorStr, False)
            Exit Sub
        End If

        ' Commit happens only after both modifications reported no error.
        Call _Procesa(DB)
        ' On a failed commit _Procesa has already shown the error, so the method leaves without
        ' the success message and the cancel button stays visible.
        If bErrorProcesa Then
            Exit Sub
        End If
        Call Common_Class.DisplayMsg(Me, "Cancela Surtido", "Se cancelo el surtido del embarque con exito", False)
        ' Hidden so the same cancel cannot be posted again from this rendered page.
        cmdCancelaSurtido.Visible = False

        DB = Nothing
        _Tarea = Nothing
        _DetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Decides whether the shipment detail may move to the ready-for-close state. It reads the
    ''' total task count, TotalTareasEmbarqueCanTer and the number of picking records
    ''' PorUbicarEnAnden, then loads the detail with SeleccionaProceso. Only when there is at least
    ''' one task, the two task totals match and no record is PorUbicarEnAnden are the state fields
    ''' changed and saved with Modifica; every other outcome ends in an error message with nothing
    ''' written.
    ''' </summary>
    Private Sub VerificaEstadoEmbarque()

        Dim _DetalleEmbarque As New DetalleEmbarque_Class
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim TotalTareasEmbarque As Integer
        Dim TotalTareasEmbarqueCanTer As Integer
        Dim RegistrosPorUbicarEnAnden As Integer

        _DetalleTareaSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleTareaSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        ' Both totals are read after the keys are set on the same object, so they describe the
        ' same shipment detail.
        TotalTareasEmbarque = _DetalleTareaSurtido.TotalTareasEmbarque
        TotalTareasEmbarqueCanTer = _DetalleTareaSurtido.TotalTareasEmbarqueCanTer

        _RegistroSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _RegistroSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        ' A count; zero means no record of that kind remains for this detail.
        RegistrosPorUbicarEnAnden = _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)

        ' Zero tasks is treated as an inconsistency rather than as finished, even though 0 would
        ' equal 0 in the comparison below.
        If TotalTareasEmbarque > 0 Then
            _DetalleEmbarque.IDEmbarque = _DetalleTareaSurtido.IDEmbarque
            _DetalleEmbarque.IDDetalleEmbarque = _DetalleTareaSurtido.IDDetalleEmbarque
            ' Reloads the detail so its fields, CargaCamion among them, are available before the
            ' state fields are overwritten.
            _DetalleEmbarque.SeleccionaProceso()
            If Not _DetalleEmbarque.Err Then
                ' Example: 8 tasks with TotalTareasEmbarqueCanTer 8 and no record PorUbicarEnAnden
                ' passes; 8 against 7, or any record still PorUbicarEnAnden, falls to the
                ' still-picking message.
                If TotalTareasEmbarque = TotalTareasEmbarqueCanTer And RegistrosPorUbicarEnAnden = 0 Then
                    ' Both state properties receive the numeric value 6 of
                    ' SurtidoCargandoListoCierre.
                    _DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.SurtidoCargandoListoCierre
                    _DetalleEmbarque.IDEstadoSurtido = EstadoEmbarque.SurtidoCargandoListoCierre

                    ' The loading state moves to Cargado here only when CargaCamion is "SI" and
                    ' the SinCargarParaEmbarque query on the same keys returns 0; otherwise it
                    ' keeps the value loaded above unless the partial-load branch below sets it.
                    If _DetalleEmbarque.CargaCamion = "SI" Then
                        If _RegistroSurtido.ExistenRegistros(RegistroSurtido_Class.TipoConsulta.SinCargarParaEmbarque) = 0 Then
                            _DetalleEmbarque.IDEstadoCarga = EstadoCarga.Cargado
                        End If
                    End If

                    ' When the configuration enables partial load, CargaParcial rewrites the
                    ' picked data of every output document of this shipment and the loading state
                    ' becomes Cargado regardless of the branch above. Each statement in
                    ' CargaParcial catches and shows its own exception, so a failed statement does
                    ' not stop the later ones or the Modifica below.
                    If ValidaCargaParcial() Then
                        CargaParcial(txtIDEmbarque.Text.Trim)
                        _DetalleEmbarque.IDEstadoCarga = EstadoCarga.Cargado
                    End If

                    ' Writes the new states; the button is hidden only when this succeeds, so a
                    ' failed save can be retried.
                    _DetalleEmbarque.Modifica()
                    If _DetalleEmbarque.Err Then
                        Call Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
                    Else
                        Call Common_Class.DisplayMsg(Me, "Revisa Listo Cierre", "El embarque paso al estado listo para cierre con exito", False)
                        cmdRevisaEstado.Visible = False
                    End If
                Else
                    Call Common_Class.DisplayError(Me, "El embarque se encuentra todavia surtiendo, no puede pasar a listo para cierre", False)
                End If
            Else
                Call Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
            End If
        Else
            Call Common_Class.DisplayError(Me, "Ocurrio un error en la validación de los estados del embarque", False)
        End If

        _RegistroSurtido = Nothing
        _DetalleTareaSurtido = Nothing
        _DetalleEmbarque = Nothing
    End Sub

#Region "RegistrosSurtidos"
    ''Registros Surtido

    Private Sub CeldaGrid6(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Empty bound cells render as "&nbsp;", which CDbl cannot parse, so those cells are
        ' skipped. Each value is rounded to nDECIMALES before it is added. With 2 decimals, 1.234
        ' and 2.346 add up to 1.23 + 2.35 = 3.58.
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            ' The running total lives in txtTotalCantidadSurtidaRS.Text, which
            ' DGDatos6_ItemDataBound sets to 0 at the header, so it is converted to Double and
            ' back to text for each data row.
            txtTotalCantidadSurtidaRS.Text = Math.Round(CDbl(txtTotalCantidadSurtidaRS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
    End Sub


    ''' <summary>
    ''' Columns 4 and 5 of DGDatos6 are shown only when the grid lists all records of the shipment
    ''' detail, and hidden when it is filtered by the selected document line.
    ''' </summary>
    Private Sub VisualizaDG6(ByVal bVisible As Boolean)
        DGDatos6.Columns(4).Visible = bVisible
        DGDatos6.Columns(5).Visible = bVisible
    End Sub
    ''' <summary>
    ''' Binds DGDatos6 to the picking records of the selected document line (document, detail,
    ''' sub-detail) within the current shipment detail, sorted by the CampoOrdena and TipoOrdena the
    ''' caller set on the object. A query error is shown and the grid keeps its previous content. A
    ''' bind exception is retried once from page 0, and if that retry yields no rows the grid is
    ''' bound to Nothing. The DataSet is disposed once bound.
    ''' </summary>
    Private Sub Grid6(ByVal _RegistroSurtido As RegistroSurtido_Class)

        Dim recset As DataSet
        ' These keys come from the hidden textboxes filled by Grid2 or
        ' DGDatos2_SelectedIndexChanged; CInt throws on an empty sub-detail textbox when no
        ' document line has been selected yet.
        _RegistroSurtido.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
        _RegistroSurtido.IDDetalleSalida = CInt(txtIDDetalleSalida.Text.Trim)
        _RegistroSurtido.IDSubDetalleSalida = CInt(txtIDSubdetalleSalida.Text)
        _RegistroSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _RegistroSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.RegistroDeSurtido)
        If _RegistroSurtido.Err Then
            Call Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        Else
            DGDatos6.DataSource = recset

            Try
                chkPaginacion6.Enabled = True
                chkRegistroSurtido.Enabled = True

                Call VisualizaDG6(False)
                DGDatos6.DataBind()
                ' Called after each bind with the grid's paging checkbox, passing
                ' PaginacionMinima1 as the minimum-paging option.
                Call Common_Class.RevisaTamanoGrid(chkPaginacion6, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos6)
            Catch ex As Exception
                ' Example: with paging on, the user is on page 3 and the new result fits in 2
                ' pages; DataBind throws because CurrentPageIndex is out of range, so the index
                ' returns to 0 and the bind is repeated.
                DGDatos6.CurrentPageIndex = 0
                DGDatos6.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion6, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos6)
                ' Only this retry path clears an empty grid; an empty result that binds without
                ' error stays bound to the empty DataSet.
                If DGDatos6.Items.Count <= 0 Then
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        ' Disposed after binding; the grid keeps the items it created, not the DataSet.
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Default refresh for the filtered DGDatos6, used on paging, the paging toggle, checkbox
    ''' changes and the cascade from Grid5. A sort chosen through refreshGrid6(String) is kept in
    ''' ViewState and replaces the default four-column ascending order, so paging does not lose it.
    ''' </summary>
    Private Sub refreshGrid6()

        Dim _RegistroSurtido As New RegistroSurtido_Class

        _RegistroSurtido.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        If ViewState("CampoOrdena6") Is Nothing Then lblSort.Text = _RegistroSurtido.CampoOrdena
        _RegistroSurtido.TipoOrdena = "ASC"
        ' Both ViewState keys are written together in refreshGrid6(String), so when the field is
        ' present the order is too.
        If ViewState("CampoOrdena6") IsNot Nothing Then
            _RegistroSurtido.CampoOrdena = CStr(ViewState("CampoOrdena6"))
            _RegistroSurtido.TipoOrdena = CStr(ViewState("TipoOrdena6"))
        End If
        Call Grid6(_RegistroSurtido)
        _RegistroSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Column-header sort for the filtered DGDatos6. Two sort expressions are qualified with the
    ''' RS. prefix before reaching the query; any other expression is passed through as received.
    ''' The resulting field and order go to ViewState so later default refreshes keep them.
    ''' </summary>
    Private Sub refreshGrid6(ByVal _CampoOrdena As String)

        Dim _RegistroSurtido As New RegistroSurtido_Class
        Select Case _CampoOrdena
            Case "IDEstadoRegistroSurtido"
                _RegistroSurtido.CampoOrdena = "RS.IDEstadoRegistroSurtido"

            Case "IDProducto"
                _RegistroSurtido.CampoOrdena = "RS.IDProducto"
            Case Else
                _RegistroSurtido.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same field twice sorts descending and clears lblSort, so a third click
        ' sorts ascending again. For example: IDProducto ASC, then DESC, then ASC. lblSort is
        ' shared by all six grids, and the default refreshes rewrite it unless their grid keeps a column sort, so the comparison is
        ' against whichever grid set it last.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _RegistroSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _RegistroSurtido.TipoOrdena = "ASC"
        End If
        ' Example: a first click on IDProducto stores "RS.IDProducto" and "ASC"; a following page
        ' change calls refreshGrid6(), which reads these values back.
        ViewState("CampoOrdena6") = _RegistroSurtido.CampoOrdena
        ViewState("TipoOrdena6") = _RegistroSurtido.TipoOrdena
        Call Grid6(_RegistroSurtido)
        _RegistroSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Binds DGDatos6 to every picking record of the current shipment detail, ignoring the selected
    ''' document line, and shows columns 4 and 5. Error handling matches the filtered overload: a
    ''' query error is only displayed, a bind error retries from page 0, and an empty retry clears
    ''' the grid.
    ''' </summary>
    Private Sub Grid6(ByVal bTodas As Boolean, ByVal _RegistroSurtido As RegistroSurtido_Class)

        Dim recset As DataSet
        _RegistroSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _RegistroSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.TodoDeDetalleEmbarque)
        If _RegistroSurtido.Err Then
            Call Common_Class.DisplayError(Me, _RegistroSurtido.ErrorStr, False)
        Else
            DGDatos6.DataSource = recset
            Try

                chkPaginacion6.Enabled = True
                chkRegistroSurtido.Enabled = True
                Call VisualizaDG6(True)
                DGDatos6.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion6, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos6)
            Catch ex As Exception
                DGDatos6.CurrentPageIndex = 0
                DGDatos6.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion6, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos6)
                If DGDatos6.Items.Count <= 0 Then
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Default refresh for the all-records mode of DGDatos6. It neither reads nor writes ViewState
    ''' and resets lblSort to the default field, so a column sort chosen in this mode is replaced by
    ''' the default order on the next page change.
    ''' </summary>
    Private Sub refreshGrid6(ByVal bTodas As Boolean)

        Dim _RegistroSurtido As New RegistroSurtido_Class

        _RegistroSurtido.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida,FechaHoraSurtido"
        lblSort.Text = _RegistroSurtido.CampoOrdena
        _RegistroSurtido.TipoOrdena = "ASC"
        Call Grid6(bTodas, _RegistroSurtido)
        _RegistroSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Column-header sort for the all-records mode of DGDatos6: same RS. mapping and lblSort toggle
    ''' as the filtered sort, but the choice is not stored in ViewState.
    ''' </summary>
    Private Sub refreshGrid6(ByVal bTodas As Boolean, ByVal _CampoOrdena As String)

        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim recset As DataSet

        Select Case _CampoOrdena
            Case "IDEstadoRegistroSurtido"
                _RegistroSurtido.CampoOrdena = "RS.IDEstadoRegistroSurtido"

            Case "IDProducto"
                _RegistroSurtido.CampoOrdena = "RS.IDProducto"
            Case Else
                _RegistroSurtido.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _RegistroSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _RegistroSurtido.TipoOrdena = "ASC"
        End If
        Call Grid6(bTodas, _RegistroSurtido)

        _RegistroSurtido = Nothing
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If

    End Sub
#End Region


#Region "DetalleTarea"

    ''Detalletareas
    Private Sub VisualizaDG5(ByVal bVisible As Boolean)
        ' Columns 1 and 2 of DGDatos5 appear only in the all-records mode, where rows from many
        ' tasks are listed together.
        DGDatos5.Columns(1).Visible = bVisible
        DGDatos5.Columns(2).Visible = bVisible
    End Sub

    ''' <summary>
    ''' Binds DGDatos5 to the detail rows of the task in txtIDTarea, which Grid3 or
    ''' DGDatos3_SelectedIndexChanged filled. The inner Try retries a failed bind from page 0; the
    ''' outer Finally then decides the cascade: with rows, DGDatos6 gets a filtered refresh unless
    ''' chkRegistroSurtido keeps it in all-records mode; with no rows, DGDatos5 and DGDatos6 are
    ''' both emptied.
    ''' </summary>
    Private Sub Grid5(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class)

        Dim recset As DataSet
        _DetalleTareaSurtido.IDTarea = txtIDTarea.Text.Trim
        recset = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.PorLlave)
        If _DetalleTareaSurtido.Err Then
            Call Common_Class.DisplayError(Me, _DetalleTareaSurtido.ErrorStr, False)
        Else
            DGDatos5.DataSource = recset
            Try
                Try
                    chkPaginacion5.Enabled = True
                    chkDetalleTarea.Enabled = True
                    Call VisualizaDG5(False)
                    DGDatos5.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion5, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos5)
                Catch ex As Exception
                    DGDatos5.CurrentPageIndex = 0
                    DGDatos5.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion5, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos5)
                End Try
            Finally
                ' No row of DGDatos5 is selected here; the DGDatos6 refresh uses the document-line
                ' and shipment keys, not a task key.
                If DGDatos5.Items.Count > 0 Then
                    If Not chkRegistroSurtido.Checked Then
                        Call refreshGrid6()
                    End If
                Else
                    ' Clearing DGDatos6 as well keeps picking records from an earlier selection
                    ' off the page when this task has no detail rows.
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Default refresh for filtered DGDatos5: sorts by IDTarea ascending and rewrites lblSort.
    ''' Unlike grids 1, 2, 3 and 6, no sort is kept in ViewState for this grid.
    ''' </summary>
    Private Sub refreshGrid5()

        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class

        _DetalleTareaSurtido.CampoOrdena = "IDTarea"
        lblSort.Text = _DetalleTareaSurtido.CampoOrdena
        _DetalleTareaSurtido.TipoOrdena = "ASC"
        Call Grid5(_DetalleTareaSurtido)
        _DetalleTareaSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Binds DGDatos5 to all task detail rows of the shipment detail and shows columns 1 and 2.
    ''' When the result is empty DGDatos5 and DGDatos6 are cleared; when it has rows, DGDatos6 is
    ''' not refreshed from here.
    ''' </summary>
    Private Sub Grid5(ByVal bTodas As Boolean, ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class)

        Dim recset As DataSet
        _DetalleTareaSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleTareaSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TodoDeDetalleEmbarque)
        If _DetalleTareaSurtido.Err Then
            Call Common_Class.DisplayError(Me, _DetalleTareaSurtido.ErrorStr, False)
        Else
            DGDatos5.DataSource = recset
            Try
                Try
                    chkPaginacion5.Enabled = True
                    chkDetalleTarea.Enabled = True
                    Call VisualizaDG5(True)
                    DGDatos5.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion5, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos5)
                Catch ex As Exception
                    DGDatos5.CurrentPageIndex = 0
                    DGDatos5.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion5, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos5)

                End Try
            Finally
                If DGDatos5.Items.Count <= 0 Then
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default sort for the all-records mode of DGDatos5, IDTarea ascending, with lblSort reset to
    ''' that field.
    ''' </summary>
    Private Sub refreshGrid5(ByVal bTodas As Boolean)

        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class

        _DetalleTareaSurtido.CampoOrdena = "IDTarea"
        lblSort.Text = _DetalleTareaSurtido.CampoOrdena
        _DetalleTareaSurtido.TipoOrdena = "ASC"
        Call Grid5(bTodas, _DetalleTareaSurtido)
        _DetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Column-header sort for the all-records mode of DGDatos5. Six known sort expressions get the
    ''' DT. prefix, for example "IDUsuario" becomes "DT.IDUsuario"; others pass unchanged. Clicking
    ''' the field that lblSort holds flips to descending and clears lblSort.
    ''' </summary>
    Private Sub refreshGrid5(ByVal bTodas As Boolean, ByVal _CampoOrdena As String)

        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class

        Select Case _CampoOrdena
            Case "IDTarea"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDTarea"
            Case "IDProducto"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDProducto"
            Case "IDTipoMovimiento"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDTipoMovimiento"
            Case "IDEstadoTarea"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDEstadoTarea"
            Case "IDUsuario"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDUsuario"
            Case "IDAnden"
                _DetalleTareaSurtido.CampoOrdena = "DT.IDAnden"
            Case Else
                _DetalleTareaSurtido.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleTareaSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleTareaSurtido.TipoOrdena = "ASC"
        End If
        Call Grid5(bTodas, _DetalleTareaSurtido)

        _DetalleTareaSurtido = Nothing

    End Sub

#End Region

#Region "Tareas"
    ''Tareas
    Private Sub Grid4(ByVal _Tarea As Tarea_Class)

        ' Binds DGDatos4 to the task in txtIDTarea through the PorLlave query. After binding, rows
        ' cascade to a default refresh of DGDatos5 unless chkDetalleTarea keeps that grid in
        ' all-records mode, and an empty result clears grids 4, 5 and 6.
        Dim recset As DataSet
        _Tarea.IDTarea = txtIDTarea.Text.Trim
        recset = _Tarea.Selecciona(Tarea_Class.TipoConsulta.PorLlave)
        If _Tarea.Err Then
            Call Common_Class.DisplayError(Me, _Tarea.ErrorStr, False)
        Else
            DGDatos4.DataSource = recset
            Try
                Try
                    chkPaginacion4.Enabled = True
                    chkTarea.Enabled = True
                    DGDatos4.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion4, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos4)
                Catch ex As Exception
                    DGDatos4.CurrentPageIndex = 0
                    DGDatos4.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion4, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos4)
                End Try
            Finally
                If DGDatos4.Items.Count > 0 Then
                    If Not chkDetalleTarea.Checked Then
                        Call refreshGrid5()
                    End If
                Else
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default refresh for filtered DGDatos4, sorting by IDTarea ascending and resetting lblSort;
    ''' called from the Grid3 cascade, row selection in DGDatos3, paging and the checkbox handlers.
    ''' </summary>
    Private Sub refreshGrid4()

        Dim _Tarea As New Tarea_Class

        _Tarea.CampoOrdena = "IDTarea"
        lblSort.Text = _Tarea.CampoOrdena
        _Tarea.TipoOrdena = "ASC"
        Call Grid4(_Tarea)
        _Tarea = Nothing

    End Sub

    Private Sub Grid4(ByVal bTodas As Boolean, ByVal _Tarea As Tarea_Class)

        Dim recset As DataSet
        _Tarea.IDEmbarque = txtIDEmbarque.Text.Trim
        _Tarea.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _Tarea.Selecciona(Tarea_Class.TipoConsulta.TodoDeDetalleEmbarqueSTT)
        If _Tarea.Err Then
            Call Common_Class.DisplayError(Me, _Tarea.ErrorStr, False)
        Else
            DGDatos4.DataSource = recset
            Try
                Try
                    chkPaginacion4.Enabled = True
                    chkTarea.Enabled = True
                    DGDatos4.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion4, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos4)
                Catch ex As Exception
                    DGDatos4.CurrentPageIndex = 0
                    DGDatos4.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion4, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos4)
                End Try
            Finally
                If DGDatos4.Items.Count <= 0 Then
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try

        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default sort for the all-records mode of DGDatos4, IDTarea ascending, with no ViewState
    ''' involved.
    ''' </summary>
    Private Sub refreshGrid4(ByVal bTodas As Boolean)

        Dim _Tarea As New Tarea_Class

        _Tarea.CampoOrdena = "IDTarea"
        lblSort.Text = _Tarea.CampoOrdena
        _Tarea.TipoOrdena = "ASC"
        Call Grid4(bTodas, _Tarea)
        _Tarea = Nothing

    End Sub
    ''' <summary>
    ''' Column-header sort for the all-records mode of DGDatos4; only IDTipoTarea and IDEstadoTarea
    ''' receive the T. prefix.
    ''' </summary>
    Private Sub refreshGrid4(ByVal bTodas As Boolean, ByVal _CampoOrdena As String)

        Dim _Tarea As New Tarea_Class

        Select Case _CampoOrdena
            Case "IDTipoTarea"
                _Tarea.CampoOrdena = "T.IDTipoTarea"
            Case "IDEstadoTarea"
                _Tarea.CampoOrdena = "T.IDEstadoTarea"
            Case Else
                _Tarea.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Tarea.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Tarea.TipoOrdena = "ASC"
        End If
        Call Grid4(bTodas, _Tarea)

        _Tarea = Nothing

    End Sub

#End Region

#Region "DesgloseDetalleTareaSurtido"
    ''Desglose DesgloseDetalleTareaSurtido 
    Private Sub CeldaGrid3(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Adds cell 5 to the required total and cell 6 to the picked total, each rounded to
        ' nDECIMALES, skipping cells rendered empty as "&nbsp;". Example with 2 decimals: required
        ' values 5 and 3.456 give 5 + 3.46 = 8.46.
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            txtTotalCantidadRequeridaDTS.Text = Math.Round(CDbl(txtTotalCantidadRequeridaDTS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES)
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            txtTotalCantidadSurtidaDTS.Text = Math.Round(CDbl(txtTotalCantidadSurtidaDTS.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
        End If
    End Sub

    ''' <summary>
    ''' Columns 2, 3 and 4 of DGDatos3 are shown only in the all-records mode.
    ''' </summary>
    Private Sub VisualizaDG3(ByVal bVisible As Boolean)
        DGDatos3.Columns(2).Visible = bVisible
        DGDatos3.Columns(3).Visible = bVisible
        DGDatos3.Columns(4).Visible = bVisible
    End Sub
    ''' <summary>
    ''' Binds DGDatos3 to the breakdown rows of the selected document line (DeUnDetalleSalida). With
    ''' rows, the first one is selected, its cell 0 becomes txtIDTarea and DGDatos4 is refreshed
    ''' unless chkTarea holds it in all-records mode; with no rows, grids 3 to 6 are emptied.
    ''' </summary>
    Private Sub Grid3(ByVal _DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class)

        Dim recset As DataSet
        _DesgloseDetalleTareaSurtido.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
        _DesgloseDetalleTareaSurtido.IDDetalleSalida = CInt(txtIDDetalleSalida.Text)
        _DesgloseDetalleTareaSurtido.IDSubDetalleSalida = CInt(txtIDSubdetalleSalida.Text)
        recset = _DesgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnDetalleSalida)
        If _DesgloseDetalleTareaSurtido.Err Then
            Call Common_Class.DisplayError(Me, _DesgloseDetalleTareaSurtido.ErrorStr, False)
        Else
            DGDatos3.DataSource = recset
            Try
                Try
                    chkPaginacion3.Enabled = True
                    chkDesgloseDetalleTareaSurtido.Enabled = True
                    Call VisualizaDG3(False)
                    DGDatos3.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion3, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos3)
                Catch ex As Exception
                    DGDatos3.CurrentPageIndex = 0
                    DGDatos3.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion3, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos3)
                End Try
            Finally
                If DGDatos3.Items.Count > 0 Then
                    ' Selecting row 0 on each refresh means that after paging or sorting DGDatos3
                    ' the task shown below follows the first row of the current page, not the row
                    ' the user picked earlier.
                    DGDatos3.SelectedIndex = 0
                    txtIDTarea.Text = DGDatos3.SelectedItem.Cells(0).Text
                    If Not chkTarea.Checked Then
                        Call refreshGrid4()
                    End If
                Else
                    DGDatos3.DataSource = Nothing
                    DGDatos3.DataBind()
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default refresh for filtered DGDatos3, sorted by IDTarea ascending unless
    ''' refreshGrid3(String) stored a column sort in ViewState under CampoOrdena3 and TipoOrdena3.
    ''' </summary>
    Private Sub refreshGrid3()

        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        _DesgloseDetalleTareaSurtido.CampoOrdena = "IDTarea"
        If ViewState("CampoOrdena3") Is Nothing Then lblSort.Text = _DesgloseDetalleTareaSurtido.CampoOrdena
        _DesgloseDetalleTareaSurtido.TipoOrdena = "ASC"
        If ViewState("CampoOrdena3") IsNot Nothing Then
            _DesgloseDetalleTareaSurtido.CampoOrdena = CStr(ViewState("CampoOrdena3"))
            _DesgloseDetalleTareaSurtido.TipoOrdena = CStr(ViewState("TipoOrdena3"))
        End If
        Call Grid3(_DesgloseDetalleTareaSurtido)
        _DesgloseDetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Column-header sort for filtered DGDatos3. No prefix is added in this mode, whereas the
    ''' all-records overload qualifies fields with DDTS.; the chosen field and order are saved to
    ''' ViewState.
    ''' </summary>
    Private Sub refreshGrid3(ByVal _CampoOrdena As String)

        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        Select Case _CampoOrdena
            Case "IDTarea"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "IDTarea"
            Case Else
                _DesgloseDetalleTareaSurtido.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DesgloseDetalleTareaSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DesgloseDetalleTareaSurtido.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena3") = _DesgloseDetalleTareaSurtido.CampoOrdena
        ViewState("TipoOrdena3") = _DesgloseDetalleTareaSurtido.TipoOrdena
        Call Grid3(_DesgloseDetalleTareaSurtido)
        _DesgloseDetalleTareaSurtido = Nothing

    End Sub
    ''' <summary>
    ''' Binds DGDatos3 to all breakdown rows of the shipment detail (DeUnDetalleEmbarque) and shows
    ''' columns 2 to 4. No row is auto-selected and DGDatos4 is not refreshed; an empty result
    ''' clears grids 3 to 6.
    ''' </summary>
    Private Sub Grid3(ByVal bTodas As Boolean, ByVal _DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class)

        Dim recset As DataSet
        _DesgloseDetalleTareaSurtido.IDEmbarque = txtIDEmbarque.Text.Trim
        _DesgloseDetalleTareaSurtido.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _DesgloseDetalleTareaSurtido.Selecciona(DesgloseDetalleTareaSurtido_Class.TipoConsulta.DeUnDetalleEmbarque)
        If _DesgloseDetalleTareaSurtido.Err Then
            Call Common_Class.DisplayError(Me, _DesgloseDetalleTareaSurtido.ErrorStr, False)
        Else
            DGDatos3.DataSource = recset
            Try
                Try
                    chkPaginacion3.Enabled = True
                    chkDesgloseDetalleTareaSurtido.Enabled = True
                    Call VisualizaDG3(True)
                    DGDatos3.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion3, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos3)
                Catch ex As Exception
                    DGDatos3.CurrentPageIndex = 0
                    DGDatos3.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion3, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos3)
                End Try
            Finally
                If DGDatos3.Items.Count <= 0 Then
                    DGDatos3.DataSource = Nothing
                    DGDatos3.DataBind()
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default sort for the all-records mode of DGDatos3, IDTarea ascending, with lblSort reset and
    ''' nothing read from ViewState.
    ''' </summary>
    Private Sub refreshGrid3(ByVal bTodas As Boolean)

        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        _DesgloseDetalleTareaSurtido.CampoOrdena = "IDTarea"
        lblSort.Text = _DesgloseDetalleTareaSurtido.CampoOrdena
        _DesgloseDetalleTareaSurtido.TipoOrdena = "ASC"
        Call Grid3(bTodas, _DesgloseDetalleTareaSurtido)
        _DesgloseDetalleTareaSurtido = Nothing

    End Sub

    ''' <summary>
    ''' Column-header sort for the all-records mode of DGDatos3; five fields get the DDTS. prefix,
    ''' for example "CantidadRequerida" becomes "DDTS.CantidadRequerida".
    ''' </summary>
    Private Sub refreshGrid3(ByVal bTodas As Boolean, ByVal _CampoOrdena As String)

        Dim _DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

        Select Case _CampoOrdena
            Case "IDTarea"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "DDTS.IDTarea"
            Case "IDDocumentoSalida"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "DDTS.IDDocumentoSalida"
            Case "IDDetalleSalida"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "DDTS.IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "DDTS.IDSubdetalleSalida"
            Case "CantidadRequerida"
                _DesgloseDetalleTareaSurtido.CampoOrdena = "DDTS.CantidadRequerida"
            Case Else
                _DesgloseDetalleTareaSurtido.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DesgloseDetalleTareaSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DesgloseDetalleTareaSurtido.TipoOrdena = "ASC"
        End If
        Call Grid3(bTodas, _DesgloseDetalleTareaSurtido)

        _DesgloseDetalleTareaSurtido = Nothing

    End Sub

#End Region


#Region "DetallesSalida"

    ''DetallesSalida
    Private Sub CeldaGrid2(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Accumulates five running totals from cells 7 to 11 (imported, required, assigned,
        ' picked, loaded), rounding each cell value and the running sum to nDECIMALES and skipping
        ' cells rendered as "&nbsp;". DGDatos2_ItemDataBound resets all five to 0 at the header
        ' and prints them in the footer.
        If e.Item.Cells(7).Text <> "&nbsp;" Then
            txtTotalCantidadImportada.Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(7).Text), nDECIMALES)
        End If
        If e.Item.Cells(8).Text <> "&nbsp;" Then
            txtTotalCantidadRequerida.Text = Math.Round(CDbl(txtTotalCantidadRequerida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(8).Text), nDECIMALES)
        End If
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            txtTotalCantidadAsignada.Text = Math.Round(CDbl(txtTotalCantidadAsignada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        End If
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidadSurtida.Text = Math.Round(CDbl(txtTotalCantidadSurtida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            txtTotalCantidadCargada.Text = Math.Round(CDbl(txtTotalCantidadCargada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        End If
    End Sub

    Private Sub VisualizaDG2(ByVal bVisible As Boolean)
        ' Column 0 of DGDatos2 is hidden in the filtered mode; the footer labels in
        ' DGDatos2_ItemDataBound move to other cells accordingly.
        DGDatos2.Columns(0).Visible = bVisible

    End Sub

    ''' <summary>
    ''' Binds DGDatos2 to the detail lines of the output document in txtIDDocumentoSalida within the
    ''' current shipment detail. With rows, row 0 is selected and its cells 0, 1 and 3 become the
    ''' document, detail and sub-detail keys; when all three are non-empty, DGDatos3 is refreshed
    ''' unless chkDesgloseDetalleTareaSurtido holds it in all-records mode. No rows clears grids 2
    ''' to 6.
    ''' </summary>
    Private Sub Grid2(ByVal _DetalleSalida As DetalleSalida_Class)

        Dim recset As DataSet
        _DetalleSalida.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleSalida.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        _DetalleSalida.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
        recset = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoConEmbarque)
        If _DetalleSalida.Err Then
            Call Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            DGDatos2.DataSource = recset
            Try
                Try
                    chkPaginacion2.Enabled = True
                    chkDetalleSalida.Enabled = True
                    Call VisualizaDG2(False)
                    DGDatos2.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos2)
                Catch ex As Exception
                    DGDatos2.CurrentPageIndex = 0
                    DGDatos2.DataBind()
                    Call Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos2)
                End Try
            Finally
                If DGDatos2.Items.Count > 0 Then
                    DGDatos2.SelectedIndex = 0
                    txtIDDocumentoSalida.Text = DGDatos2.SelectedItem.Cells(0).Text
                    txtIDDetalleSalida.Text = DGDatos2.SelectedItem.Cells(1).Text
                    txtIDSubdetalleSalida.Text = DGDatos2.SelectedItem.Cells(3).Text
                    ' Comparing a String with Nothing in VB tests for an empty string, so an empty
                    ' cell text in any of the three keys stops the cascade.
                    If txtIDDocumentoSalida.Text <> Nothing And txtIDDetalleSalida.Text <> Nothing And txtIDSubdetalleSalida.Text <> Nothing Then
                        If Not chkDesgloseDetalleTareaSurtido.Checked Then
                            Call refreshGrid3()
                        End If
                    End If
                Else
                    DGDatos2.DataSource = Nothing
                    DGDatos2.DataBind()
                    DGDatos3.DataSource = Nothing
                    DGDatos3.DataBind()
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Default refresh for filtered DGDatos2, ordered by document, detail and sub-detail ascending
    ''' unless a column sort is stored in ViewState under CampoOrdena2 and TipoOrdena2.
    ''' </summary>
    Private Sub refreshGrid2()

        Dim _DetalleSalida As New DetalleSalida_Class

        _DetalleSalida.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        If ViewState("CampoOrdena2") Is Nothing Then lblSort.Text = _DetalleSalida.CampoOrdena
        _DetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena2") IsNot Nothing Then
            _DetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena2"))
            _DetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena2"))
        End If
        Call Grid2(_DetalleSalida)
        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Column-header sort for filtered DGDatos2; only IDProducto is qualified, as DS.IDProducto,
    ''' and the three key columns map to themselves. Field and order are saved to ViewState for
    ''' later default refreshes.
    ''' </summary>
    Private Sub refreshGrid2(ByVal _CampoOrdena As String)

        Dim _DetalleSalida As New DetalleSalida_Class

        Select Case _CampoOrdena
            Case "IDDocumentoSalida"
                _DetalleSalida.CampoOrdena = "IDDocumentoSalida"
            Case "IDDetalleSalida"
                _DetalleSalida.CampoOrdena = "IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DetalleSalida.CampoOrdena = "IDSubdetalleSalida"
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena2") = _DetalleSalida.CampoOrdena
        ViewState("TipoOrdena2") = _DetalleSalida.TipoOrdena
        Call Grid2(_DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Binds DGDatos2 to the detail lines of the whole shipment detail, using the same query kind
    ''' as the filtered overload but setting only the shipment keys in this method. No row is
    ''' auto-selected and DGDatos3 is not refreshed. Grids 2 to 6 are cleared only inside the Catch,
    ''' that is when the bind failed and the retry from page 0 produced no rows.
    ''' </summary>
    Private Sub Grid2(ByVal bTodas As Boolean, ByVal _DetalleSalida As DetalleSalida_Class)

        Dim recset As DataSet
        _DetalleSalida.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleSalida.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        recset = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoConEmbarque)
        If _DetalleSalida.Err Then
            Call Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            DGDatos2.DataSource = recset
            Try

                chkPaginacion2.Enabled = True
                chkDetalleSalida.Enabled = True
                Call VisualizaDG2(True)
                DGDatos2.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos2)
            Catch ex As Exception
                DGDatos2.CurrentPageIndex = 0
                DGDatos2.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos2)
                If DGDatos2.Items.Count <= 0 Then
                    DGDatos2.DataSource = Nothing
                    DGDatos2.DataBind()
                    DGDatos3.DataSource = Nothing
                    DGDatos3.DataBind()
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Default refresh for the all-records mode of DGDatos2, with the three key columns ascending
    ''' and lblSort reset; no ViewState is involved.
    ''' </summary>
    Private Sub refreshGrid2(ByVal bTodas As Boolean)

        Dim _DetalleSalida As New DetalleSalida_Class
        _DetalleSalida.CampoOrdena = "IDDocumentoSalida,IDDetalleSalida,IDSubDetalleSalida"
        lblSort.Text = _DetalleSalida.CampoOrdena
        _DetalleSalida.TipoOrdena = "ASC"
        Call Grid2(bTodas, _DetalleSalida)
        _DetalleSalida = Nothing

    End Sub

    Private Sub refreshGrid2(ByVal bTodas As Boolean, ByVal _CampoOrdena As String)

        Dim _DetalleSalida As New DetalleSalida_Class

        Select Case _CampoOrdena
            Case "IDDocumentoSalida"
                _DetalleSalida.CampoOrdena = "IDDocumentoSalida"
            Case "IDDetalleSalida"
                _DetalleSalida.CampoOrdena = "IDDetalleSalida"
            Case "IDSubdetalleSalida"
                _DetalleSalida.CampoOrdena = "IDSubdetalleSalida"
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DS.IDProducto"
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        Call Grid2(bTodas, _DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

#End Region

#Region "DocumentoSalida"
    ''Documento Salida
    Private Sub Grid1(ByVal _DocumentoSalida As DocumentoSalida_Class)

        ' Binds DGDatos1 to the output documents of the shipment detail for the current warehouse
        ' and company (EnEmbarque query); this grid has one mode only. Its Finally starts the
        ' cascade: row 0 is selected, its cell 0 becomes txtIDDocumentoSalida and DGDatos2 is
        ' refreshed unless chkDetalleSalida holds it in all-records mode; an empty result clears
        ' all six grids.
        Dim recset As DataSet

        ' CLng throws if txtIDBodega or txtIDCompania is not numeric; Inicializa fills them from
        ' the query string and the session.
        _DocumentoSalida.IDBodega = CLng(txtIDBodega.Text)
        _DocumentoSalida.IDCompania = CLng(txtIDCompania.Text)
        _DocumentoSalida.IDEmbarque = txtIDEmbarque.Text.Trim
        _DocumentoSalida.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)

        recset = _DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.EnEmbarque)
        If _DocumentoSalida.Err Then
            Call Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos1.DataSource = recset
            Try

                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
                Call Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Finally
                ' This Finally runs after the normal bind and after the retry in the Catch alike.
                If DGDatos1.Items.Count > 0 Then
                    DGDatos1.SelectedIndex = 0
                    txtIDDocumentoSalida.Text = DGDatos1.SelectedItem.Cells(0).Text
                    If txtIDDocumentoSalida.Text <> Nothing Then
                        If Not chkDetalleSalida.Checked Then
                            Call refreshGrid2()
                        End If
                    End If
                Else
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                    DGDatos2.DataSource = Nothing
                    DGDatos2.DataBind()
                    DGDatos3.DataSource = Nothing
                    DGDatos3.DataBind()
                    DGDatos4.DataSource = Nothing
                    DGDatos4.DataBind()
                    DGDatos5.DataSource = Nothing
                    DGDatos5.DataBind()
                    DGDatos6.DataSource = Nothing
                    DGDatos6.DataBind()
                End If
            End Try
        End If
        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Default refresh for DGDatos1, used at first load, by the filter button, paging and the
    ''' paging checkbox; a column sort stored in ViewState under CampoOrdena1 and TipoOrdena1
    ''' replaces the default IDDocumentoSalida ascending.
    ''' </summary>
    Private Sub refreshGrid1()

        Dim _DocumentoSalida As New DocumentoSalida_Class

        _DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        If ViewState("CampoOrdena1") Is Nothing Then lblSort.Text = _DocumentoSalida.CampoOrdena
        _DocumentoSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            _DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            _DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If
        Call Grid1(_DocumentoSalida)
        _DocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Column-header sort for DGDatos1, using the same lblSort toggle as the other grids and
    ''' storing the resulting field and order in ViewState.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)

        Dim _DocumentoSalida As New DocumentoSalida_Class

        Select Case _CampoOrdena
            Case "IDDocumentoSalida"
                _DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
            Case "IDDestino"
                _DocumentoSalida.CampoOrdena = "IDDestino"
            Case Else
                _DocumentoSalida.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DocumentoSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DocumentoSalida.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena1") = _DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena1") = _DocumentoSalida.TipoOrdena
        Call Grid1(_DocumentoSalida)

        _DocumentoSalida = Nothing

    End Sub
#End Region

    ''' <summary>
    ''' Loads the shipment detail header into the textboxes and then starts the grid cascade through
    ''' refreshGrid1, but only when loading succeeded. Ids that come back as 0 (dock, picking state,
    ''' loading state) become empty text so their name lookups are skipped; the shipment state is
    ''' not checked for 0 and is looked up whenever its text is non-empty.
    ''' </summary>
    Private Sub DetalleEmbarque()
        Dim recset As DataSet
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        _DetalleEmbarque.IDEmbarque = txtIDEmbarque.Text.Trim
        _DetalleEmbarque.IDDetalleEmbarque = CInt(txtIDDetalleEmbarque.Text)
        _DetalleEmbarque.SeleccionaProceso()
        If _DetalleEmbarque.Err Then
            Call Common_Class.DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            ' Example: IDAnden 0 gives an empty txtIDAnden and no readIndex call; IDAnden 3 gives
            ' "3" and the dock name is read for the current warehouse.
            txtIDAnden.Text = IIf(_DetalleEmbarque.IDAnden = 0, Nothing, _DetalleEmbarque.IDAnden)
            If txtIDAnden.Text <> Nothing Then
                txtNombreAnden.Text = Anden_Class.readIndex(CLng(txtIDBodega.Text), CInt(txtIDAnden.Text))
            End If
            txtIDEstadoEmbarque.Text = _DetalleEmbarque.IDEstadoEmbarque
            If txtIDEstadoEmbarque.Text <> Nothing Then
                txtNombreEstadoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoEmbarque.Text), EntidadC_Class.Entidad.EstadoEmbarque)
            End If

            txtIDEstadoSurtido.Text = IIf(_DetalleEmbarque.IDEstadoSurtido = 0, Nothing, _DetalleEmbarque.IDEstadoSurtido)
            If txtIDEstadoSurtido.Text <> Nothing Then
                txtNombreEstadoSurtido.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoSurtido.Text), EntidadC_Class.Entidad.EstadoSurtido)
            End If

            txtIDEstadoCarga.Text = IIf(_DetalleEmbarque.IDEstadoCarga = 0, Nothing, _DetalleEmbarque.IDEstadoCarga)
            If txtIDEstadoCarga.Text <> Nothing Then
                txtNombreEstadoCarga.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoCarga.Text), EntidadC_Class.Entidad.EstadoCarga)
            End If

            txtIDRecepcion.Text = _DetalleEmbarque.IDRecepcionTransporte
            ' Comparing with Nothing tests for the default value of the property's type, so a
            ' default IDTipoTransporte leaves the textbox empty and skips the name lookup.
            txtIDTipoTransporte.Text = IIf(_DetalleEmbarque.IDTipoTransporte = Nothing, Nothing, _DetalleEmbarque.IDTipoTransporte)
            If txtIDTipoTransporte.Text <> Nothing Then
                txtNombreTipoTransporte.Text = TipoTransporte_Class.readIndex(CInt(txtIDTipoTransporte.Text))
            End If
        End If

        ' The Err flag from SeleccionaProceso gates the cascade, so a failed load leaves all grids
        ' unbound.
        If Not _DetalleEmbarque.Err Then
            Call refreshGrid1()
        End If

        _DetalleEmbarque = Nothing

        If Not recset Is Nothing Then
            recset.Dispose()
            recset = Nothing
        End If



    End Sub
    ''' <summary>
    ''' Copies the request context into textboxes that later queries read: warehouse, shipment and
    ''' shipment-detail keys from the query string, company from the session. It also sets which
    ''' action buttons appear, based on the picking state from the query string and on the company's
    ''' subproject.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        ' CLng throws when IDBodega is missing or not numeric, since QueryString.Get returns
        ' Nothing for an absent key.
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtIDEmbarque.Text = Page.Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Page.Request.QueryString.Get("IDDetalleEmbarque")
        txtIDEdoEmbarque.Text = Page.Request.QueryString.Get("IDEstadoEmbarque")
        ' A missing state key becomes 0. IIf evaluates both arguments, so the query string is read
        ' twice.
        txtIDEdoSurtido.Text = IIf(Page.Request.QueryString.Get("IDEstadoSurtido") = Nothing, 0, Page.Request.QueryString.Get("IDEstadoSurtido"))
        txtIDEdoCarga.Text = IIf(Page.Request.QueryString.Get("IDEstadoCarga") = Nothing, 0, Page.Request.QueryString.Get("IDEstadoCarga"))
        ' Example: IDEstadoSurtido 3 hides both buttons; 4, 5 or 6 shows them; an absent value
        ' becomes 0 and hides them.
        If CInt(txtIDEdoSurtido.Text) >= EstadoSurtido.SurtidoIncompleto Then
            cmdRevisaEstado.Visible = True
            cmdCancelaSurtido.Visible = True
        Else
            cmdRevisaEstado.Visible = False
            cmdCancelaSurtido.Visible = False
        End If
        ' cmdRevisaEstadoSorter is visible for the single subproject value matched in the Select
        ' Case and hidden for every other value, an empty one included.
        Dim SubProyecto As String = Common_Class.ObtieneSubProyecto(Context.Session("Cia"))
        Select Case SubProyecto
            Case "GALVAREL"
                cmdRevisaEstadoSorter.Visible = True
            Case Else
                cmdRevisaEstadoSorter.Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' Runs on every request. On a postback a cookie is removed through Seguridad_Class before the
    ''' access check; when Valida fails for the current user, session role and the three fixed
    ''' arguments, the request is redirected to the invalid-access page. Response.Redirect with only
    ''' a URL ends the response, so Page_Load does not continue after it.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 4, 48) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' Partial-load cleanup for one shipment: finds each distinct output document with
    ''' DetalleSalida rows for the shipment id, not restricted to the detail, and runs five
    ''' statements per document. The order matters: the three statements before BorraRegistroSurtido
    ''' find their rows through RegistroSurtido entries with IDEstadoRegistroSurtido 5, and
    ''' BorraRegistroSurtido deletes those entries, so moving it earlier would leave the others
    ''' nothing to match. Each statement uses its own DBNew_Class and reports its own errors.
    ''' </summary>
    Private Sub CargaParcial(ByRef Embarque As String)
        Dim _db As DBNew_Class
        Dim sConsulta As String
        Dim tabla As DataTable
        Dim IndiceRenglon As Integer = 0
        Dim DocumentoSalida As String

        _db = New DBNew_Class

        ' Single quotes in the id are doubled to keep it inside the SQL literal; for example O'B
        ' becomes 'O''B'.
        sConsulta = "Select Distinct IDDocumentoSalida from DetalleSalida where IDEmbarque='" + Embarque.Trim.ToString.Replace("'", "''") + "'"

        tabla = _db.ObtienConsulta(sConsulta).Tables(0)

        If tabla.Rows.Count > 0 Then

            For Each r As DataRow In tabla.Rows
                ' IndiceRenglon advances once per pass, so it addresses the same row as r.
                DocumentoSalida = tabla.Rows(IndiceRenglon).Item("IDDocumentoSalida")

                ActualizaConjunto(DocumentoSalida)
                BorraConjuntoTarea(DocumentoSalida)
                BorraTransconjunto(DocumentoSalida)
                ActualizaDetalleSalida(DocumentoSalida)
                BorraRegistroSurtido(DocumentoSalida)
                IndiceRenglon = IndiceRenglon + 1
            Next

        End If

    End Sub
    ''' <summary>
    ''' Deletes the ConjuntoTarea rows of each IDConjunto that has a RegistroSurtido row for this
    ''' document with IDEstadoRegistroSurtido 5. Any exception is shown and swallowed.
    ''' </summary>
    Private Sub BorraConjuntoTarea(ByRef DocumentoSalida As String)
        Dim _db As DBNew_Class

        Dim sConsulta As String
        _db = New DBNew_Class

        Try
            sConsulta = "Delete ConjuntoTarea where IDConjunto in (Select IDConjunto from RegistroSurtido " + vbCrLf
            sConsulta = sConsulta + "where IDDocumentosalida='" + DocumentoSalida.Replace("'", "''") + "' and IDEstadoRegistroSurtido=5)"
            _db.EjecutaQuery(sConsulta)

        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes RegistroSurtido rows by IDConjunto: each row whose IDConjunto appears among this
    ''' document's rows with IDEstadoRegistroSurtido 5 is removed, whatever its own document or
    ''' state. CargaParcial runs it last because the other statements look these rows up.
    ''' </summary>
    Private Sub BorraRegistroSurtido(ByRef DocumentoSalida As String)
        Dim _db As DBNew_Class

        Dim sConsulta As String
        _db = New DBNew_Class

        Try
            sConsulta = "Delete RegistroSurtido where IDConjunto in (Select IDConjunto from RegistroSurtido " + vbCrLf
            sConsulta = sConsulta + "where IDDocumentosalida='" + DocumentoSalida.Replace("'", "''") + "' and IDEstadoRegistroSurtido=5)"
            _db.EjecutaQuery(sConsulta)

        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets CantidadSurtida to CantidadCargada and clears Lote on every line of the document.
    ''' Example: a line with 10 picked and 6 loaded ends with 6 picked.
    ''' </summary>
    Private Sub ActualizaDetalleSalida(ByRef DocumentoSalida As String)
        Dim _db As DBNew_Class

        Dim sConsulta As String
        _db = New DBNew_Class

        Try
            sConsulta = "update DetalleSalida set CantidadSurtida=CantidadCargada , Lote=NULL " + vbCrLf
            sConsulta = sConsulta + "where IDDocumentosalida='" + DocumentoSalida.Replace("'", "''") + "'"
            _db.EjecutaQuery(sConsulta)

        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Updates each Conjunto referenced by this document's RegistroSurtido rows in state 5: the
    ''' location becomes UbicacionVirtual from ConfiguracionBodegacompania, IDContenedor takes the
    ''' set's own IDConjunto, EtiquetaMaestra is cleared, and LoteInterno and Nota2 take the
    ''' document id.
    ''' </summary>
    Private Sub ActualizaConjunto(ByRef DocumentoSalida As String)
        Dim _db As DBNew_Class

        Dim sConsulta As String
        _db = New DBNew_Class

        Try
            sConsulta = "Update Conjunto set IDUbicacion=(Select UbicacionVirtual from ConfiguracionBodegacompania), IDContenedor=IDConjunto, EtiquetaMaestra=NULL," + vbCrLf
            sConsulta = sConsulta + " LoteInterno ='" + DocumentoSalida.Replace("'", "''") + "' ,Nota2='" + DocumentoSalida.Replace("'", "''") + "'" + vbCrLf
            sConsulta = sConsulta + "where IDConjunto in (Select IDConjunto from RegistroSurtido where IDDocumentosalida='" + DocumentoSalida.Replace("'", "''") + "'" + vbCrLf
            sConsulta = sConsulta + "and IDEstadoRegistroSurtido=5)" + vbCrLf
            _db.EjecutaQuery(sConsulta)

        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' For each Conjunto linked to this document's RegistroSurtido rows in state 5 that has a
    ''' ConjuntoOrigen, deletes its TransConjunto rows with IDTipoTransaccion 5, one DELETE per set.
    ''' Sets without an origin are left alone.
    ''' </summary>
    Private Sub BorraTransconjunto(ByRef DocumentoSalida As String)
        Dim _db As DBNew_Class

        Dim sConsulta As String
        _db = New DBNew_Class

        Dim Objetos As New DataSet
        Dim tabla As DataTable
        Dim conjuntoNuevo As String = Nothing
        Dim conjuntoPadre As String = Nothing
        Dim IndiceRenglon As Integer = 0

        Try
            sConsulta = "Select * from conjunto where IDConjunto in " + vbCrLf
            sConsulta = sConsulta + "(Select IDConjunto from RegistroSurtido where IDDocumentosalida='" + DocumentoSalida.Replace("'", "''") + "'" + vbCrLf
            sConsulta = sConsulta + "and IDEstadoRegistroSurtido=5)" + vbCrLf

            Objetos = _db.ObtienConsulta(sConsulta)
            tabla = Objetos.Tables(0)

            If tabla.Rows.Count > 0 Then

                For Each r As DataRow In tabla.Rows
                    ' The IsDBNull test comes first because assigning DBNull to a String throws; a
                    ' null origin becomes Nothing and the set is skipped.
                    If Not IsDBNull(tabla.Rows(IndiceRenglon).Item("ConjuntoOrigen")) Then
                        conjuntoPadre = tabla.Rows(IndiceRenglon).Item("ConjuntoOrigen")
                    Else
                        conjuntoPadre = Nothing
                    End If
                    ' An empty-string origin also compares equal to Nothing, so it is skipped the
                    ' same way.
                    If conjuntoPadre <> Nothing Then
                        conjuntoNuevo = tabla.Rows(IndiceRenglon).Item("IDConjunto")
                        sConsulta = "Delete From TransConjunto Where IDConjunto= '" & conjuntoNuevo.Replace("'", "''") & "' and IDTipoTransaccion=5"
                        _db.EjecutaQuery(sConsulta)
                    End If
                    IndiceRenglon = IndiceRenglon + 1
                Next

            End If

        Catch ex As Exception
            Call Common_Class.DisplayError(Me, ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the CargaParcial setting for the warehouse from the query string and the company from
    ''' the session, returning True only when the first value equals "SI". Any exception, including
    ''' a non-numeric IDBodega or company, yields False. Both ids pass through CLng, so only numbers
    ''' are concatenated into the statement.
    ''' </summary>
    Private Function ValidaCargaParcial()
        Dim valor As Boolean = False
        Dim _db As DBNew_Class
        Dim sConsulta As String
        _db = New DBNew_Class

        Try
            sConsulta = "Select CargaParcial from ConfiguracionBodegaCompania where IDBodega=" + CLng(Page.Request.QueryString.Get("IDBodega")).ToString
            sConsulta = sConsulta + (" and IDCompania=" & CLng(Session("Cia")))
            If _db.ObtienePrimerDato(sConsulta) = "SI" Then
                valor = True
            End If
        Catch ex As Exception
            valor = False
        End Try
        Return valor
    End Function

    ''' <summary>
    ''' Permissions are checked on every request. Header and grids are loaded only on the first
    ''' request; postbacks rely on control values kept in ViewState, and the handlers below refresh
    ''' only the grids they affect.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call Inicializa()
            Call DetalleEmbarque()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the whole cascade from DGDatos1 with the stored sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call refreshGrid1()
    End Sub

    Private Sub cmdRevisaEstado_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRevisaEstado.ServerClick
        Call VerificaEstadoEmbarque()
    End Sub

    Private Sub cmdCancelaSurtido_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelaSurtido.ServerClick
        Call CancelaSurtido()
    End Sub
#Region "DocumentoSalida"
    ''' <summary>
    ''' DGDatos1 has only the filtered mode, so its sort goes straight to refreshGrid1(String).
    ''' </summary>
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        Call refreshGrid1(e.SortExpression)
    End Sub


    ''' <summary>
    ''' The new index is set before refreshing because DataBind renders the page given by
    ''' CurrentPageIndex.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid1()
    End Sub


    ''' <summary>
    ''' Footer items are bound after the data rows, so Items.Count holds the rows on the current
    ''' page at this point, not the total of the query.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " + (DGDatos1.Items.Count).ToString
        End Select
    End Sub

    ''' <summary>
    ''' A manual selection takes the document id from cell 0 and refreshes DGDatos2, which cascades
    ''' further down.
    ''' </summary>
    Private Sub DGDatos1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos1.SelectedIndexChanged
        txtIDDocumentoSalida.Text = DGDatos1.SelectedItem.Cells(0).Text
        Call refreshGrid2()
    End Sub


    ''' <summary>
    ''' With paging off all rows render on one page; the grid is rebound so the change takes effect.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        Call refreshGrid1()
    End Sub
#End Region

#Region "DetallesSalida"
    ''' <summary>
    ''' A checked chkDetalleSalida means DGDatos2 lists the whole shipment detail, so the sort goes
    ''' to the all-records overload, which keeps no ViewState; otherwise the filtered overload
    ''' stores the sort.
    ''' </summary>
    Private Sub DGDatos2_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos2.SortCommand
        If chkDetalleSalida.Checked Then
            Call refreshGrid2(True, e.SortExpression)
        Else
            Call refreshGrid2(e.SortExpression)
        End If
    End Sub


    ''' <summary>
    ''' Paging keeps the current mode; in the filtered mode a stored column sort survives, in the
    ''' all-records mode the default order returns.
    ''' </summary>
    Private Sub DGDatos2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos2.PageIndexChanged
        DGDatos2.CurrentPageIndex = e.NewPageIndex
        If chkDetalleSalida.Checked Then
            Call refreshGrid2(True)
        Else
            Call refreshGrid2()
        End If
    End Sub


    ''' <summary>
    ''' Totals rely on ItemDataBound order: the header resets the five textbox totals, each data row
    ''' adds to them, and the footer prints them. The record label moves because column 0 is visible
    ''' only in the all-records mode.
    ''' </summary>
    Private Sub DGDatos2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadRequerida.Text = 0
                txtTotalCantidadAsignada.Text = 0
                txtTotalCantidadSurtida.Text = 0
                txtTotalCantidadCargada.Text = 0

            ' A row bound while selected has ItemType SelectedItem, so without this case the
            ' selected row would be left out of the totals.
            Case ListItemType.SelectedItem
                Call CeldaGrid2(e)
            Case ListItemType.Item
                Call CeldaGrid2(e)
            Case ListItemType.AlternatingItem
                Call CeldaGrid2(e)
            Case ListItemType.Footer
                If chkDetalleSalida.Checked Then
                    e.Item.Cells(0).Text = "Registros:"
                    e.Item.Cells(2).Text = (DGDatos2.Items.Count).ToString
                Else
                    e.Item.Cells(2).Text = "Registros:"
                    e.Item.Cells(4).Text = (DGDatos2.Items.Count).ToString
                End If
                e.Item.Cells(6).Text = "Total: "
                e.Item.Cells(7).Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                e.Item.Cells(8).Text = Math.Round(CDbl(txtTotalCantidadRequerida.Text), nDECIMALES)
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadAsignada.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadSurtida.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidadCargada.Text), nDECIMALES)
        End Select
    End Sub


    ''' <summary>
    ''' All three document-line keys are set before DGDatos3 is refreshed, because Grid3 reads them.
    ''' </summary>
    Private Sub DGDatos2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos2.SelectedIndexChanged
        txtIDDocumentoSalida.Text = DGDatos2.SelectedItem.Cells(0).Text
        txtIDDetalleSalida.Text = DGDatos2.SelectedItem.Cells(1).Text
        txtIDSubdetalleSalida.Text = DGDatos2.SelectedItem.Cells(3).Text
        Call refreshGrid3()
    End Sub

    Private Sub chkPaginacion2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion2.CheckedChanged
        If chkPaginacion2.Checked = False Then
            DGDatos2.AllowPaging = False
        Else
            DGDatos2.AllowPaging = True
        End If
        If chkDetalleSalida.Checked Then
            Call refreshGrid2(True)
        Else
            Call refreshGrid2()
        End If
    End Sub

    ''' <summary>
    ''' Switching the mode rebinds DGDatos2 with the default sort of the new mode.
    ''' </summary>
    Private Sub chkDetalleSalida_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDetalleSalida.CheckedChanged
        If chkDetalleSalida.Checked Then
            Call refreshGrid2(True)
        Else
            Call refreshGrid2()
        End If
    End Sub
    ''' <summary>
    ''' Only the visibility changes; the grid is not rebound.
    ''' </summary>
    Private Sub chkVisible2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible2.CheckedChanged
        If chkVisible2.Checked Then
            DGDatos2.Visible = True
        Else
            DGDatos2.Visible = False
        End If
    End Sub
#End Region

#Region "DesgloseDetalleTareaSurtido"

    ''' <summary>
    ''' Sort routing for DGDatos3 follows the same rule as DGDatos2, keyed on
    ''' chkDesgloseDetalleTareaSurtido.
    ''' </summary>
    Private Sub DGDatos3_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos3.SortCommand
        If chkDesgloseDetalleTareaSurtido.Checked Then
            Call refreshGrid3(True, e.SortExpression)
        Else
            Call refreshGrid3(e.SortExpression)
        End If
    End Sub


    Private Sub DGDatos3_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos3.PageIndexChanged
        DGDatos3.CurrentPageIndex = e.NewPageIndex
        If chkDesgloseDetalleTareaSurtido.Checked Then
            Call refreshGrid3(True)
        Else
            Call refreshGrid3()
        End If
    End Sub


    ''' <summary>
    ''' Same header-reset, row-sum, footer-print sequence as DGDatos2, here for the required and
    ''' picked quantities.
    ''' </summary>
    Private Sub DGDatos3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos3.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadRequeridaDTS.Text = 0
                txtTotalCantidadSurtidaDTS.Text = 0
            Case ListItemType.SelectedItem
                Call CeldaGrid3(e)
            Case ListItemType.Item
                Call CeldaGrid3(e)
            Case ListItemType.AlternatingItem
                Call CeldaGrid3(e)
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros: " + (DGDatos3.Items.Count).ToString
                e.Item.Cells(4).Text = "Total: "
                e.Item.Cells(5).Text = Math.Round(CDbl(txtTotalCantidadRequeridaDTS.Text), nDECIMALES)
                e.Item.Cells(6).Text = Math.Round(CDbl(txtTotalCantidadSurtidaDTS.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Cell 0 of the selected breakdown row holds the task id that Grid4 and Grid5 filter on.
    ''' </summary>
    Private Sub DGDatos3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos3.SelectedIndexChanged
        txtIDTarea.Text = DGDatos3.SelectedItem.Cells(0).Text
        Call refreshGrid4()
    End Sub

    Private Sub chkPaginacion3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion3.CheckedChanged
        If chkPaginacion3.Checked = False Then
            DGDatos3.AllowPaging = False
        Else
            DGDatos3.AllowPaging = True
        End If
        If chkDesgloseDetalleTareaSurtido.Checked Then
            Call refreshGrid3(True)
        Else
            Call refreshGrid3()
        End If

    End Sub
    ''' <summary>
    ''' Unchecking returns DGDatos3 to the selected document line, which re-selects its first row
    ''' and refreshes DGDatos4.
    ''' </summary>
    Private Sub chkDesgloseDetalleTareaSurtido_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDesgloseDetalleTareaSurtido.CheckedChanged
        If chkDesgloseDetalleTareaSurtido.Checked Then
            Call refreshGrid3(True)
        Else
            Call refreshGrid3()
        End If
    End Sub
    Private Sub chkVisible3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible3.CheckedChanged
        If chkVisible3.Checked Then
            DGDatos3.Visible = True
        Else
            DGDatos3.Visible = False
        End If
    End Sub
#End Region

#Region "DetalleTareas"
    Private Sub DGDatos4_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos4.SortCommand
        If chkTarea.Checked Then
            Call refreshGrid4(True, e.SortExpression)
        Else
            Call refreshGrid4(e.SortExpression)
        End If
    End Sub


    ''' <summary>
    ''' Paging for DGDatos4 keeps its mode; neither mode stores a column sort, so the default
    ''' IDTarea order returns.
    ''' </summary>
    Private Sub DGDatos4_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos4.PageIndexChanged
        DGDatos4.CurrentPageIndex = e.NewPageIndex
        If chkTarea.Checked Then
            Call refreshGrid4(True)
        Else
            Call refreshGrid4()
        End If
    End Sub


    Private Sub DGDatos4_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos4.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + (DGDatos4.Items.Count).ToString
        End Select
    End Sub

    ''' <summary>
    ''' In all-records mode DGDatos4 no longer drives DGDatos5; unchecking goes back to the task in
    ''' txtIDTarea and cascades again.
    ''' </summary>
    Private Sub chkTarea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTarea.CheckedChanged
        If chkTarea.Checked Then
            Call refreshGrid4(True)
        Else
            Call refreshGrid4()
        End If
    End Sub

    Private Sub chkPaginacion4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion4.CheckedChanged
        If chkPaginacion4.Checked = False Then
            DGDatos4.AllowPaging = False
        Else
            DGDatos4.AllowPaging = True
        End If
        If chkTarea.Checked Then
            Call refreshGrid4(True)
        Else
            Call refreshGrid4()
        End If
    End Sub
    Private Sub chkVisible4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible4.CheckedChanged
        If chkVisible4.Checked Then
            DGDatos4.Visible = True
        Else
            DGDatos4.Visible = False
        End If
    End Sub
#End Region

#Region "DetalleTareaSurtido"
    Private Sub DGDatos5_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos5.SortCommand
        If chkDetalleTarea.Checked Then
            Call refreshGrid5(True, e.SortExpression)
        Else
            Call refreshGrid5(e.SortExpression)
        End If
    End Sub


    Private Sub DGDatos5_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos5.PageIndexChanged
        DGDatos5.CurrentPageIndex = e.NewPageIndex
        If chkDetalleTarea.Checked Then
            Call refreshGrid5(True)
        Else
            Call refreshGrid5()
        End If
    End Sub


    Private Sub DGDatos5_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos5.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " + (DGDatos5.Items.Count).ToString
        End Select
    End Sub

    ''' <summary>
    ''' Unchecking rebinds DGDatos5 for txtIDTarea, which also refreshes DGDatos6 through Grid5
    ''' unless chkRegistroSurtido is checked.
    ''' </summary>
    Private Sub chkDetalleTarea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDetalleTarea.CheckedChanged
        If chkDetalleTarea.Checked Then
            Call refreshGrid5(True)
        Else
            Call refreshGrid5()
        End If
    End Sub

    Private Sub chkPaginacion5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion5.CheckedChanged
        If chkPaginacion5.Checked = False Then
            DGDatos5.AllowPaging = False
        Else
            DGDatos5.AllowPaging = True
        End If
        If chkDetalleTarea.Checked Then
            Call refreshGrid5(True)
        Else
            Call refreshGrid5()
        End If
    End Sub
    Private Sub chkVisible5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible5.CheckedChanged
        If chkVisible5.Checked Then
            DGDatos5.Visible = True
        Else
            DGDatos5.Visible = False
        End If
    End Sub

#End Region

#Region "RegistroSurtido"
    Private Sub DGDatos6_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos6.SortCommand
        If chkRegistroSurtido.Checked Then
            Call refreshGrid6(True, e.SortExpression)
        Else
            Call refreshGrid6(e.SortExpression)
        End If
    End Sub

    Private Sub DGDatos6_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos6.PageIndexChanged
        DGDatos6.CurrentPageIndex = e.NewPageIndex
        If chkRegistroSurtido.Checked Then
            Call refreshGrid6(True)
        Else
            Call refreshGrid6()
        End If
    End Sub

    ''' <summary>
    ''' The header resets the picked total, data rows add to it through CeldaGrid6, and the footer
    ''' prints it next to the row count of the current page.
    ''' </summary>
    Private Sub DGDatos6_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos6.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadSurtidaRS.Text = 0
            Case ListItemType.Item
                Call CeldaGrid6(e)
            Case ListItemType.AlternatingItem
                Call CeldaGrid6(e)
            Case ListItemType.Footer
                e.Item.Cells(3).Text = "Registros: " + (DGDatos6.Items.Count).ToString
                e.Item.Cells(9).Text = "Total: "
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadSurtidaRS.Text), nDECIMALES)
        End Select
    End Sub

    Private Sub chkPaginacion6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion6.CheckedChanged
        If chkPaginacion6.Checked = False Then
            DGDatos6.AllowPaging = False
        Else
            DGDatos6.AllowPaging = True
        End If
        If chkRegistroSurtido.Checked Then
            Call refreshGrid6(True)
        Else
            Call refreshGrid6()
        End If
    End Sub
    ''' <summary>
    ''' Checking lists every picking record of the shipment detail and shows columns 4 and 5;
    ''' unchecking returns to the records of the selected document line.
    ''' </summary>
    Private Sub chkRegistroSurtido_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRegistroSurtido.CheckedChanged
        If chkRegistroSurtido.Checked Then
            Call refreshGrid6(True)
        Else
            Call refreshGrid6()
        End If
    End Sub
    Private Sub chkVisible6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible6.CheckedChanged
        If chkVisible6.Checked Then
            DGDatos6.Visible = True
        Else
            DGDatos6.Visible = False
        End If
    End Sub

#End Region

End Class
