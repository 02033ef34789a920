''' <summary>
''' Lists exit-transaction rows in a sortable, paged DataGrid, with an optional text search on the
''' field picked in ddlBusqueda. On the first request Page_Load fills the search-field list and
''' binds the grid. Apply-filter, sort and page events rebind through the two refreshGrid overloads.
''' Those overloads share the sort column and direction through ViewState, while lblSort holds the
''' last header sorted ascending so that a repeated click can flip the direction.
''' </summary>
Public Class comm_SalidaTransaccion
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim myObj As New SalidaTransaccion_Class
        Dim ds As DataSet

        ' The default is a two-column list passed as one string. lblSort gets it only before any
        ' header click, so a header whose expression is exactly that string would sort descending
        ' on its first click.
        myObj.CampoOrdena = "ST.IDTipoSalida,ST.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = myObj.CampoOrdena
        myObj.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            myObj.CampoOrdena = CStr(ViewState("CampoOrdena"))
            myObj.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If


        If Trim(txtBusqueda.Text) = Nothing Then
            ds = myObj.Selecciona
        Else
            ' Only the index is passed here; it matches the list that ComboBusqueda filled on the
            ' first request.
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)

            ds = myObj.SeleccionaBusca
        End If


        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' If the page index lies past the end of the new result, DataGrid throws on bind, and
            ' the retry starts from page 0. A second failure is not caught.
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose() : ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' No expression is remapped here, so lblSort and ViewState hold the same string. Repeated
    ''' clicks on one header alternate ASC and DESC because the DESC branch clears lblSort.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim myObj As New SalidaTransaccion_Class
        Dim ds As DataSet

        myObj.CampoOrdena = _CampoOrdena


        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            myObj.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            myObj.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = myObj.CampoOrdena
        ViewState("TipoOrdena") = myObj.TipoOrdena


        If Trim(txtBusqueda.Text) = Nothing Then
            ds = myObj.Selecciona
        Else
            myObj.CampoBusca = myObj.ComboSeleccion(ddlBusqueda.SelectedIndex)
            myObj.ValorBusca = Trim(txtBusqueda.Text)

            ds = myObj.SeleccionaBusca
        End If

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.DGDatos.DataBind()
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        myObj = Nothing
        If Not ds Is Nothing Then
            ds.Dispose() : ds = Nothing
        End If
    End Sub

    Private Sub IniciaCamposGrid()
        Dim myObj As New SalidaTransaccion_Class

        myObj.ComboBusqueda(ddlBusqueda)

        If myObj.Err Then
            Common_Class.DisplayError(Me, myObj.ErrorStr, False)
        End If

        myObj = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Postbacks rely on view state and on the handlers below.
        If Not Page.IsPostBack Then
            IniciaCamposGrid()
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
        ' Set before rebinding, which also keeps the last column sort.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is off while search text is present, so all matches show together.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

End Class
