''' <summary>
''' Lists volumes in a paged, sortable grid with an optional search on a field picked from
''' ddlBusqueda. Both refreshGrid overloads use Selecciona when the search box is blank and
''' SeleccionaBusca otherwise, and they pass the order to Volumen_Class through CampoOrdena and
''' TipoOrdena. The overload that takes a sort field works out the direction with lblSort and stores
''' the field and direction in ViewState. The parameterless overload, used on first load, filtering
''' and paging, reads them back, so the chosen order is kept. IniciaCamposGrid fills ddlBusqueda on
''' first load, and its selected index picks the search field.
''' </summary>
Public Class comm_Volumen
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

    Private Sub refreshGrid()
        Dim _Volumen As New Volumen_Class
        Dim _DtsReporte As DataSet

        ' Defaults to IDVolumen ascending. lblSort is seeded with IDVolumen only while no sort has
        ' been saved, so the first click on that header sorts it descending.
        _Volumen.CampoOrdena = "IDVolumen"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Volumen.CampoOrdena
        _Volumen.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Volumen.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Volumen.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        If Trim(txtBusqueda.Text) = vbNullString Then
            _DtsReporte = _Volumen.Selecciona
        Else
            ' ComboSeleccion maps the combo's selected index to the search field, so it depends on
            ' the items that ComboBusqueda placed there in IniciaCamposGrid.
            _Volumen.CampoBusca = _Volumen.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Volumen.ValorBusca = Trim(txtBusqueda.Text)
            _DtsReporte = _Volumen.SeleccionaBusca
        End If
        If _Volumen.Err Then 'Checa que no haya error
            Common_Class.DisplayError(Me, _Volumen.ErrorStr, False)
        Else
            DGDatos.DataSource = _DtsReporte
            ' A smaller result can leave CurrentPageIndex past the last page and make DataBind
            ' throw; the retry starts again at page 0.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _Volumen = Nothing
        If Not _DtsReporte Is Nothing Then
            _DtsReporte.Dispose()
            _DtsReporte = Nothing
        End If
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Volumen As New Volumen_Class
        Dim _DtsReporte As DataSet

        _Volumen.CampoOrdena = _CampoOrdena
        ' Here a match with lblSort sorts descending and clears it, while any other field sorts
        ' ascending and is stored. From first load (lblSort = IDVolumen), clicking IDVolumen gives
        ' DESC, clicking it again gives ASC, and clicking another field gives ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            _Volumen.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Volumen.TipoOrdena = "ASC"
        End If
        ' Saved so that later filter and page changes, which call the parameterless overload, keep
        ' this order.
        ViewState("CampoOrdena") = _Volumen.CampoOrdena
        ViewState("TipoOrdena") = _Volumen.TipoOrdena

        If Trim(txtBusqueda.Text) = vbNullString Then
            _DtsReporte = _Volumen.Selecciona
        Else
            _Volumen.CampoBusca = _Volumen.ComboSeleccion(ddlBusqueda.SelectedIndex)
            _Volumen.ValorBusca = Trim(txtBusqueda.Text)
            _DtsReporte = _Volumen.SeleccionaBusca
        End If
        If _Volumen.Err Then 'Checa que no haya error
            Common_Class.DisplayError(Me, _Volumen.ErrorStr, False)
        Else
            DGDatos.DataSource = _DtsReporte
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        _Volumen = Nothing
        If Not _DtsReporte Is Nothing Then
            _DtsReporte.Dispose()
            _DtsReporte = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Any error from filling the search combo is shown, and Page_Load still goes on to load the
    ''' grid.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _Volumen As New Volumen_Class

        _Volumen.ComboBusqueda(ddlBusqueda)
        If _Volumen.Err Then
            Common_Class.DisplayError(Me, _Volumen.ErrorStr, False)
        End If
        _Volumen = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página
        If Not Page.IsPostBack Then
            Call IniciaCamposGrid()
            refreshGrid()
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
    ''' Paging is on only while the search box is blank or holds only spaces.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub 'NO SE ESTA USANDO

End Class
