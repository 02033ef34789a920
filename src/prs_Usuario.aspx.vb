' Lists users in a DataGrid with column sorting, an optional field-and-value filter, optional
' paging and a role check. Page_Load checks permissions on every request. On the first load only,
' it fills the search list, restores the saved search and paging choice, and binds the grid.
' Header clicks go to the refreshGrid overload that takes a column, which saves the column and
' direction in ViewState. Filter, page and checkbox events call the parameterless overload, which
' reads those values back, so the chosen order survives. lblSort keeps the last clicked header
' name so a second click on the same header reverses the order.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Convert
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page

Public Class Usuario
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdFechaCaducidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Rebinds the grid from Usuario_Class without changing the sort. The sort comes from ViewState
    ''' and is set only by the other overload.
    ''' </summary>
    Private Sub refreshGrid()
        Dim oUsuario As New Usuario_Class
        Dim ds As DataSet

        ' This overload keeps the last column sort (IDUsuario ascending until one is chosen) and
        ' stores IDUsuario in lblSort while no column sort was chosen. A later click on the IDUsuario header therefore sorts
        ' descending. Paging and filtering also keep the last column sort.
        oUsuario.CampoOrdena = "IDUsuario"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = oUsuario.CampoOrdena
        oUsuario.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            oUsuario.CampoOrdena = CStr(ViewState("CampoOrdena"))
            oUsuario.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Trim of an empty box compares equal to Nothing, so an empty or all-blank box lists every
        ' user.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = oUsuario.Selecciona()
        Else
            ' The query field is taken from the dropdown's position rather than its value, so the
            ' list order filled by ComboBusqueda must match what ComboSeleccion expects.
            oUsuario.CampoBusca = oUsuario.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oUsuario.ValorBusca = Trim(txtBusqueda.Text)

            ds = oUsuario.SeleccionaBusca()
        End If

        If oUsuario.Err Then
            Common_Class.DisplayError(Me, oUsuario.ErrorStr)
        Else
            DGDatos.DataSource = ds
            ' If the first DataBind throws, for example because CurrentPageIndex 3 no longer
            ' exists after a filter leaves one page, the grid goes back to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch _err As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Paging state is passed on only when rows were shown; otherwise the grid is bound
                ' to Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oUsuario = Nothing
    End Sub

    ''' <summary>
    ''' Called with a header's SortExpression. Three names get the "U." prefix so the query knows
    ''' which table the column belongs to; any other expression is used unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim oUsuario As New Usuario_Class
        Dim ds As DataSet

        Select Case _CampoOrdena
            Case "Nombre"
                oUsuario.CampoOrdena = "U.Nombre"
            Case "IDEstadoUsuario"
                oUsuario.CampoOrdena = "U.IDEstadoUsuario"
            Case "IDTipoUsuario"
                oUsuario.CampoOrdena = "U.IDTipoUsuario"
            Case Else
                oUsuario.CampoOrdena = _CampoOrdena
        End Select

        ' The direction toggles against lblSort. First click on Nombre: "IDUsuario" differs from
        ' "Nombre", so the sort is ASC and lblSort becomes "Nombre". Second click: they match, so
        ' the sort is DESC and lblSort is cleared. Third click: ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            oUsuario.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            oUsuario.TipoOrdena = "ASC"
        End If
        ' The prefixed name such as U.Nombre is saved, so later parameterless refreshes sort by
        ' the same column.
        ViewState("CampoOrdena") = oUsuario.CampoOrdena
        ViewState("TipoOrdena") = oUsuario.TipoOrdena

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = oUsuario.Selecciona()
        Else
            oUsuario.CampoBusca = oUsuario.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            oUsuario.ValorBusca = Trim(txtBusqueda.Text)
            ds = oUsuario.SeleccionaBusca()
        End If

        If oUsuario.Err Then
            Common_Class.DisplayError(Me, oUsuario.ErrorStr)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch _err As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        oUsuario = Nothing
    End Sub

    ''' <summary>
    ''' Lets Common_Class set the checkbox from the user name and page path, then makes the grid's
    ''' paging follow that checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The search list is filled before IniciaBusqueda restores the saved search into it. If
    ''' filling the list fails, the error is shown and paging is not initialised.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oUsuario As New Usuario_Class

        oUsuario.ComboBusqueda(ddlBusqueda)

        If oUsuario.Err Then
            Common_Class.DisplayError(Me, oUsuario.ErrorStr)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        oUsuario = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, before any event handler. A failed check redirects, and by default
    ''' that ends the response, so the handler never runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSecurity As New Seguridad_Class
        If Page.IsPostBack = True Then
            oSecurity.EliminaCookie(Page)
        End If
        ' Uses the name of the signed-in user and the role in Session("Rol"), which CInt turns
        ' into 0 when the value is missing.
        If Not oSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, PaginasClave.CveUsuarios) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check with the extra argument 2 decides only whether the add button is
            ' shown; it does not block the page.
            cmdAlta.Visible = oSecurity.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 6, PaginasClave.CveUsuarios, 2)
        End If
        oSecurity = Nothing
    End Sub

    ''' <summary>
    ''' IsPostBack guards the set-up so user choices made on the page are not overwritten on
    ''' postbacks.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' Only an expiry-date search is checked as a date; other fields are saved as typed. In
        ' both cases the grid refreshes only when EscribeBusqueda returns True.
        If ddlBusqueda.SelectedValue = "FechaCaducidad" Then
            If General_Module.ValidaFecha(txtBusqueda.Text.Trim) Then
                If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                    refreshGrid()
                End If
            Else
                Common_Class.DisplayError(Me, "El formato de la fecha de caducidad es incorrecta")
            End If
        Else
            If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
                refreshGrid()
            End If
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page must be set before rebinding; the rebind keeps the saved sort and filter.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = vbNullString Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub

    ''' <summary>
    ''' The checkbox sets AllowPaging directly for this rebind. RevisaTamanoGrid may then change the
    ''' checkbox again after binding.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The footer is bound after all rows, so Items.Count is the number of rows on the current
    ''' page, not the total when paging is on.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub

End Class
