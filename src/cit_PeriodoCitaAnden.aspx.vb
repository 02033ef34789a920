''' <summary>
''' Lets a user pick an available appointment period for a chosen date, works out the appointment's
''' start and end, and passes them to cit_CitaTransporte_ABC.aspx. On the first load it checks
''' permissions, reads the warehouse, company, reception type, date and optional transport type from
''' the query string and session, and binds the grid of available periods. Selecting a row copies
''' its ID and time into text boxes. Aceptar joins the date and time, adds the configured tolerance,
''' rejects an end that is not later than now, and stores the values as per-user variables keyed by
''' the target page's path before redirecting. Regresar also redirects there, but first clears those
''' variables when txtIDAnden is empty.
''' </summary>
Public Class cit_PeriodoCitaAnden
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Removes the four per-user variables that this page feeds to cit_CitaTransporte_ABC.aspx. The
    ''' target page therefore cannot pick up a period chosen on an earlier visit. One Config object
    ''' is reused, with only NombreVariable changing between deletions.
    ''' </summary>
    Private Sub EliminaVariables()
        Dim Config As New VariablesPC_Class
        Dim Session_Usuario As String = lblUsuario.Text

        'Del grid
        Config.IDUsuario = Session_Usuario
        Config.NombreVariable = "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.IDPeriodoCita"
        Config.Elimina(VariablesPC_Class.TipoEliminacion.PorUsuarioNombreVariable)

        Config.NombreVariable = "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.IDAnden"
        Config.Elimina(VariablesPC_Class.TipoEliminacion.PorUsuarioNombreVariable)

        Config.NombreVariable = "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.FechaHoraInicio"
        Config.Elimina(VariablesPC_Class.TipoEliminacion.PorUsuarioNombreVariable)

        Config.NombreVariable = "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.FechaHoraFin"
        Config.Elimina(VariablesPC_Class.TipoEliminacion.PorUsuarioNombreVariable)
    End Sub

    ''' <summary>
    ''' Err is checked only once, after all three writes. The keys use the target page's path, and
    ''' the user comes from lblUsuario, which is set on the first load and kept across postbacks.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Config As New VariablesPC_Class
        Dim Session_Usuario As String = lblUsuario.Text

        Config.Escribe(Session_Usuario, "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.IDPeriodoCita", txtIDPeriodoCita.Text)
        Config.Escribe(Session_Usuario, "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.FechaHoraInicio", txtFechaHoraInicio.Text)
        Config.Escribe(Session_Usuario, "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx.FechaHoraFin", txtFechaHoraFin.Text)
        If Config.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If
    End Sub

    ''' <summary>
    ''' Fills txtIDUnidadTiempo and txtTiempoTolerancia from the configuration for this warehouse,
    ''' company and reception type. It returns True only when SeleccionaProceso reports no error.
    ''' The CType conversions are not guarded here. Empty or non-numeric IDs throw to the caller,
    ''' and from CalculaFechaHora they reach its inner handler.
    ''' </summary>
    Private Function ConfiguracionCita() As Boolean
        Dim Config As New ConfiguracionCita_Class
        Dim Reader As Boolean = False

        Config.IDBodega = CType(txtIDBodega.Text, Long)
        Config.IDCompania = CType(txtIDCompania.Text, Long)
        Config.IDTipoRecepcion = CType(txtIDTipoRecepcion.Text, Integer)
        Config.SeleccionaProceso()

        If Config.Err Then
            Common_Class.DisplayError(Me, Config.ErrorStr, False)
        Else
            Reader = True
            txtIDUnidadTiempo.Text = CType(Config.IDUnidadTiempo, String)
            txtTiempoTolerancia.Text = Config.TiempoTolerancia
        End If
        Config = Nothing

        Return Reader
    End Function
    Private Function CalculaFechaHoraFin() As Boolean
        Dim InicioCita As DateTime
        Dim Reader As Boolean = False
        Dim Horas As Integer = 0
        Dim Minutos As Integer = 0
        Dim Dias As Integer = 0

        ' The tolerance text boxes are read only after ConfiguracionCita succeeds, so their values
        ' come from this request and not from an earlier one.
        If ConfiguracionCita() Then
            Try
                AgregaUnidadTiempo(CType(txtIDUnidadTiempo.Text, Integer), CType(txtTiempoTolerancia.Text, Integer), Horas, Minutos, Dias)

                InicioCita = ConvierteFecha(txtFechaHoraInicio.Text)

                ' Only the first positive amount is applied, in the order hours, minutes, days,
                ' and Exit Try skips the rest. For example, Horas=2 with Minutos=30 adds only the
                ' hours. If all three stay at zero, no branch runs and the function returns False.
                If Horas > 0 Then
                    Try
                        txtFechaHoraFin.Text = CType(AgregaHoraAFecha(InicioCita, 0, Horas, 0), String)
                        Reader = True
                    Catch ex As Exception
                        Common_Class.DisplayError(Me, ex.Message, False)
                    End Try
                    Exit Try
                End If

                If Minutos > 0 Then
                    Try
                        txtFechaHoraFin.Text = CType(AgregaHoraAFecha(InicioCita, Minutos, 0, 0), String)
                        Reader = True
                    Catch ex As Exception
                        Common_Class.DisplayError(Me, ex.Message, False)
                    End Try
                    Exit Try
                End If

                If Dias > 0 Then
                    Try
                        txtFechaHoraFin.Text = CType(AgregaDiaAFecha(InicioCita, Dias), String)
                        Reader = True
                    Catch ex As Exception
                        Common_Class.DisplayError(Me, ex.Message, False)
                    End Try
                    Exit Try
                End If

            Catch ex As Exception
                Common_Class.DisplayError(Me, ex.Message, False)
            End Try
        End If

        Return Reader
    End Function
    Private Function CalculaFechaHora() As Boolean
        Dim Fecha As DateTime
        Dim Reader As Boolean = False
        Dim Hora As String
        Dim Hr As Integer
        Dim Min As Integer
        Dim Seg As Integer

        ' txtHora holds the time copied from the selected row's fifth cell. It is read as hours,
        ' minutes and seconds by three successive ObtieneSubCadena calls on the same variable.
        Hora = txtHora.Text

        Try
            Hr = CType(ObtieneSubCadena(Hora, ":"), Integer)
            Min = CType(ObtieneSubCadena(Hora, ":"), Integer)
            Seg = CType(ObtieneSubCadena(Hora, ":"), Integer)
            ' A non-numeric time piece or an unreadable date throws here and lands in the outer
            ' handler, leaving Reader False and txtFechaHoraInicio unchanged.
            Fecha = ConvierteFecha(txtFechaCita.Text)

            Try
                txtFechaHoraInicio.Text = CType(AgregaHoraAFecha(Fecha, Hr, Min, Seg), String)
                Reader = CalculaFechaHoraFin()
                If Reader Then
                    ' Rejects a slot whose end, tolerance included, is already past. For example,
                    ' a start today at 10:00 with a 30-minute tolerance ends at 10:30, so a
                    ' request at 10:45 is refused.
                    If (ConvierteFecha(txtFechaHoraFin.Text) <= System.DateTime.Now) Then
                        Reader = False
                        Common_Class.DisplayError(Me, "La fecha/hora fin de la cita mas la tolerancia es menor o igual a la fecha/hora actual", False)
                    End If
                End If
            Catch ex As Exception
                Common_Class.DisplayError(Me, ex.Message, False)
            End Try

        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message, False)
        End Try

        Return Reader
    End Function

    Private Sub Grid1(ByVal _PeriodoCita As PeriodoCita_Class)
        Dim DS As DataSet
        Dim i As Integer
        Dim Hora As String

        ' The current time is sent only when the chosen date is today. For other dates, Hora on
        ' the object is left as it was created.
        Hora = ObtieneHora(Date.Now)

        _PeriodoCita.Dia = txtDia.Text
        _PeriodoCita.Fecha = txtFechaCita.Text
        'Si es del dia actual se obtiene la hora (horas minutos y segundos) actual del sistema 
        If ConvierteFecha(txtFechaCita.Text).Date = Date.Today Then
            _PeriodoCita.Hora = Hora
        End If

        ' Fetches the available periods using the day name, date, optional time and the sort
        ' fields set by the refreshGrid1 overloads.
        DS = _PeriodoCita.Selecciona(PeriodoCita_Class.OpcionConsulta.SeleccionaPeriodoCitaDisponible)

        If _PeriodoCita.Err Then
            Common_Class.DisplayError(Me, _PeriodoCita.ErrorStr, False)
        Else
            DGDatos1.DataSource = DS
            ' Binding can fail when CurrentPageIndex is past the last page after the data shrinks.
            ' The catch goes back to the first page and binds again.
            Try
                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos1)
            Finally
                ' If the first row is visible the loop stops at once with row 0 selected. With a
                ' selection, its ID goes to txtIDPeriodoCita and the paging choice is saved for
                ' this user and page path.
                If DGDatos1.Items.Count > 0 Then
                    Do
                        DGDatos1.SelectedIndex = 0
                        If DGDatos1.Items(DGDatos1.SelectedIndex).Visible = True Then Exit Do
                        i = i + 1
                        If i <= DGDatos1.Items.Count Then
                            DGDatos1.SelectedIndex = i
                        Else
                            DGDatos1.SelectedIndex = -1
                        End If
                    Loop Until i = DGDatos1.Items.Count
                    If DGDatos1.SelectedIndex > -1 Then
                        txtIDPeriodoCita.Text = DGDatos1.SelectedItem.Cells(0).Text
                        Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion1.Checked, Nothing)
                    End If
                Else
                    ' With no rows, the grid is unbound so it renders empty rather than keeping
                    ' the data set just assigned.
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rebinds with the stored sort, or by default IDPeriodoCita ascending. Setting lblSort on the
    ''' default path means a first click on IDPeriodoCita toggles to descending.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim _PeriodoCita As New PeriodoCita_Class

        _PeriodoCita.CampoOrdena = "IDPeriodoCita"
        If ViewState("CampoOrdena1") Is Nothing Then lblSort.Text = _PeriodoCita.CampoOrdena
        _PeriodoCita.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            _PeriodoCita.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            _PeriodoCita.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If
        Grid1(_PeriodoCita)
        _PeriodoCita = Nothing
    End Sub
    ''' <summary>
    ''' Header clicks cycle the sort. Clicking a new column sorts ascending and remembers it in
    ''' lblSort. Clicking it again sorts descending and clears lblSort, so a third click is
    ''' ascending again. The result is saved in ViewState for paging and rebinding.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)
        Dim _PeriodoCita As New PeriodoCita_Class

        Select Case _CampoOrdena
            Case "IDPeriodoCita"
                _PeriodoCita.CampoOrdena = "IDPeriodoCita"
            Case Else
                _PeriodoCita.CampoOrdena = _CampoOrdena
        End Select
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _PeriodoCita.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _PeriodoCita.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena1") = _PeriodoCita.CampoOrdena
        ViewState("TipoOrdena1") = _PeriodoCita.TipoOrdena
        Grid1(_PeriodoCita)
        _PeriodoCita = Nothing
    End Sub

    Private Sub Inicializa()
        ' IDBodega, IDTipoRecepcion and FechaCita must be present and valid, because their
        ' conversions throw otherwise. IDTipoTransporte is optional and is looked up only when
        ' given.
        txtIDBodega.Text = Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CType(txtIDBodega.Text, Long))

        'Obtiene la compañia de la session
        txtIDCompania.Text = CType((Session("Cia")), String)
        txtNombreCompania.Text = CType((Session("CiaDesc")), String)

        txtIDTipoRecepcion.Text = Page.Request.QueryString.Get("IDTipoRecepcion")
        txtNombreTipoRecepcion.Text = EntidadC_Class.readIndex(CType(txtIDTipoRecepcion.Text, Integer), EntidadC_Class.Entidad.TipoRecepcion)

        txtFechaCita.Text = Page.Request.QueryString.Get("FechaCita")
        ' txtDia holds the weekday name of the chosen date. Grid1 passes it to the available-slot
        ' query.
        txtDia.Text = Common_Class.DiaDeSemana(DatePart(DateInterval.Weekday, ConvierteFecha(txtFechaCita.Text), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1))

        txtIDTipoTransporte.Text = Page.Request.QueryString.Get("IDTipoTransporte")
        If txtIDTipoTransporte.Text <> Nothing Then
            txtNombreTipoTransporte.Text = TipoTransporte_Class.readIndex(CType(txtIDTipoTransporte.Text, Long))
        End If

    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. On postbacks it first removes a cookie through
    ''' Seguridad_Class. If Valida refuses, the user is redirected to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seg As New Seguridad_Class
        If Page.IsPostBack = True Then
            Seg.EliminaCookie(Page)
        End If
        If Seg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 4, 48) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seg = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()

        ' Setup and the first bind happen only on the initial GET. Postbacks rely on ViewState for
        ' the text boxes, sort and grid.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            refreshGrid1()
        End If
    End Sub

    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        refreshGrid1(e.SortExpression)
    End Sub
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        ' The new page index must be set before rebinding, because refreshGrid1 binds whatever
        ' CurrentPageIndex holds.
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        refreshGrid1()
    End Sub
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' At footer time Items holds only the data rows bound so far, meaning those on the
                ' current page when paging is on.
                e.Item.Cells(1).Text = "Registros: " & DGDatos1.Items.Count.ToString
        End Select
    End Sub
    Private Sub DGDatos1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos1.SelectedIndexChanged
        ' Cell 0 is the period ID and cell 4 its time, which CalculaFechaHora later splits into
        ' hours, minutes and seconds.
        txtIDPeriodoCita.Text = DGDatos1.SelectedItem.Cells(0).Text
        txtHora.Text = DGDatos1.SelectedItem.Cells(4).Text
    End Sub

    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        ' Paging is toggled before rebinding so the new setting applies to the bind that follows.
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        refreshGrid1()
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Values are stored and the page is left only when the start and end could be computed and
        ' the end is still in the future. Otherwise the error stays on this page.
        If CalculaFechaHora() Then
            EscribeValores()
            Response.Redirect("/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?URLOrigen=/LORSANIX/Cita/cit_PeriodoCitaAnden.aspx")
        End If
    End Sub

    Private Sub cmdRegresar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegresar.ServerClick, cmdRegresar3.ServerClick
        ' Stored variables are cleared only when txtIDAnden is empty. Both return buttons share
        ' this handler, and URLOrigen tells the target page where the user came from.
        If txtIDAnden.Text = Nothing Then
            EliminaVariables()
        End If
        Response.Redirect("/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?URLOrigen=/LORSANIX/Cita/cit_PeriodoCitaAnden.aspx")
    End Sub
End Class
