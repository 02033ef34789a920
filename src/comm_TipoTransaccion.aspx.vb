' Lists transaction types in a pageable, sortable and searchable DataGrid, limited by the
' ListaClaseTipoTransaccion query-string value that each refresh passes, trimmed, to the data
' class. On first load it fills the search-field dropdown and binds the grid. After that, the
' filter button, the column headers and the pager rebind it. Only the sorting refresh writes the
' sort to the ViewState keys CampoOrdena and TipoOrdena, and lblSort remembers the last clicked
' expression so that clicking it again reverses the order.
Imports System.Drawing
Imports System.Web
Imports System.Data


Partial Public Class comm_TipoTransaccion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Cliente "

    ''' <summary>
    ''' Rebinds with the stored sort, or with T.IDTipoTransaccion ascending before any header has
    ''' been clicked.
    ''' </summary>
    Private Sub refreshGrid()

        Dim Clase As New TipoTransaccion_Class
        Dim Ds As DataSet

        Clase.CampoOrdena = "T.IDTipoTransaccion"
        ' The default goes into lblSort only while nothing is sorted, so a header whose expression
        ' is exactly T.IDTipoTransaccion would sort descending on its first click.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Clase.CampoOrdena
        Clase.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Clase.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Clase.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Clase.ListaClaseTipoTransaccion = Trim(Request.QueryString.Get("ListaClaseTipoTransaccion"))

        ' A blank or whitespace-only box runs the unfiltered general query; otherwise the
        ' dropdown's selected index picks the field that ValorBusca is matched against.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Ds = Clase.SeleccionaBuscaGeneral()
        Else
            Clase.CampoBusca = Clase.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            Clase.ValorBusca = Trim(Me.txtBusqueda.Text)

            Ds = Clase.SeleccionaBusca(False)
        End If

        ' On a data-class error the message is shown and the grid is not rebound.
        If Clase.Err Then
            Common_Class.DisplayError(Me, Clase.ErrorStr, False)

        Else
            Me.DGDatos.DataSource = Ds
            ' If binding throws, for instance because the current page is beyond a shorter result,
            ' the grid is rebound from page 0.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()

            End Try
        End If

        Clase = Nothing
        If Not (Ds Is Nothing) Then
            Ds.Dispose()
            Ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Qualifies IDClaseTipoTransaccion with T and Nombre with C, passes other expressions
    ''' unchanged, then toggles the direction against lblSort. Clicking Nombre sorts C.Nombre ASC, a
    ''' second click sorts DESC and clears lblSort, and a third click goes back to ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim Clase As New TipoTransaccion_Class
        Dim Ds As DataSet

        Select Case _CampoOrdena
            Case "IDClaseTipoTransaccion" : Clase.CampoOrdena = "T.IDClaseTipoTransaccion"
            Case "Nombre" : Clase.CampoOrdena = "C.Nombre"
            Case Else : Clase.CampoOrdena = _CampoOrdena
        End Select

        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Clase.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Clase.TipoOrdena = "ASC"
        End If
        ' Storing the mapped column lets later page changes and filters keep this order without
        ' the raw expression.
        ViewState("CampoOrdena") = Clase.CampoOrdena
        ViewState("TipoOrdena") = Clase.TipoOrdena
        Clase.ListaClaseTipoTransaccion = Trim(Request.QueryString.Get("ListaClaseTipoTransaccion"))

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Ds = Clase.SeleccionaBuscaGeneral()
        Else
            Clase.CampoBusca = Clase.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            Clase.ValorBusca = Trim(Me.txtBusqueda.Text)

            Ds = Clase.SeleccionaBusca(False)
        End If

        If Clase.Err Then
            Common_Class.DisplayError(Me, Clase.ErrorStr, False)

        Else
            Me.DGDatos.DataSource = Ds
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()

            End Try
        End If

        Clase = Nothing
        If Not (Ds Is Nothing) Then
            Ds.Dispose()
            Ds = Nothing
        End If


    End Sub

    Private Sub IniciaCamposGrid()

        Dim Clase As New TipoTransaccion_Class

        ' Fills the dropdown whose selected index ComboSeleccion later turns into the search
        ' field; a failure is reported and the page goes on loading.
        Clase.ComboBusqueda(ddlBusqueda, False)

        If Clase.Err Then
            Common_Class.DisplayError(Me, Clase.ErrorStr, False)
        End If

        Clase = Nothing

    End Sub
#End Region

#Region "Page Load"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.IsPostBack Then
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub
#End Region

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The index is set before refreshing because refreshGrid binds the page DGDatos already
        ' holds.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub

    ''' <summary>
    ''' Paging stays on only while the search box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Trim(Me.txtBusqueda.Text) = Nothing) Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

End Class
