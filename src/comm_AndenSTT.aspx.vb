' Lists the Anden_Class records for the BodegaID given in the query string in a paged, sortable
' DataGrid. The list is filtered either by state or by a free-text search on a column picked from
' a drop-down. The query string also gives the state and UsoAndenID, and the company comes from
' the session. Both refreshGrid overloads build the same Anden_Class query and bind DGDatos. The
' overload that takes a column also flips the sort direction and stores column and direction in
' ViewState, which the plain overload reads back so paging and filtering keep the chosen order.
Partial Public Class comm_AndenSTT
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values compared with the number in txtIDEstadoAnden; refreshGrid treats any number other
    ''' than 1 as Ocupado.
    ''' </summary>
    Public Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms. 
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the grid with the sort kept in ViewState. On first use it applies the default order
    ''' and puts that default in lblSort, so a later sort click has something to compare against.
    ''' </summary>
    Private Sub refreshGrid()
        Dim o As New Anden_Class

        o.CampoOrdena = "A.IDBodega, A.IDAnden"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = o.CampoOrdena
        o.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            o.CampoOrdena = CStr(ViewState("CampoOrdena"))
            o.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Read again on every refresh; BodegaID must be present and numeric for CLng.
        o.IDBodega = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
        o.IDCompania = Session("Cia")

        Dim Lista As DataSet

        ' With no search text the list is filtered by state; with search text the state filter is
        ' not set and the search queries are used instead.
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            ' txtIDEstadoAnden must hold an integer for CInt; for example 1 selects Libre, while 2
            ' or 5 both select Ocupado.
            If CInt(txtIDEstadoAnden.Text) = EstadoAnden.Libre Then
                o.IDEstadoAnden = EstadoAnden.Libre
            Else
                o.IDEstadoAnden = EstadoAnden.Ocupado
            End If

            ' UsoAndenID equal to "1" chooses the ParaDescargaSP query; any other value, including
            ' a missing one, chooses ParaCargaSP.
            If Me.Page.Request.QueryString.Get("UsoAndenID") = "1" Then
                Lista = o.Selecciona(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                Lista = o.Selecciona(Anden_Class.TipoConsulta.ParaCargaSP)
            End If
        Else
            ' ComboSeleccion turns the drop-down's selected index into the column to search,
            ' matching the list that ComboBusqueda loaded.
            o.CampoBusca = o.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
            o.ValorBusca = Trim(Me.txtBusqueda.Text)
            If Me.Page.Request.QueryString.Get("UsoAndenID") = "1" Then
                Lista = o.SeleccionaBusca(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                Lista = o.SeleccionaBusca(Anden_Class.TipoConsulta.ParaCargaSP)
            End If
        End If

        ' Query failures come back through Err and ErrorStr rather than as exceptions, so on
        ' failure the grid is not rebound and only the error is shown.
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = Lista
            ' If binding throws, for example because the current page index lies past the pages of
            ' a shorter result, the grid goes back to page 0 and binds again.
            Try
                Me.DGDatos.DataBind()
            Catch Exc As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        ' The grid has already been bound at this point, so the query object and data set are
        ' released here.
        o = Nothing
        If Not Lista Is Nothing Then
            Lista.Dispose()
            Lista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sort-click path: maps the grid's sort expression to a column, toggles the direction and
    ''' saves both in ViewState, then runs the same query as refreshGrid().
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim o As New Anden_Class
        ' IDAnden and Nombre get the A. prefix; any other expression is passed through unchanged.
        Select Case _CampoOrdena
            Case "IDAnden"
                o.CampoOrdena = "A.IDAnden"
            Case "Nombre"
                o.CampoOrdena = "A.Nombre"
            Case Else
                o.CampoOrdena = _CampoOrdena
        End Select

		' lblSort remembers the last column sorted ascending. Clicking Nombre gives ASC and stores
		' Nombre; clicking it again matches, gives DESC and clears lblSort; a third click gives
		' ASC again.
		If _CampoOrdena = Me.lblSort.Text Then
			Me.lblSort.Text = Nothing
			o.TipoOrdena = "DESC"
		Else
			Me.lblSort.Text = _CampoOrdena
			o.TipoOrdena = "ASC"
		End If
		' Saved so that paging and filter postbacks, which call refreshGrid(), keep this order.
		ViewState("CampoOrdena") = o.CampoOrdena
		ViewState("TipoOrdena") = o.TipoOrdena

		o.IDBodega = CLng(Me.Page.Request.QueryString.Get("BodegaID"))
		o.IDCompania = Session("Cia")

        Dim Lista As DataSet

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            If CInt(txtIDEstadoAnden.Text) = EstadoAnden.Libre Then
                o.IDEstadoAnden = EstadoAnden.Libre
            Else
                o.IDEstadoAnden = EstadoAnden.Ocupado
            End If

            If Me.Page.Request.QueryString.Get("UsoAndenID") = "1" Then
                Lista = o.Selecciona(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                Lista = o.Selecciona(Anden_Class.TipoConsulta.ParaCargaSP)
            End If
        Else
            o.CampoBusca = o.ComboSeleccion(Me.ddlBusqueda.SelectedIndex, True)
            o.ValorBusca = Trim(Me.txtBusqueda.Text)
            If Me.Page.Request.QueryString.Get("UsoAndenID") = "1" Then
                Lista = o.SeleccionaBusca(Anden_Class.TipoConsulta.ParaDescargaSP)
            Else
                Lista = o.SeleccionaBusca(Anden_Class.TipoConsulta.ParaCargaSP)
            End If
        End If

        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = Lista
            Try
                Me.DGDatos.DataBind()
            Catch Exc As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        o = Nothing

        If Not Lista Is Nothing Then
            Lista.Dispose()
            Lista = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Fills the search drop-down, then copies EstadoAndenID from the query string into
    ''' txtIDEstadoAnden for refreshGrid to read. If loading fails, the text box is left unset.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        ' Carga los combos de filtros
        Dim o As New Anden_Class
        o.ComboBusqueda(Me.ddlBusqueda, True)
        If o.Err Then
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        Else
            txtIDEstadoAnden.Text = Me.Page.Request.QueryString.Get("EstadoAndenID")
        End If
        
        o = Nothing
    End Sub

    ''' <summary>
    ''' Only the first request loads the filters and data; postbacks reach refreshGrid through the
    ''' event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Me.IniciaCamposGrid()

            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Applies the current search text or state filter with the saved sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index is set before refreshing so the bind shows that page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(Me.txtBusqueda.Text) = Nothing Then
            Me.DGDatos.AllowPaging = True
        Else
            Me.DGDatos.AllowPaging = False
        End If
    End Sub

    
End Class
