''' <summary>
''' Shows quality states in a paged, sortable grid, filtered by the text in txtEstadoCalidad. The
''' filter button and page changes go through the parameterless refreshGrid, which binds the DataSet
''' as it comes back. Header clicks go through the overload that takes a sort field; it orders the
''' table's DefaultView and uses lblSort to remember, across postbacks, the field last sorted
''' descending. Both overloads search through EstadoCalidad_Class and show its error with
''' Common_Class.DisplayError instead of binding. Page_Load loads nothing, so the grid stays empty
''' until a filter, page or sort event.
''' </summary>
Public Class comm_EstadoCalidad
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Searches by the trimmed filter text only and binds without a sort, so a page change after a
    ''' header click shows the unsorted order.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _EstadoCalidad As New EstadoCalidad_Class
        Dim _Estados As DataSet

        _EstadoCalidad.ValorBusca = txtEstadoCalidad.Text.Trim
        _Estados = _EstadoCalidad.SeleccionaBusca

        If _EstadoCalidad.Err Then 'Checa que no haya error
            Common_Class.DisplayError(Me, _EstadoCalidad.ErrorStr, False)
        Else
            DGDatos.DataSource = _Estados
            ' Binding throws when CurrentPageIndex points past the last page of a smaller result,
            ' e.g. page 4 kept after a new filter leaves two pages. The catch goes back to the
            ' first page and binds once more, and a second failure is not caught.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _EstadoCalidad = Nothing
        If Not _Estados Is Nothing Then
            _Estados.Dispose()
            _Estados = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Unlike the parameterless overload, this one also sets CampoBusca to IDEstadoCalidad before
    ''' searching.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _EstadoCalidad As New EstadoCalidad_Class
        Dim _Estados As DataSet

        _EstadoCalidad.CampoBusca = "IDEstadoCalidad"
        _EstadoCalidad.ValorBusca = Me.txtEstadoCalidad.Text.Trim
        _Estados = _EstadoCalidad.SeleccionaBusca

        If _EstadoCalidad.Err Then 'Checa que no haya error
            Common_Class.DisplayError(Me, _EstadoCalidad.ErrorStr, False)
        Else
            'La lista viene ascendente: el primer clic ordena descendente y el siguiente ascendente
            If _CampoOrdena = lblSort.Text Then
                ' The clicked field matches the one lblSort kept from the previous click, so the
                ' marker is cleared and the next click on this field sorts descending again. Three
                ' clicks on one header give DESC, ASC, DESC.
                lblSort.Text = Nothing
                _Estados.Tables(0).DefaultView.Sort = _CampoOrdena
            Else
                lblSort.Text = _CampoOrdena
                _Estados.Tables(0).DefaultView.Sort = _CampoOrdena & " DESC"
            End If
            ' Binding the DefaultView rather than the DataSet is what applies the Sort set above.
            DGDatos.DataSource = _Estados.Tables(0).DefaultView
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _EstadoCalidad = Nothing
        If Not _Estados Is Nothing Then
            _Estados.Dispose()
            _Estados = Nothing
        End If
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        If Not Page.IsPostBack Then
        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is on only while the filter box is blank or holds only spaces.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtEstadoCalidad.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub 'NO SE ESTA USANDO

End Class
