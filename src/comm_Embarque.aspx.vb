Imports System.Data.SqlClient

Public Class comm_Embarque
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
    ''' Searches IDEmbarque for the trimmed box value in the last column sort (ID ascending until one
    ''' is chosen). lblSort is set to the ID column until a column sort is chosen, so a click on the ID header next sorts it
    ''' descending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Embarque As New Embarque_Class
        _Embarque.CampoOrdena = "IDEmbarque"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Embarque.CampoOrdena
        _Embarque.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Embarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Embarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        _Embarque.CampoBusca = "IDEmbarque"
        _Embarque.ValorBusca = txtIDEmbarque.Text.Trim
        Dim dsEmbarques As DataSet = _Embarque.SeleccionaBusca()

        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else
            DGDatos.DataSource = dsEmbarques
            ' DataBind throws if the current page index is past the last page of a smaller result,
            ' so the retry starts again from page 0.
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _Embarque = Nothing

        ' The grid has its rows once bound, so the DataSet is not needed after this.
        If Not (dsEmbarques Is Nothing) Then
            dsEmbarques.Dispose()
            dsEmbarques = Nothing
        End If
    End Sub

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Embarque As New Embarque_Class
        _Embarque.CampoOrdena = _CampoOrdena
        ' lblSort holds the column last sorted ascending. Clicking it again sorts descending and
        ' clears the label, so a third click goes ascending.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Embarque.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Embarque.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = _Embarque.CampoOrdena
        ViewState("TipoOrdena") = _Embarque.TipoOrdena

        _Embarque.CampoBusca = "IDEmbarque"
        _Embarque.ValorBusca = txtIDEmbarque.Text.Trim
        Dim dsEmbarques As DataSet = _Embarque.SeleccionaBusca()

        If _Embarque.Err Then
            Common_Class.DisplayError(Me, _Embarque.ErrorStr, False)
        Else
            DGDatos.DataSource = dsEmbarques
            Try
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If

        _Embarque = Nothing

        If Not (dsEmbarques Is Nothing) Then
            dsEmbarques.Dispose()
            dsEmbarques = Nothing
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

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is on only when the box is blank after trimming.
        If Trim(txtIDEmbarque.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
End Class
