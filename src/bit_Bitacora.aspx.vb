' Web Forms page that searches log records by warehouse, process type, user, equipment, date range
' and message text, and shows the one result set in five data grids. Every filter click, page
' change, column sort and paging toggle goes through VerificaFiltro, then ValidaFechas when a date
' is typed, then AplicaFiltro, then one of the refreshGrid overloads. These fetch rows through
' Bitacora_Class and bind the same DataSet to Grid through Grid4. The sort column and direction
' are kept between postbacks in ViewState("CampoOrdena") and ViewState("TipoOrdena"), and lblSort
' remembers the last column clicked. The access check in Page_Load runs on every request before
' any other work.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class bit_Bitacora
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the raw sort expression of the last column clicked while it is sorted ascending, and
    ''' is cleared when that column flips to descending; refreshGrid(String) compares against it to
    ''' decide the direction.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreUsuario As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdUsuario As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDTipoProcesoBitacora As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoProcesoBitacora As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreEquipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEquipo As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEquipo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtMensaje As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoProcesoBitacora As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' DGDatos1 to DGDatos4 get the same DataSet as DGDatos on every refresh; each has its own page
    ''' index, paging checkbox and visibility checkbox.
    ''' </summary>
    Protected WithEvents DGDatos1 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DGDatos2 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DGDatos3 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents DGDatos4 As System.Web.UI.WebControls.DataGrid
    Protected WithEvents chkPaginacion1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPaginacion2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPaginacion3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkPaginacion4 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents txtFechaFinal As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtFechaInicial As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdFechaInicial As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaFinal As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkVisible1 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkVisible2 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkVisible3 As System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkVisible4 As System.Web.UI.WebControls.CheckBox

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente marcador de posición de declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Hides columns 1 and 2 of the main grid while a warehouse filter is set, and shows them
    ''' otherwise. Comparing a String with Nothing in VB treats Nothing as "", so an empty box
    ''' counts as no filter.
    ''' </summary>
    Private Sub VisualizaBodega()
        'Visualiza encabezado de bodega
        If txtIDBodega.Text <> Nothing Then
            DGDatos.Columns(1).Visible = False
            DGDatos.Columns(2).Visible = False
        Else
            DGDatos.Columns(1).Visible = True
            DGDatos.Columns(2).Visible = True
        End If
    End Sub

#Region "Refresca y agrupa los datos en el grid"

    ''' <summary>
    ''' Binds the main grid to the search result. It shares its bind-and-retry pattern with Grid1 to
    ''' Grid4, but only this one also adjusts the warehouse columns.
    ''' </summary>
    Private Sub Grid(ByVal ds As DataSet)


        DGDatos.DataSource = ds

        ' Paging is switched on before binding. The checkbox and grid are then passed to
        ' Common_Class.RevisaTamanoGrid with the value 1.
        Try
            chkPaginacion.Enabled = True
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
        Catch exc As Exception
            ' A narrower filter can leave CurrentPageIndex beyond the last page, which makes
            ' DataBind throw; resetting to page 0 and binding again recovers. For example, on page
            ' 5 with a new result that fits on two pages, the grid falls back to page 1. An error
            ' from this second bind is not caught here.
            DGDatos.CurrentPageIndex = 0
            DGDatos.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
        Finally
            ' Runs in Finally so the warehouse columns match the filter whether the first bind
            ' worked or the retry ran.
            VisualizaBodega()
        End Try

    End Sub

    ''' <summary>
    ''' Same bind with page-zero retry as Grid, for DGDatos1 and its paging checkbox. It has no
    ''' column adjustment.
    ''' </summary>
    Private Sub Grid1(ByVal ds As DataSet)

        DGDatos1.DataSource = ds

        Try
            chkPaginacion1.Enabled = True
            DGDatos1.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion1, 1, DGDatos1)
        Catch exc As Exception
            DGDatos1.CurrentPageIndex = 0
            DGDatos1.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion1, 1, DGDatos1)
        End Try

    End Sub
    ''' <summary>
    ''' Same as Grid1, for DGDatos2.
    ''' </summary>
    Private Sub Grid2(ByVal ds As DataSet)


        DGDatos2.DataSource = ds


        Try
            chkPaginacion2.Enabled = True
            DGDatos2.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion2, 1, DGDatos2)
        Catch exc As Exception
            DGDatos2.CurrentPageIndex = 0
            DGDatos2.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion2, 1, DGDatos2)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Grid1, for DGDatos3.
    ''' </summary>
    Private Sub Grid3(ByVal ds As DataSet)

        DGDatos3.DataSource = ds
        Try
            chkPaginacion3.Enabled = True
            DGDatos3.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion3, 1, DGDatos3)
        Catch exc As Exception
            DGDatos3.CurrentPageIndex = 0
            DGDatos3.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion3, 1, DGDatos3)
        End Try

    End Sub
    ''' <summary>
    ''' Same as Grid1, for DGDatos4.
    ''' </summary>
    Private Sub Grid4(ByVal ds As DataSet)


        DGDatos4.DataSource = ds


        Try
            chkPaginacion4.Enabled = True
            DGDatos4.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion4, 1, DGDatos4)
        Catch exc As Exception
            DGDatos4.CurrentPageIndex = 0
            DGDatos4.DataBind()
            Common_Class.RevisaTamanoGrid(chkPaginacion4, 1, DGDatos4)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Paging, filter and paging-toggle postbacks all come here, so they keep the last column
    ''' sort (IDBitacora ascending until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        Dim bit As New Bitacora_Class
        Dim ds As DataSet

        ' Sort defaults. lblSort gets IDBitacora only when no sort has been chosen yet, so a first
        ' click on the IDBitacora header goes straight to descending.
        bit.CampoOrdena = "IDBitacora"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = bit.CampoOrdena
        bit.TipoOrdena = "ASC"
        ' A stored sort overrides the defaults. ViewState holds the table-qualified column name
        ' (for example B.IDUsuario), not the raw header expression.
        If ViewState("CampoOrdena") IsNot Nothing Then
            bit.CampoOrdena = CStr(ViewState("CampoOrdena"))
            bit.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Each filter is passed to Bitacora_Class only when its box has text. Empty boxes leave
        ' those properties unset, so they do not restrict the search.
        If txtIDBodega.Text <> Nothing Then
            bit.IDBodega = txtIDBodega.Text
        End If
        If txtIDTipoProcesoBitacora.Text <> Nothing Then
            bit.IDTipoProcesoBitacora = txtIDTipoProcesoBitacora.Text
        End If
        If txtIDUsuario.Text <> Nothing Then
            bit.IDUsuario = Trim(txtIDUsuario.Text)
        End If
        If txtIDEquipo.Text <> Nothing Then
            bit.IDEquipo = txtIDEquipo.Text
        End If
        If txtFechaInicial.Text <> Nothing Then
            ' The start date is set to 00:00:00 and the end date below to 23:59:59, so the whole
            ' final day is included. Entering the same day in both boxes returns every record of
            ' that day.
            bit.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            bit.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        If txtMensaje.Text <> Nothing Then
            bit.Mensaje = txtMensaje.Text.Trim
        End If


        ' One query feeds all five grids. Each grid keeps its own page index across the rebinding.
        ds = bit.SeleccionaBuscaGeneral

        ' On a query error the message is shown and no grid is rebound, so the grids keep what
        ' they showed before.
        If bit.Err Then
            Common_Class.DisplayError(Me, bit.ErrorStr, False)
        Else
            Grid(ds)
            Grid1(ds)
            Grid2(ds)
            Grid3(ds)
            Grid4(ds)
        End If

        bit = Nothing

    End Sub

    ''' <summary>
    ''' Sorts by the clicked column and stores that choice for later postbacks. The rest of the
    ''' search is the same as in the parameterless overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim bit As New Bitacora_Class
        Dim ds As DataSet

        'Aqui debemos checar los nombres en las listas desplegables anteriores y poner el nombre completo de la tabla y campo
        Select Case _CampoOrdena
            ' These four header expressions are mapped to their qualified B. names; any other
            ' expression is passed through unchanged.
            Case "IDBodega"
                bit.CampoOrdena = "B.IDBodega"
            Case "IDTipoProcesoBitacora"
                bit.CampoOrdena = "B.IDTipoProcesoBitacora"
            Case "IDUsuario"
                bit.CampoOrdena = "B.IDUsuario"
            Case "IDEquipo"
                bit.CampoOrdena = "B.IDEquipo"
            Case Else
                bit.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the column that is already sorted ascending flips it to descending and clears
        ' lblSort, so a third click sorts ascending again. For example, IDUsuario gives ASC, then
        ' DESC, then ASC. Clicking a different column always starts ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            bit.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            bit.TipoOrdena = "ASC"
        End If
        ' Saves the mapped name and direction, so that paging, filter and checkbox postbacks,
        ' which call refreshGrid(), reuse this sort.
        ViewState("CampoOrdena") = bit.CampoOrdena
        ViewState("TipoOrdena") = bit.TipoOrdena

        ' Same filter handling as refreshGrid(): empty boxes are skipped, and the dates are
        ' widened to whole days.
        If txtIDBodega.Text <> Nothing Then
            bit.IDBodega = txtIDBodega.Text
        End If
        If txtIDTipoProcesoBitacora.Text <> Nothing Then
            bit.IDTipoProcesoBitacora = txtIDTipoProcesoBitacora.Text
        End If
        If txtIDUsuario.Text <> Nothing Then
            bit.IDUsuario = Trim(txtIDUsuario.Text)
        End If
        If txtIDEquipo.Text <> Nothing Then
            bit.IDEquipo = txtIDEquipo.Text
        End If
        If txtFechaInicial.Text <> Nothing Then
            bit.FechaHoraInicial = AgregaHoraAFecha(ConvierteFecha(txtFechaInicial.Text.Trim), 0, 0, 0)
        End If
        If txtFechaFinal.Text <> Nothing Then
            bit.FechaHoraFinal = AgregaHoraAFecha(ConvierteFecha(txtFechaFinal.Text.Trim), 23, 59, 59)
        End If
        If txtMensaje.Text <> Nothing Then
            bit.Mensaje = txtMensaje.Text.Trim
        End If

        ' Errors are shown instead of binding, the same as in refreshGrid().
        ds = bit.SeleccionaBuscaGeneral

        If bit.Err Then
            Common_Class.DisplayError(Me, bit.ErrorStr, False)
        Else
            Grid(ds)
            Grid1(ds)
            Grid2(ds)
            Grid3(ds)
            Grid4(ds)
        End If

        bit = Nothing
    End Sub

    'Filtros disponibles
    Private Sub AplicaFiltro(ByVal _CampoOrdena As String)

        ' Looks up the display name for each filter ID with the matching readIndex call, and
        ' clears the name when the ID box is empty. This keeps the name boxes consistent with the
        ' IDs about to be searched.
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
        Else
            txtNombreBodega.Text = Nothing
        End If
        If txtIDTipoProcesoBitacora.Text <> Nothing Then
            txtNombreTipoProcesoBitacora.Text = TipoProcesoBitacora_Class.readIndex(txtIDTipoProcesoBitacora.Text)
        Else
            txtNombreTipoProcesoBitacora.Text = Nothing
        End If
        If txtIDUsuario.Text <> Nothing Then
            txtNombreUsuario.Text = Usuario_Class.readIndex(Trim(txtIDUsuario.Text))
        Else
            txtNombreUsuario.Text = Nothing
        End If
        If txtIDEquipo.Text <> Nothing Then
            txtNombreEquipo.Text = Equipo_Class.readIndex(Trim(txtIDEquipo.Text))
        Else
            txtNombreEquipo.Text = Nothing
        End If

        ' An empty or missing sort expression keeps the last column sort (IDBitacora ascending until
        ' one is chosen).
        If _CampoOrdena = Nothing Then
            ' Reached when the call came from a button, a page change or a checkbox, and not from
            ' a column header.
            refreshGrid()
        Else
            refreshGrid(_CampoOrdena)
        End If

    End Sub
    ''' <summary>
    ''' Applies the filter only when both dates are given, both pass ValidaFecha, and the start date
    ''' is not after the end date. Otherwise it shows one error and leaves the grids unchanged.
    ''' </summary>
    Private Sub ValidaFechas(ByVal _CampoOrdena As String)
        Dim bRes1 As Boolean = True
        Dim bRes2 As Boolean = True
        Dim _FechaInicial As DateTime
        Dim _FechaFinal As DateTime

        ' Once either date box has text, both become required. The checks run in a fixed order
        ' (missing start, missing end, bad start, bad end, start after end), and only the first
        ' problem is reported.
        If txtFechaInicial.Text <> Nothing Then
            If txtFechaFinal.Text <> Nothing Then
                If txtFechaInicial.Text <> Nothing Then
                    bRes1 = ValidaFecha(txtFechaInicial.Text.Trim)
                End If
                If txtFechaFinal.Text <> Nothing Then
                    bRes2 = ValidaFecha(txtFechaFinal.Text.Trim)
                End If
                If bRes1 = True Then
                    If bRes2 = True Then
                        _FechaInicial = ConvierteFecha(txtFechaInicial.Text.Trim)
                        _FechaFinal = ConvierteFecha(txtFechaFinal.Text.Trim)
                        ' An equal start and end date passes, which allows a single-day search.
                        If _FechaInicial <= _FechaFinal Then
                            AplicaFiltro(_CampoOrdena)
                        Else
                            Common_Class.DisplayError(Me, "La fecha inicial debe ser menor o igual a la fecha final", False)
                        End If
                    Else
                        Common_Class.DisplayError(Me, "El formato de la fecha final es incorrecto", False)
                    End If
                Else
                    Common_Class.DisplayError(Me, "El formato de la fecha inicial es incorrecto", False)
                End If
            Else
                Common_Class.DisplayError(Me, "No se ha especificado la fecha final", False)
            End If
        Else
            Common_Class.DisplayError(Me, "No se ha especificado la fecha inicial", False)
        End If

    End Sub
    ''' <summary>
    ''' Common entry point for every event that refreshes the data. A Nothing sort expression means
    ''' the last stored sort is kept.
    ''' </summary>
    Private Sub VerificaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' When both date boxes are empty, date validation is skipped and the search runs with no
        ' date limits.
        If txtFechaInicial.Text = Nothing And txtFechaFinal.Text = Nothing Then
            AplicaFiltro(_CampoOrdena)
        Else
            ValidaFechas(_CampoOrdena)
        End If

    End Sub
    'Control de Acceso
    Private Sub ValidaPermisos()

        ' Checks that the signed-in user's session role may open the reports function of the
        ' Framework system.
        Dim seg As New Seguridad_Class

        ' Seguridad_Class.EliminaCookie is called on postbacks only.
        If Page.IsPostBack Then _
            seg.EliminaCookie(Page)

        ' On failure Response.Redirect ends the current response, so no filter or grid code runs
        ' for that request.
        If Not (seg.Valida(User.Identity.Name, Session("Rol"), Common_Class.eSistema.Framework, Common_Class.eFuncionalidad.Reportes, Common_Class.eTransaccion.Abrir)) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        seg = Nothing

    End Sub


    'Eventos de la Página
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        'Valida Permisos
        ValidaPermisos()
        'Visualiza usuario y Compañía
        If Not Page.IsPostBack Then
            ' The user and company boxes are filled only on the first request and then keep their
            ' values through postback state. No grid is bound here, so results appear only after
            ' the first filter, page or sort event.
            lblUsuario.Text = User.Identity.Name
            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")
        End If


    End Sub

    'Botones

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Applies the filter without a sort expression, so the last column sort stays in effect.
        VerificaFiltro()
    End Sub

