' Web Forms page that lists CadenaDireccionFiscal_Class records in the DGDatos grid, with a search
' filter, column sorting and a paging toggle. Page_Load checks access on every request. On the
' first request it sets up the search combo and paging state before the first bind. Both
' refreshGrid overloads follow the same path: choose a sort, query all rows or only those matching
' the search box, then show an error or bind the grid. A sort picked by a header click is kept in
' ViewState, so later rebinds from paging, filtering or the paging checkbox reuse it.
Imports System.Web.UI.WebControls

Public Class CadenaDireccionFiscal
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms necesita la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        ''CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        ''No la modifique con el editor de código.
        InitializeComponent()

    End Sub

#End Region

    Private Sub refreshGrid()

        Dim intUsuarios As New CadenaDireccionFiscal_Class
        Dim Ds As DataSet
        '    'Initialize for sorting
        intUsuarios.CampoOrdena = "CDF.IDDestino"
        ' The default sort is copied to lblSort only when no column sort has been chosen yet, and
        ' the toggle in the other overload compares against lblSort.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = intUsuarios.CampoOrdena
        intUsuarios.TipoOrdena = "ASC"
        ' A sort saved by a header click replaces the default field and direction.
        If ViewState("CampoOrdena") IsNot Nothing Then
            intUsuarios.CampoOrdena = CStr(ViewState("CampoOrdena"))
            intUsuarios.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Si no hay condicion de busqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            Ds = intUsuarios.Selecciona
        Else
            ' The search field comes from ComboSeleccion by the combo's selected position, not by
            ' its selected value.
            intUsuarios.CampoBusca = intUsuarios.ComboSeleccion(ddlBusqueda.SelectedIndex)
            intUsuarios.ValorBusca = Trim(txtBusqueda.Text)
            Ds = intUsuarios.SeleccionaBusca
        End If

        ' On a query error nothing is bound, so DGDatos is left without a new data source.
        If intUsuarios.Err Then
            Common_Class.DisplayError(Me, intUsuarios.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            Try
                'Si quieren permitir paginar el grid o no
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                End Try

            Finally
                'Si no hay registros
                If DGDatos.Items.Count > 0 Then
                    Call Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try
        End If
        intUsuarios = Nothing

    End Sub

    ''' <summary>
    ''' Called from a header click with the column's sort expression. "IDRuta" and "IDDestino" are
    ''' given their table prefix, and any other expression is used as it is.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim intGrid As New CadenaDireccionFiscal_Class
        Dim Ds As DataSet

        'Find the appropriate sort expression
        Select Case _CampoOrdena
            Case "IDRuta"
                intGrid.CampoOrdena = "RD.IDRuta"
            Case "IDDestino"
                intGrid.CampoOrdena = "CDF.IDDestino"
            Case Else
                intGrid.CampoOrdena = _CampoOrdena
        End Select

        'Save the appropriate toggling state
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            intGrid.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            intGrid.TipoOrdena = "ASC"
        End If
        ' Saved so the parameterless refreshGrid, used after paging, filtering or toggling paging,
        ' keeps this sort.
        ViewState("CampoOrdena") = intGrid.CampoOrdena
        ViewState("TipoOrdena") = intGrid.TipoOrdena

        'Si no hay Condicion de busqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            Ds = intGrid.Selecciona
        Else
            intGrid.CampoBusca = intGrid.ComboSeleccion(ddlBusqueda.SelectedIndex)
            intGrid.ValorBusca = Trim(txtBusqueda.Text)
            Ds = intGrid.SeleccionaBusca
        End If

        ' Same error, retry and empty-grid handling as in the parameterless overload.
        If intGrid.Err Then
            Common_Class.DisplayError(Me, intGrid.ErrorStr, False)
        Else
            DGDatos.DataSource = Ds
            Try
                'Si quieren permitir paginar el grid o no
                Try
                    chkPaginacion.Enabled = True
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                Catch ex As Exception
                    DGDatos.CurrentPageIndex = 0
                    DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(chkPaginacion, 1, DGDatos)
                End Try

            Finally
                If DGDatos.Items.Count > 0 Then
                    Call Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If

            End Try
        End If
        intGrid = Nothing

    End Sub

    ''' <summary>
    ''' Hands chkPaginacion, the user and the page path to IniciaPaginacion, then makes grid paging
    ''' follow the checkbox.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Call Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub
    Private Sub IniciaCamposGrid()

        Dim intGrid As New CadenaDireccionFiscal_Class

        ' Fills the search combo first; the search controls and paging are set up only if that
        ' succeeds.
        intGrid.ComboBusqueda(ddlBusqueda)
        If intGrid.Err Then
            Common_Class.DisplayError(Me, intGrid.ErrorStr, False)
        Else
            Call Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        intGrid = Nothing

    End Sub
    ''' <summary>
    ''' Runs first on every request. On postbacks EliminaCookie is called before the checks. A
    ''' failed view check redirects away, and a second check with the extra argument 2 decides
    ''' whether cmdAlta is shown.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If
        'Visualizar
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 194) Then
            ' Response.Redirect ends the response here, so the rest of the page does not run for a
            ' user without view access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 5, 194, 2)
        End If
        Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' Put user code to initialize the page here
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name

            'Pongo los valores de los combos
            IniciaCamposGrid()

            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True for the chosen field and
        ' text.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This overload keeps the last column sort (CDF.IDDestino ASC until one is chosen), so a
        ' column sort carries over to the new page.
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Paging is off while search text is present and back on when the box is blank.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Si no hay condicion de busqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' Paging follows the checkbox before the rebind. refreshGrid then passes the new checkbox
    ''' state to EscribePaginacion when rows exist.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the rows, so with paging on Items.Count holds only the
                ' rows on the current page, not every row found.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

End Class
