''' <summary>
''' Web Forms page that searches DocumentoSalida_Class records by DocumentoReferencia, using the
''' trimmed box text, and lists them in a DataGrid that can be sorted and paged. Every event handler
''' routes through one of the two refreshGrid overloads into Grid, which queries and binds. The
''' column and direction picked by a header click live in ViewState, so later filter or page
''' postbacks reuse them. Until a header is clicked, IDDocumentoSalida ascending is used.
''' </summary>
Public Class comm_DocumentoReferenciaDS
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
    ''' Sets the search field and trimmed value, keeps the sort the caller chose, and either binds
    ''' DGDatos or shows ErrorStr.
    ''' </summary>
    Private Sub Grid(ByVal _DocumentoSalida As DocumentoSalida_Class)
        _DocumentoSalida.CampoBusca = "DocumentoReferencia"
        _DocumentoSalida.ValorBusca = txtDocumentoReferencia.Text.Trim
        Dim dsCuentas As DataSet = _DocumentoSalida.SeleccionaBusca()

        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dsCuentas
            ' A filter that shrinks the result can leave CurrentPageIndex past the last page,
            ' which makes DataBind throw; falling back to page 0 and binding again shows the first
            ' page instead.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        If Not (dsCuentas Is Nothing) Then
            dsCuentas.Dispose()
            dsCuentas = Nothing
        End If
    End Sub

    Private Sub refreshGrid()
        Dim _DocumentoSalida As New DocumentoSalida_Class
        _DocumentoSalida.CampoOrdena = "IDDocumentoSalida"
        ' Until a header sort is saved, lblSort holds IDDocumentoSalida, so clicking that header
        ' first gives descending order.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DocumentoSalida.CampoOrdena
        _DocumentoSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DocumentoSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DocumentoSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DocumentoSalida)
        _DocumentoSalida = Nothing
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DocumentoSalida As New DocumentoSalida_Class
        _DocumentoSalida.CampoOrdena = _CampoOrdena
        ' Repeating the lblSort column gives descending and empties lblSort; the next click on
        ' that column is then treated as new and goes ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DocumentoSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DocumentoSalida.TipoOrdena = "ASC"
        End If
        ' Kept across postbacks for the parameterless refresh used by paging and filtering.
        ViewState("CampoOrdena") = _DocumentoSalida.CampoOrdena
        ViewState("TipoOrdena") = _DocumentoSalida.TipoOrdena

        Grid(_DocumentoSalida)
        _DocumentoSalida = Nothing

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
        ' Set before the refresh so the bind shows the requested page, in the last column sort.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Turns paging off whenever the trimmed reference box holds text, and back on when it is
    ''' blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtDocumentoReferencia.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