#Region "Paginación en Datagrid"

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page is set before refreshing because the Grid methods bind using
        ' CurrentPageIndex. Only this grid changes page, although all five are refetched.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
    Private Sub DGDatos2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos2.PageIndexChanged
        DGDatos2.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
    Private Sub DGDatos3_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos3.PageIndexChanged
        DGDatos3.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub
    Private Sub DGDatos4_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos4.PageIndexChanged
        DGDatos4.CurrentPageIndex = e.NewPageIndex
        VerificaFiltro()
    End Sub

#End Region

    'Data Grid Events
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Verifica que tipo de item hay ( header, footer, item, etc )
        Select Case e.Item.ItemType
            ' Si es footer, muestra el número de registros
            Case ListItemType.Footer
                ' Items holds only the rows on the current page, so with paging on the footer
                ' shows the count for that page, not the total found.
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString()
        End Select
    End Sub
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        ' Verifica que tipo de item hay ( header, footer, item, etc )
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Same footer row count as DGDatos, for DGDatos1.
                e.Item.Cells(0).Text = "Registros: " & DGDatos1.Items.Count.ToString()
        End Select
    End Sub
    Private Sub DGDatos2_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound
        ' Verifica que tipo de item hay ( header, footer, item, etc )
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Same footer row count as DGDatos, for DGDatos2.
                e.Item.Cells(0).Text = "Registros: " & DGDatos2.Items.Count.ToString()
        End Select
    End Sub
    Private Sub DGDatos3_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos3.ItemDataBound
        ' Verifica que tipo de item hay ( header, footer, item, etc )
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Same footer row count as DGDatos, for DGDatos3.
                e.Item.Cells(0).Text = "Registros: " & DGDatos3.Items.Count.ToString()
        End Select
    End Sub
    Private Sub DGDatos4_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos4.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' Same footer row count as DGDatos, for DGDatos4.
                e.Item.Cells(0).Text = "Registros: " & DGDatos4.Items.Count.ToString()
        End Select
    End Sub

