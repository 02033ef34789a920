' Shows, for a warehouse dock given in the query string, the inbound documents of its current
' transport reception in one grid, and the lines of the selected document in a second grid.
' Page_Load checks permissions on every request. On the first request it fills the header fields,
' finds the dock's reception and loads the document grid, which selects its first row and loads
' that document's lines. When the dock has no reception, the request is sent on to the
' exit-monitoring page with the same four query values. Each grid keeps its sort column and
' direction under its own ViewState keys, while both grids share lblSort to toggle direction.
#Region "Option Statements"

Option Explicit On

#End Region

#Region "Imports Statements"

Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls

#End Region

Public Class mon_MonitoreoAndenDetEntrada
    Inherits System.Web.UI.Page

#Region "Windows Form Designer generated code "

    '''<summary>
    '''Método necesario para la compatibilidad con el Diseñador de Windows Forms.
    '''No se puede modificar el contenido del método con el editor de código.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Page_Init"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Grid"

    ''' <summary>
    ''' Binds the document grid for the reception in txtIDRecepcion, using the sort already set on
    ''' the passed object, then selects the first row and loads its lines. Data-access errors come
    ''' back through Err and ErrorStr rather than as exceptions, so they are shown on the page and
    ''' the grid is not rebound.
    ''' </summary>
    Private Sub Grid(ByVal _RecepcionDoctoIngreso As RecepcionDoctoIngreso_Class)

        Dim dsConsulta As DataSet
        Dim MyPage As Page

        _RecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dsConsulta = _RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        If _RecepcionDoctoIngreso.Err = True Then

            MyPage = CType(Me, Page)
            Common_Class.DisplayError(MyPage, _RecepcionDoctoIngreso.ErrorStr, False)

        Else

            DGDatos.DataSource = dsConsulta

            ' A bind that throws, such as when the kept page index is past the last page of a
            ' smaller result, is retried from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try

            If DGDatos.Items.Count > 0 Then
                DGDatos.SelectedIndex = 0
                txtIDDocumentoIngreso.Text = DGDatos.SelectedItem.Cells(0).Text
                ' In Visual Basic a string compares equal to Nothing when it is empty, so the
                ' lines load only when the first row's first cell has text.
                If txtIDDocumentoIngreso.Text <> CType(Nothing, String) Then
                    ' refreshGrid1 may write its own default into the shared lblSort, so the
                    ' document grid's toggle state is saved and put back around the call.
                    Dim sortActual As String = lblSort.Text
                    refreshGrid1()
                    lblSort.Text = sortActual
                End If
            End If

        End If

        If dsConsulta IsNot Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the document grid with the sort kept in ViewState, or with RDI.IDDocumentoIngreso
    ''' ascending when no column sort has been chosen yet.
    ''' </summary>
    Private Sub refreshGrid()

        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class

        _RecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
        ' The default written to lblSort is the qualified field name, which differs from the sort
        ' expression IDDocumentoIngreso, so the first click on that column still sorts ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _RecepcionDoctoIngreso.CampoOrdena
        _RecepcionDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _RecepcionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _RecepcionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_RecepcionDoctoIngreso)

        _RecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Handles a header click: maps the grid's sort expression to a query field, toggles the
    ''' direction and stores both in ViewState for later rebinds.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim dsConsulta As DataSet

        ' IDDocumentoIngreso and IDEstadoIngreso are qualified with their table aliases; any other
        ' expression is passed to the query unchanged.
        Select Case _CampoOrdena
            Case "IDDocumentoIngreso"
                _RecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
            Case "IDEstadoIngreso"
                _RecepcionDoctoIngreso.CampoOrdena = "DI.IDEstadoIngreso"
            Case Else
                _RecepcionDoctoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last clicked expression. Clicking IDEstadoIngreso with lblSort empty
        ' sorts ascending and stores it; clicking it again matches, sorts descending and clears
        ' lblSort, so a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = CType(Nothing, String)
            _RecepcionDoctoIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _RecepcionDoctoIngreso.TipoOrdena = "ASC"
        End If
        ' Saved after mapping, so refreshGrid() reuses the qualified field and direction when the
        ' page changes or paging is switched.
        ViewState("CampoOrdena") = _RecepcionDoctoIngreso.CampoOrdena
        ViewState("TipoOrdena") = _RecepcionDoctoIngreso.TipoOrdena

        Grid(_RecepcionDoctoIngreso)

        _RecepcionDoctoIngreso = Nothing
        If dsConsulta IsNot Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Binds the line grid to the lines of the reception and document held in the text boxes, using
    ''' the sort set on the passed object; errors are shown and the grid is not rebound.
    ''' </summary>
    Private Sub Grid1(ByVal _RecepcionDetIngreso As RecepcionDetIngreso_Class)

        Dim dsConsulta As DataSet
        Dim MyPage As Page

        _RecepcionDetIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        _RecepcionDetIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim

        dsConsulta = _RecepcionDetIngreso.Selecciona(RecepcionDetIngreso_Class.OpcionConsulta.SeleccionaRecepcionDoctoIngreso)

        If _RecepcionDetIngreso.Err = True Then
            MyPage = CType(Me, Page)
            Common_Class.DisplayError(MyPage, _RecepcionDetIngreso.ErrorStr, False)
        Else

            DGDatos1.DataSource = dsConsulta

            ' Same page-index recovery as the document grid.
            Try
                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()
            Catch ex As Exception
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()
            End Try

        End If

        If dsConsulta IsNot Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the line grid with the sort kept under the CampoOrdena1 and TipoOrdena1 keys,
    ''' defaulting to RDI.IDDocumentoIngreso ascending.
    ''' </summary>
    Private Sub refreshGrid1()

        Dim _RecepcionDoctoIngreso As New RecepcionDetIngreso_Class

        ' lblSort is shared with the document grid, so this overwrites the sort state that
        ' refreshGrid(String) compares against while no column sort was chosen for this grid.
        _RecepcionDoctoIngreso.CampoOrdena = "RDI.IDDocumentoIngreso"
        If ViewState("CampoOrdena1") Is Nothing Then lblSort.Text = _RecepcionDoctoIngreso.CampoOrdena
        _RecepcionDoctoIngreso.TipoOrdena = "ASC"
        If ViewState("CampoOrdena1") IsNot Nothing Then
            _RecepcionDoctoIngreso.CampoOrdena = CStr(ViewState("CampoOrdena1"))
            _RecepcionDoctoIngreso.TipoOrdena = CStr(ViewState("TipoOrdena1"))
        End If

        Grid1(_RecepcionDoctoIngreso)

        _RecepcionDoctoIngreso = Nothing

    End Sub

    ''' <summary>
    ''' Header click on the line grid: IDDetalleIngreso is qualified with RDI and other expressions
    ''' pass unchanged. The direction toggles against the same lblSort the document grid uses, so a
    ''' click here after a click on the other grid sorts ascending unless both expressions match.
    ''' </summary>
    Private Sub refreshGrid1(ByVal _CampoOrdena As String)

        Dim _RecepcionDetIngreso As New RecepcionDetIngreso_Class
        Dim dsConsulta As DataSet

        Select Case _CampoOrdena
            Case "IDDetalleIngreso"
                _RecepcionDetIngreso.CampoOrdena = "RDI.IDDetalleIngreso"
            Case Else
                _RecepcionDetIngreso.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = CType(Nothing, String)
            _RecepcionDetIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _RecepcionDetIngreso.TipoOrdena = "ASC"
        End If
        ' Kept under separate keys so the two grids' sorts do not overwrite each other.
        ViewState("CampoOrdena1") = _RecepcionDetIngreso.CampoOrdena
        ViewState("TipoOrdena1") = _RecepcionDetIngreso.TipoOrdena

        Grid1(_RecepcionDetIngreso)

        _RecepcionDetIngreso = Nothing
        If dsConsulta IsNot Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

    End Sub

#End Region

#Region "Inicializa"

#Region "Recepcion"

    ''' <summary>
    ''' Counts the receptions at the dock. When there is at least one, it loads the dock's reception
    ''' into txtIDRecepcion and binds both grids through refreshGrid. A count error or a lookup
    ''' error is displayed instead.
    ''' </summary>
    Private Sub Recepcion()

        Dim _Recepcion As New RecepcionTransporte_Class
        Dim dsConsulta As DataSet
        Dim MyPage As Page
        Dim CountRecep As Double

        _Recepcion.IDBodega = CLng(txtIDBodega.Text)
        _Recepcion.IDAnden = CInt(txtIDAnden.Text)
        CountRecep = _Recepcion.CuentaPorCondicion(RecepcionTransporte_Class.OpcionCuenta.CuentaPorAnden)
        If _Recepcion.Err = False Then
            If CountRecep > 0 Then
                _Recepcion.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAnden)
                If _Recepcion.Err = False Then
                    txtIDRecepcion.Text = _Recepcion.IDRecepcionTransporte
                    refreshGrid()
                Else
                    MyPage = CType(Me, Page)
                    Common_Class.DisplayError(MyPage, _Recepcion.ErrorStr, False)
                End If
            Else
                ' With no reception at the dock, the user is sent to the exit-monitoring page; the
                ' redirect ends the current request.
                Response.Redirect("/LORSANIX/Monitoreo/mon_MonitoreoAndenDetSalida.aspx?IDBodega=" & txtIDBodega.Text.Trim & "&IDAnden=" & txtIDAnden.Text.Trim & "&IDUsoAnden=" & txtIDUsoAnden.Text.Trim & "&IDEstadoAnden=" & txtIDEstadoAnden.Text.Trim)
            End If
        Else
            MyPage = CType(Me, Page)
            Common_Class.DisplayError(MyPage, _Recepcion.ErrorStr, False)
        End If

        _Recepcion = Nothing
        If dsConsulta IsNot Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Copies the query-string IDs into text boxes and looks up their display names; the company
    ''' comes from session. Each ID must be numeric text, because CLng and CInt raise an error
    ''' otherwise. Recepcion and the grid loaders read these text boxes later.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtIDAnden.Text = Me.Page.Request.QueryString.Get("IDAnden")
        txtNombreAnden.Text = Anden_Class.readIndex(CLng(txtIDBodega.Text), CInt(txtIDAnden.Text))
        txtIDUsoAnden.Text = Me.Page.Request.QueryString.Get("IDUsoAnden")
        txtNombreUsoAnden.Text = EntidadC_Class.readIndex(CInt(txtIDUsoAnden.Text), EntidadC_Class.Entidad.UsoAnden)
        txtIDEstadoAnden.Text = Me.Page.Request.QueryString.Get("IDEstadoAnden")
        txtNombreEstadoAnden.Text = EntidadC_Class.readIndex(CInt(txtIDEstadoAnden.Text), EntidadC_Class.Entidad.EstadoAnden)
    End Sub

