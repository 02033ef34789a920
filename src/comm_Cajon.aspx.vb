''' <summary>
''' A page that lists records filtered by four chained dropdowns (ddlBodega, ddlAreaCajon,
''' ddlPasilloCajon, ddlLadoCajon) and shows them in the DGDatos DataGrid with column sorting and
''' paging. Each dropdown is loaded from the selected value of the one above it, so lists are always
''' filled from parent to child. A change to any dropdown refills the lists below it and then
''' rebinds the grid. The chosen sort column and direction are kept in ViewState and lblSort, so
''' paging and filter changes keep the last sort.
''' </summary>
Public Class comm_Cajon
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
    ''' Rebuilds the grid from the current filters and the sort saved in ViewState. With no saved
    ''' sort, it sorts by IDCajon ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Comb As New Cajon_Class
        Dim _ds As DataSet
        Dim Err As Boolean

        _Comb.CampoOrdena = "IDCajon"

        ' This runs only before any header click. It makes lblSort match the default column, so a
        ' first click on the IDCajon header is treated as a repeat and sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _Comb.CampoOrdena

        _Comb.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Comb.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Comb.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' An empty selection leaves that filter property unset on _Comb. The aisle value stays a
        ' string, while the other three are converted to Integer and throw on non-numeric text.
        If Me.ddlBodega.SelectedValue <> vbNullString Then _Comb.IDBodega = CType(Me.ddlBodega.SelectedValue, Integer)

        If Me.ddlAreaCajon.SelectedValue <> vbNullString Then _Comb.IDAreaCajon = CType(Me.ddlAreaCajon.SelectedValue, Integer)

        If Me.ddlPasilloCajon.SelectedValue <> vbNullString Then _Comb.IDPasilloCajon = CType(Me.ddlPasilloCajon.SelectedValue, String)

        If Me.ddlLadoCajon.SelectedValue <> vbNullString Then _Comb.IDLadoCajon = CType(Me.ddlLadoCajon.SelectedValue, Integer)

        _ds = _Comb.SeleccionaBuscaGeneral()
        Err = _Comb.Err

        ' On error the grid is not rebound and keeps the rows it showed before.
        If Err = True Then
            DisplayError(Me, _Comb.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _ds

            ' DataBind throws when CurrentPageIndex is past the new page count. For example, page
            ' 3 is open and a narrower filter returns one page. Resetting to page 0 and binding
            ' again shows the first page instead.
            Try
                Me.DGDatos.DataBind()
            Catch e As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If


        _Comb = Nothing

        If Not _ds Is Nothing Then
            _ds.Dispose()
            _ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Sorts by a clicked column and toggles the direction. Clicking IDCajon when lblSort holds
    ''' "IDCajon" gives DESC and clears the label. A second click then finds the label empty, so it
    ''' gives ASC and sets the label again. Any other column starts at ASC.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim _Comb As New Cajon_Class
        Dim _ds As DataSet
        Dim Err As Boolean

        _Comb.CampoOrdena = _CampoOrdena


        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = vbNullString
            _Comb.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _Comb.TipoOrdena = "ASC"
        End If
        ' Saving the sort lets the parameterless refreshGrid, used by paging and filter changes,
        ' reuse it.
        ViewState("CampoOrdena") = _Comb.CampoOrdena
        ViewState("TipoOrdena") = _Comb.TipoOrdena

        If Me.ddlBodega.SelectedValue <> vbNullString Then _Comb.IDBodega = CType(Me.ddlBodega.SelectedValue, Integer)

        If Me.ddlAreaCajon.SelectedValue <> vbNullString Then _Comb.IDAreaCajon = CType(Me.ddlAreaCajon.SelectedValue, Integer)

        If Me.ddlPasilloCajon.SelectedValue <> vbNullString Then _Comb.IDPasilloCajon = CType(Me.ddlPasilloCajon.SelectedValue, String)

        If Me.ddlLadoCajon.SelectedValue <> vbNullString Then _Comb.IDLadoCajon = CType(Me.ddlLadoCajon.SelectedValue, Integer)

        _ds = _Comb.SeleccionaBuscaGeneral()

        Err = _Comb.Err

        If Err = True Then
            DisplayError(Me, _Comb.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = _ds

            Try
                Me.DGDatos.DataBind()
            Catch e As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try
        End If

        _Comb = Nothing

        If Not _ds Is Nothing Then
            _ds.Dispose()
            _ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The early exit keeps the side list in step with an empty aisle list. A non-empty aisle list
    ''' only exists after LlenaComboPasilloCajon found an area selected, so both parent values below
    ''' are set.
    ''' </summary>
    Private Sub LlenaComboLadoCajon()
        If Me.ddlPasilloCajon.SelectedValue = vbNullString Then
            ' An empty aisle list leaves the side list empty.
            Me.ddlLadoCajon.Items.Clear()
            Exit Sub
        End If
        Dim _LadoCajon_Class As New LadoCajon_Class
        Dim Err As Boolean

        ' All three parent selections are passed, so the side list depends on warehouse, area and
        ' aisle together.
        _LadoCajon_Class.IDBodega = CType(Me.ddlBodega.SelectedValue, Integer)
        _LadoCajon_Class.IDAreaCajon = CType(Me.ddlAreaCajon.SelectedValue, Integer)
        _LadoCajon_Class.IDPasilloCajon = CType(Me.ddlPasilloCajon.SelectedValue, String)
        _LadoCajon_Class.CargaComboDB(Me.ddlLadoCajon)
        Err = _LadoCajon_Class.Err

        If Err = True Then
            DisplayError(Me, _LadoCajon_Class.ErrorStr, False)
        End If

        _LadoCajon_Class = Nothing

    End Sub
    ''' <summary>
    ''' Same pattern one level up: with no area selected, the aisle list is cleared instead of
    ''' loaded.
    ''' </summary>
    Private Sub LlenaComboPasilloCajon()
        If Me.ddlAreaCajon.SelectedValue = vbNullString Then
            ' An empty area list leaves the aisle list empty.
            Me.ddlPasilloCajon.Items.Clear()
            Exit Sub
        End If
        Dim _PasilloCajon_Class As New PasilloCajon_Class
        Dim Err As Boolean

        _PasilloCajon_Class.IDBodega = CType(Me.ddlBodega.SelectedValue, Integer)
        _PasilloCajon_Class.IDAreaCajon = CType(Me.ddlAreaCajon.SelectedValue, Integer)
        _PasilloCajon_Class.CargaComboDB(Me.ddlPasilloCajon)
        Err = _PasilloCajon_Class.Err

        If Err = True Then
            DisplayError(Me, _PasilloCajon_Class.ErrorStr, False)
        End If

        _PasilloCajon_Class = Nothing

    End Sub
    ''' <summary>
    ''' Loads areas for the selected warehouse. It has no empty-value guard, so it relies on
    ''' ddlBodega already holding a numeric selection.
    ''' </summary>
    Private Sub LlenaComboAreaCajon()
        Dim _AreaCajon_Class As New AreaCajon_Class
        Dim Err As Boolean

        _AreaCajon_Class.IDBodega = CType(Me.ddlBodega.SelectedValue, Integer)
        _AreaCajon_Class.CargaComboDB(Me.ddlAreaCajon)
        Err = _AreaCajon_Class.Err

        If Err = True Then
            DisplayError(Me, _AreaCajon_Class.ErrorStr, False)
        End If

        _AreaCajon_Class = Nothing
    End Sub

    ''' <summary>
    ''' The warehouse list is limited to the logged-in user name and the company kept in
    ''' Session("Cia").
    ''' </summary>
    Private Sub LlenaComboBodega()
        Dim _UsuarioBodegaCompania_Class As New UsuarioBodegaCompania_Class
        Dim Err As Boolean

        _UsuarioBodegaCompania_Class.IDUsuario = Me.User.Identity.Name
        _UsuarioBodegaCompania_Class.IDCompania = CType(Session("Cia"), Long)

        _UsuarioBodegaCompania_Class.CargaComboDB(Me.ddlBodega)
        Err = _UsuarioBodegaCompania_Class.Err

        If Err = True Then
            DisplayError(Me, _UsuarioBodegaCompania_Class.ErrorStr, False)
        Else
            ' The IDBodega query value goes through Long and back to String, so text like "007" is
            ' looked up as "7".
            Me.ddlBodega.SelectedIndex = BuscaEnCombo(Me.ddlBodega, CStr(CType(Me.Request.QueryString.Get("IDBodega"), Long)))
        End If

        _UsuarioBodegaCompania_Class = Nothing

    End Sub

    ''' <summary>
    ''' The fill order matters, because each loader reads the selection left by the one before it.
    ''' </summary>
    Private Sub Inicializa()


        Me.LlenaComboBodega()
        Me.LlenaComboAreaCajon()
        Me.LlenaComboPasilloCajon()
        Me.LlenaComboLadoCajon()

        ' These lookups run after all four lists are filled. Their return values are not assigned,
        ' unlike the one in LlenaComboBodega.
        If Me.Request.QueryString.Get("IDBodega") <> vbNullString Then BuscaEnCombo(Me.ddlBodega, CStr(CType(Me.Request.QueryString.Get("IDBodega"), Long)))

        If Me.Request.QueryString.Get("IDAreaCajon") <> vbNullString Then BuscaEnCombo(Me.ddlAreaCajon, CStr(CType(Me.Request.QueryString.Get("IDAreaCajon"), Long)))

        ' The aisle value is only trimmed, not converted through Long, matching the string type
        ' used for it elsewhere.
        If Me.Request.QueryString.Get("IDPasilloCajon") <> vbNullString Then BuscaEnCombo(Me.ddlPasilloCajon, CType(Trim(Me.Request.QueryString.Get("IDPasilloCajon")), String))

        If Me.Request.QueryString.Get("IDLadoCajon") <> vbNullString Then BuscaEnCombo(Me.ddlLadoCajon, CStr(CType(Me.Request.QueryString.Get("IDLadoCajon"), Long)))

    End Sub

    ''' <summary>
    ''' Setup and the first bind happen only on the first request. Postbacks rely on ViewState and
    ''' the event handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then

            Me.Inicializa()
            Me.refreshGrid()

        End If
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' The header's SortExpression becomes the column name handed to the toggling overload.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.refreshGrid(e.SortExpression)
    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page must be set before rebinding. refreshGrid() also keeps the last column
        ' sort.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' A new warehouse invalidates every lower level, so all three child lists are refilled
    ''' top-down before rebinding.
    ''' </summary>
    Private Sub ddlBodega_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlBodega.SelectedIndexChanged
        Me.LlenaComboAreaCajon()
        Me.LlenaComboPasilloCajon()
        Me.LlenaComboLadoCajon()
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' Only the levels below the area are refilled. The warehouse list is left untouched.
    ''' </summary>
    Private Sub ddlAreaCajon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlAreaCajon.SelectedIndexChanged
        Me.LlenaComboPasilloCajon()
        Me.LlenaComboLadoCajon()
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' The aisle change only affects the side list beneath it.
    ''' </summary>
    Private Sub ddlPasilloCajon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlPasilloCajon.SelectedIndexChanged
        Me.LlenaComboLadoCajon()
        Me.refreshGrid()
    End Sub

    ''' <summary>
    ''' The side list is the last level, so only the grid needs rebinding.
    ''' </summary>
    Private Sub ddlLadoCajon_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ddlLadoCajon.SelectedIndexChanged
        Me.refreshGrid()
    End Sub
End Class