#Region "Data Grid Sort Order Events"

    ''' <summary>
    ''' Sorting from any of the five grids goes through the same shared sort state, so all grids are
    ''' re-sorted together.
    ''' </summary>
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        VerificaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        VerificaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos2_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos2.SortCommand
        VerificaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos3_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos3.SortCommand
        VerificaFiltro(e.SortExpression)
    End Sub
    Private Sub DGDatos4_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos4.SortCommand
        VerificaFiltro(e.SortExpression)
    End Sub
#End Region

#Region "CheckBox Click Events"

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Changing AllowPaging has no effect until the grid is bound again, so the search is rerun
        ' right after.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        ' Same paging toggle and refetch as chkPaginacion, for DGDatos1.
        If Not chkPaginacion1.Checked Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub

    ''' <summary>
    ''' Only shows or hides the grid, with no refetch. A hidden grid is still bound on each refresh.
    ''' Only grids 1 to 4 have this checkbox.
    ''' </summary>
    Private Sub chkVisible1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible1.CheckedChanged
        If chkVisible1.Checked Then
            DGDatos1.Visible = True
        Else
            DGDatos1.Visible = False
        End If
    End Sub
    Private Sub chkPaginacion2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion2.CheckedChanged
        ' Same paging toggle and refetch, for DGDatos2.
        If Not chkPaginacion2.Checked Then
            DGDatos2.AllowPaging = False
        Else
            DGDatos2.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub

    Private Sub chkVisible2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible2.CheckedChanged
        ' Visibility only, as for chkVisible1.
        If chkVisible2.Checked Then
            DGDatos2.Visible = True
        Else
            DGDatos2.Visible = False
        End If
    End Sub
    Private Sub chkPaginacion3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion3.CheckedChanged
        ' Same paging toggle and refetch, for DGDatos3.
        If Not chkPaginacion3.Checked Then
            DGDatos3.AllowPaging = False
        Else
            DGDatos3.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub

    Private Sub chkVisible3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible3.CheckedChanged
        ' Visibility only, as for chkVisible1.
        If chkVisible3.Checked Then
            DGDatos3.Visible = True
        Else
            DGDatos3.Visible = False
        End If
    End Sub
    Private Sub chkPaginacion4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion4.CheckedChanged
        ' Same paging toggle and refetch, for DGDatos4.
        If Not chkPaginacion4.Checked Then
            DGDatos4.AllowPaging = False
        Else
            DGDatos4.AllowPaging = True
        End If
        VerificaFiltro()
    End Sub
    Private Sub chkVisible4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisible4.CheckedChanged
        ' Visibility only, as for chkVisible1.
        If chkVisible4.Checked Then
            DGDatos4.Visible = True
        Else
            DGDatos4.Visible = False
        End If
    End Sub

#End Region

End Class
