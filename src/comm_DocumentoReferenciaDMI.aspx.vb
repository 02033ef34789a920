''' <summary>
''' Web Forms page that looks up DocumentoMovimientoInterno_Class records whose DocumentoReferencia
''' matches the trimmed text box and shows them in a sortable, pageable DataGrid. The filter button,
''' header clicks and page changes all end in Grid, which runs the search and binds the result.
''' Before that, the sort overload toggles the chosen column and direction and saves them in
''' ViewState. The parameterless overload reads them back, or falls back to
''' IDDocumentoMovimientoInterno ascending. lblSort holds the column whose next header click turns
''' descending.
''' </summary>
Public Class comm_DocumentoReferenciaDMI
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Searches DocumentoReferencia with whatever sort the caller already put on the object, then
    ''' binds DGDatos or shows the object's ErrorStr.
    ''' </summary>
    Private Sub Grid(ByVal _DocumentoMovimientoInterno As DocumentoMovimientoInterno_Class)
        _DocumentoMovimientoInterno.CampoBusca = "DocumentoReferencia"
        _DocumentoMovimientoInterno.ValorBusca = txtDocumentoReferencia.Text.Trim
        Dim dsCuentas As DataSet = _DocumentoMovimientoInterno.SeleccionaBusca()

        If _DocumentoMovimientoInterno.Err Then
            Common_Class.DisplayError(Me, _DocumentoMovimientoInterno.ErrorStr, False)
        Else
            DGDatos.DataSource = dsCuentas
            ' Binding throws when the kept page index is past the last page of the new result, for
            ' example page index 2 at 10 rows per page after a filter returning 5 rows; the catch
            ' returns to the first page and binds again.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        ' Reached on both the error and the bound path; by now DataBind has already built the grid
        ' items.
        If Not (dsCuentas Is Nothing) Then
            dsCuentas.Dispose()
            dsCuentas = Nothing
        End If
    End Sub

    Private Sub refreshGrid()
        Dim _DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        _DocumentoMovimientoInterno.CampoOrdena = "IDDocumentoMovimientoInterno"
        ' lblSort names the default column only while no sort is saved, so a first click on that
        ' header sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoMovimientoInterno.CampoOrdena
        _DocumentoMovimientoInterno.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoMovimientoInterno.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoMovimientoInterno.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DocumentoMovimientoInterno)
        _DocumentoMovimientoInterno = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DocumentoMovimientoInterno As New DocumentoMovimientoInterno_Class
        _DocumentoMovimientoInterno.CampoOrdena = _CampoOrdena
        ' A click on the column held in lblSort gives descending and clears lblSort, so a third
        ' click on it sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DocumentoMovimientoInterno.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DocumentoMovimientoInterno.TipoOrdena = "ASC"
        End If
        ' Saved so that paging and the filter button, which use the parameterless overload, keep
        ' this sort.
        ViewState("CampoOrdena") = _DocumentoMovimientoInterno.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoMovimientoInterno.TipoOrdena

        Grid(_DocumentoMovimientoInterno)
        _DocumentoMovimientoInterno = Nothing

        Dim dsCuentas As DataSet
        If Not (dsCuentas Is Nothing) Then
            dsCuentas.Dispose()
            dsCuentas = Nothing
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
        ' Set before the refresh so the bind shows the requested page. The refresh also keeps the
        ' last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is on only while the trimmed reference box is blank, so a search lists every match on
    ''' one page.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtDocumentoReferencia.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
