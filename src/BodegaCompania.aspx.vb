' Shows records from BodegaCompania_Class in a sortable DataGrid that can be paged or not and
' filtered by a field picked in a dropdown. Page_Load checks permissions on every request; on
' first load it restores saved search and paging choices and then binds the grid. Sorting, paging,
' filtering and the paging checkbox all end in one of the two refreshGrid overloads, which query
' through BodegaCompania_Class and rebind. Sort state is kept in lblSort (column sorted ascending)
' and ViewState("SortDesc") (column sorted descending), so clicking the same header again flips
' the direction.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Drawing
Imports System.Web.Mail
Imports System.Math
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Web

Public Class BodegaCompania
    Inherits System.Web.UI.Page


#Region " Código generado por el Diseñador de Web Forms "
    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the sort expression last applied in ascending order, and is empty after a descending
    ''' sort; it keeps its value across postbacks.
    ''' </summary>
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the user name on first load and passed as the user key to the search and paging
    ''' helpers.
    ''' </summary>
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'No se puede modificar el código generado con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Default sort is ASC on both key columns, and the combined string goes into lblSort; a later
    ''' header click never equals it, so that click always sorts ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim cConection As New BodegaCompania_Class
        Dim ds As DataSet
        cConection.CampoOrdena = "BC.IDBodega, BC.IDCompania"
        lblSort.Text = cConection.CampoOrdena
        cConection.TipoOrdena = "ASC"
        ' A blank filter loads every row; otherwise the dropdown index picks the field for
        ' SeleccionaBusca. If the query reports an error, the grid is not rebound.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = cConection.Selecciona(False)
        Else
            cConection.CampoBusca = cConection.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            cConection.ValorBusca = Trim(txtBusqueda.Text)
            ds = cConection.SeleccionaBusca(False)
        End If
        If cConection.Err Then
            DisplayError(Me, cConection.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            ' DataBind throws when CurrentPageIndex is past the new page count, for example on
            ' page 4 after a filter leaves two pages, so the catch goes back to page 0 and binds
            ' again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved only when rows came back; an empty result unbinds the
                ' grid instead.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        cConection = Nothing
        Exit Sub

    End Sub
    ''' <summary>
    ''' Header sort expressions are mapped to qualified columns, so "Nombre" becomes " B.Nombre";
    ''' any other expression is used unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim cConection As New BodegaCompania_Class
        Dim ds As DataSet
        Select Case _CampoOrdena
            Case "IDBodega"
                cConection.CampoOrdena = " BC.IDBodega"
            Case "Nombre"
                cConection.CampoOrdena = " B.Nombre"
            Case "IDCompania"
                cConection.CampoOrdena = " BC.IDCompania"
            Case Else
                cConection.CampoOrdena = _CampoOrdena
        End Select
        ' Clicking the same header toggles the direction. For "Nombre": the first click sorts ASC
        ' and sets lblSort to "Nombre"; the second sorts DESC, clears lblSort and puts "Nombre" in
        ' SortDesc; the third sorts ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            ViewState("SortDesc") = _CampoOrdena
            cConection.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            ViewState("SortDesc") = Nothing
            cConection.TipoOrdena = "ASC"
        End If
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = cConection.Selecciona(False)
        Else
            cConection.CampoBusca = cConection.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            cConection.ValorBusca = Trim(txtBusqueda.Text)
            ds = cConection.SeleccionaBusca(False)
        End If
        If cConection.Err Then
            DisplayError(Me, cConection.ErrorStr, False)
        Else
            DGDatos.DataSource = ds

            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        cConection = Nothing
        Exit Sub

    End Sub
    ''' <summary>
    ''' AllowPaging follows whatever state the checkbox is in after IniciaPaginacion.
    ''' </summary>
    Private Sub InicializaPaginacion()
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If


    End Sub
    ''' <summary>
    ''' The dropdown must be filled before IniciaBusqueda gets it, and paging is set up only when
    ''' filling it succeeded.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim cBodegaCompania As New BodegaCompania_Class
        cBodegaCompania.ComboBusqueda(ddlBusqueda, False)
        If cBodegaCompania.Err Then
            DisplayError(Me, cBodegaCompania.ErrorStr, False)
        Else
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        cBodegaCompania = Nothing
        Exit Sub
    End Sub
    ''' <summary>
    ''' Failing the base check redirects away. The Add button is shown only when the same check with
    ''' the extra argument 2 also passes.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim ClaseSeg As New Seguridad_Class

        ' EliminaCookie is called on every postback, before validation.
        If Me.Page.IsPostBack Then
            ClaseSeg.EliminaCookie(Me.Page)
        End If
        If ClaseSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 40) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            'Verificando si tiene acceso al botón de Agregar Nuevo
            cmdAlta.Visible = ClaseSeg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 40, 2)

        End If
        ClaseSeg = Nothing

    End Sub
    ''' <summary>
    ''' Permissions run on every request, before any grid work. lblUsuario is set before
    ''' IniciaCamposGrid and refreshGrid because both pass it on.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here

        ' Validando Permisos 
        ValidaPermisos()

        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)

    End Sub

    ''' <summary>
    ''' The grid is refreshed only when EscribeBusqueda returns True, and that refresh uses the
    ''' default sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If

    End Sub

    ''' <summary>
    ''' Changing page must keep the current sort without flipping it, so lblSort is set up so the
    ''' toggle in refreshGrid lands back on the same direction.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Dim sSort As String = lblSort.Text
        ' Descending case: lblSort is filled with the SortDesc column, so refreshGrid sees a match
        ' and again sorts DESC.
        If sSort = Nothing AndAlso Not ViewState("SortDesc") Is Nothing Then
            sSort = CStr(ViewState("SortDesc"))
            lblSort.Text = sSort
            refreshGrid(sSort)
        ElseIf sSort = Nothing Then
            refreshGrid()
        Else
            lblSort.Text = Nothing
            refreshGrid(sSort)
        End If
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' After the checkbox changes, the grid is rebound with the default sort, and refreshGrid saves
    ''' the new paging choice when there are rows.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()

    End Sub

    ''' <summary>
    ''' The footer is bound after the items, so the count covers only the rows on the current page:
    ''' with paging on and 10 of 35 rows shown, it reads 10.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
End Class