#End Region

#Region "ValidaPermisos()"

    ''' <summary>
    ''' Runs on every request, before any other page logic; a failed check for the signed-in user
    ''' and session role sends the user to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Page)
        End If

        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 41) = False Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        _Seguridad = Nothing

    End Sub

#End Region

#Region "Page_Load"

    ''' <summary>
    ''' Header fields and grids are filled only on the first request; on postbacks the grid and
    ''' checkbox events rebind as needed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            Inicializa()
            Recepcion()
        End If
    End Sub

#End Region

#Region "DataGrid"

#Region "DGDatos"

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The rebind keeps the last column sort, so changing page keeps any column
        ' sort chosen earlier.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer shows the count of rows bound so far, which with paging on is the rows of the
    ''' current page, not the whole result.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Selecting a document reloads its lines with the last column sort of the line grid.
    ''' </summary>
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
        txtIDDocumentoIngreso.Text = DGDatos.SelectedItem.Cells(0).Text
        refreshGrid1()
    End Sub

    ''' <summary>
    ''' Switching paging on or off rebinds with the last column sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

#End Region

#Region "DGDatos1"

    Private Sub DGDatos1_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos1.SortCommand
        refreshGrid1(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The line grid keeps the new page and the last column sort.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        refreshGrid1()
    End Sub

    ''' <summary>
    ''' Same footer count as the document grid, for the line grid's current page.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                e.Item.Cells(2).Text = DGDatos1.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Switches paging on the line grid and rebinds it with its kept sort, like the document grid's
    ''' switch.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        refreshGrid1()
    End Sub

#End Region

#End Region

End Class
