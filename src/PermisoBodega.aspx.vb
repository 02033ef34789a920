' Lists the rows returned by PermisoBodega_Class in the DGDatos grid, with search, column sorting
' and optional paging. Page_Load checks access on every request. On the first load it stores the
' user name in lblUsuario, fills the search combo, restores saved search and paging settings and
' binds the grid. The sort choice lives in ViewState ("CampoOrdena", "TipoOrdena") and in lblSort,
' so later postbacks for page changes, filters and the paging toggle rebind with the last chosen
' order.
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Color
Imports System.Web.UI.WebControls

Partial Public Class PermisoBodega
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "
    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()


    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Rebinds the grid with the default order "PB.IDUsuario, PB.IDBodega" ASC, unless ViewState
    ''' holds an order saved earlier by refreshGrid(String).
    ''' </summary>
    Private Sub refreshGrid()
        Dim _Consulta As New PermisoBodega_Class

        _Consulta.CampoOrdena = "PB.IDUsuario, PB.IDBodega"

        ' lblSort gets the default expression only while no column sort is saved, so a later sort
        ' click compares its expression against that default.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _Consulta.CampoOrdena
        _Consulta.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _Consulta.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _Consulta.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Dim _dsPrn As DataSet

        ' Trim of an empty or blank box gives "", and VB treats "" = Nothing as True, so "   "
        ' runs the unfiltered Selecciona.
        If Trim(txtBusqueda.Text) = Nothing Then
            _dsPrn = _Consulta.Selecciona()
        Else
            ' The column to search comes from the combo's selected index through ComboSeleccion,
            ' and the trimmed text is the value.
            _Consulta.CampoBusca = _Consulta.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Consulta.ValorBusca = Trim(txtBusqueda.Text)

            _dsPrn = _Consulta.SeleccionaBusca()
        End If

        ' On a query error the grid is not rebound and keeps the rows from its last binding.
        If _Consulta.Err Then
            DisplayError(Me, _Consulta.ErrorStr)
        Else
            DGDatos.DataSource = _dsPrn

            ' With paging on, DataBind throws when CurrentPageIndex is past the new page count,
            ' for example page 3 after a filter leaves 5 rows.
            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' The retry binds again from the first page. If this bind also throws, the
                ' exception still leaves the method once Finally has run.
                DGDatos.CurrentPageIndex = 0

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    ' When no rows are bound, the grid is bound to Nothing so that it renders
                    ' empty.
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        _Consulta = Nothing
    End Sub

    ''' <summary>
    ''' Sorts by a clicked column. "IDUsuario" and "IDBodega" are given the PB. prefix, and any
    ''' other expression is used unchanged as the order field.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _Consulta As New PermisoBodega_Class
        Dim _dsPrn As DataSet

        Select Case _CampoOrdena
            Case "IDUsuario"
                _Consulta.CampoOrdena = "PB.IDUsuario"
            Case "IDBodega"
                _Consulta.CampoOrdena = "PB.IDBodega"
            Case Else
                _Consulta.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column twice sorts it descending and clears lblSort, so a third click
        ' goes back to ascending. lblSort holds the raw sort expression, while refreshGrid()
        ' stores "PB.IDUsuario, PB.IDBodega", so the first column click after a plain refresh is
        ' always ascending while no column sort was chosen.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _Consulta.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _Consulta.TipoOrdena = "ASC"
        End If
        ' The order is saved so that later calls to refreshGrid() with no arguments keep it.
        ViewState("CampoOrdena") = _Consulta.CampoOrdena
        ViewState("TipoOrdena") = _Consulta.TipoOrdena


        If Trim(txtBusqueda.Text) = Nothing Then
            _dsPrn = _Consulta.Selecciona()
        Else
            _Consulta.CampoBusca = _Consulta.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            _Consulta.ValorBusca = Trim(txtBusqueda.Text)

            _dsPrn = _Consulta.SeleccionaBusca()
        End If


        If _Consulta.Err Then
            DisplayError(Me, _Consulta.ErrorStr)
        Else
            DGDatos.DataSource = _dsPrn

            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0

                DGDatos.DataBind()

                RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try

        End If

        _Consulta = Nothing
    End Sub

    ''' <summary>
    ''' Paging on the grid follows whatever state IniciaPaginacion leaves on chkPaginacion.
    ''' </summary>
    Private Sub InicializaPaginacion()
        ' Recuperamos y aplicamos los valores de paginacion y cantidad de registros
        ' por pagina del usuario
        IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), chkPaginacion)

        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' The combo has to be filled before IniciaBusqueda restores the saved selection and text into
    ''' it. If filling fails, paging is not initialized.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim _Consulta As New PermisoBodega_Class

        _Consulta.ComboBusqueda(ddlBusqueda)

        If _Consulta.Err Then
            DisplayError(Me, _Consulta.ErrorStr)
        Else
            ' Recuperamos los valores de busqueda del usuario
            IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda, txtBusqueda)

            InicializaPaginacion()
        End If

        _Consulta = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request. On postbacks EliminaCookie is called before validating. Without the
    ''' Consultar permission the user is redirected, and Response.Redirect(String) ends the
    ''' response, so no later handler runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            _Seguridad.EliminaCookie(Me.Page)
        End If

        If Not _Seguridad.Valida(User.Identity.Name, Session("Rol"), SEG_Class.Modulos.Usuarios, SEG_Class.Formas.PDA_UBICACIONES, SEG_Class.Acciones.Consultar) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The add button shows only when the second Valida call, which also passes Alta,
            ' returns True.
            cmdAlta.Visible = _Seguridad.Valida(User.Identity.Name, Session("Rol"), SEG_Class.Modulos.Usuarios, SEG_Class.Formas.PDA_UBICACIONES, SEG_Class.Acciones.Consultar, SEG_Class.Acciones.Alta)
        End If

        _Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' lblUsuario is set before IniciaCamposGrid and refreshGrid, because both pass it on as the
    ''' user. On postbacks the label keeps its value through ViewState.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString(), ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            ' Refrescamos el grid
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding. refreshGrid() keeps the saved sort
        ' order.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Paging is on only while the search box is blank or whitespace.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Paging follows the checkbox, and the grid is rebound so the change takes effect at once.
        If Not chkPaginacion.Checked Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so Items.Count is the number of rows on
                ' the current page, not the total across all pages.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
