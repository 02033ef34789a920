' Code-behind for a page that lists records returned by CreaKardexAjuste_Class in a DataGrid, with
' an optional text filter, clickable column sorting and a paging on/off checkbox, all gated by a
' permission check. Every request first runs ValidaPermisos. The first load fills the search
' combo, restores saved search and paging settings and binds the grid. Later sort, page, filter
' and checkbox events each rebind through one of the two refreshGrid overloads. ViewState carries
' the chosen sort column and direction between postbacks, lblSort holds the last clicked column,
' and lblUsuario.Text is passed as the user key to the search and paging helpers.
Imports System.Web.UI.WebControls
Imports System.Math

Public Class CreaKardexAjuste
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    Protected WithEvents ddlBusqueda As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtBusqueda As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblSort As System.Web.UI.WebControls.Label
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAlta As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar3 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents chkPaginacion As System.Web.UI.WebControls.CheckBox

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim iReg As New CreaKardexAjuste_Class
        Dim Datos As DataSet

        ' Default order is three columns ascending; lblSort gets this text only until a column
        ' sort is stored in ViewState.
        iReg.CampoOrdena = "CKA.IDBodega, CKA.IDCompania, CKA.IDTipoTransaccion"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = iReg.CampoOrdena
        iReg.TipoOrdena = "ASC"
        ' Once a header has been clicked, the stored column and direction replace the default so
        ' paging and filtering keep the user's sort.
        If ViewState("CampoOrdena") IsNot Nothing Then
            iReg.CampoOrdena = CStr(ViewState("CampoOrdena"))
            iReg.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        iReg.IDCompania = Session("Cia")

        ' VB compares Nothing to a string as an empty string, so a blank or all-space box means no
        ' filter.
        If Trim(txtBusqueda.Text) = Nothing Then
            Datos = iReg.Selecciona

        Else
            ' The dropdown index picks the search column from the class's list, so combo order
            ' must match ComboSeleccion.
            iReg.CampoBusca = iReg.ComboSeleccion(ddlBusqueda.SelectedIndex)
            iReg.ValorBusca = Trim(txtBusqueda.Text)
            Datos = iReg.SeleccionaBusca
        End If

        If iReg.Err Then
            DisplayError(Me, iReg.ErrorStr, False)
        Else
            DGDatos.DataSource = Datos
            ' DataBind throws when CurrentPageIndex is past the last page, for example after a
            ' filter shrinks the result, so the catch resets to page 0 and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Pagination settings are written only when rows were bound; an empty result
                ' clears the grid by binding Nothing.
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        iReg = Nothing
    End Sub
    ''' <summary>
    ''' This overload is used for sort clicks. The parameterless version keeps the last column sort
    ''' (the default three-column ascending order until one is chosen).
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim iReg As New CreaKardexAjuste_Class
        Dim Datos As DataSet

        ' Known column names map to their CKA-qualified form; any other sort expression passes
        ' through unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                iReg.CampoOrdena = "CKA.IDBodega"
            Case "IDCompania"
                iReg.CampoOrdena = "CKA.IDCompania"
            Case "IDTipoTransaccion"
                iReg.CampoOrdena = "CKA.IDTipoTransaccion"
            Case Else
                iReg.CampoOrdena = _CampoOrdena
        End Select


        ' Clicking the same column twice gives DESC and clears lblSort, so a third click is ASC
        ' again. For example, IDBodega, IDBodega, IDBodega gives ASC, DESC, ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            iReg.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            iReg.TipoOrdena = "ASC"
        End If
        ' Stored so the parameterless refreshGrid reuses this sort on later page, filter and
        ' checkbox events.
        ViewState("CampoOrdena") = iReg.CampoOrdena
        ViewState("TipoOrdena") = iReg.TipoOrdena
        iReg.IDCompania = Session("Cia")

        If Trim(txtBusqueda.Text) = Nothing Then
            Datos = iReg.Selecciona

        Else
            iReg.CampoBusca = iReg.ComboSeleccion(ddlBusqueda.SelectedIndex)
            iReg.ValorBusca = Trim(txtBusqueda.Text)
            Datos = iReg.SeleccionaBusca
        End If

        If iReg.Err Then
            DisplayError(Me, iReg.ErrorStr, False)
        Else
            DGDatos.DataSource = Datos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch exX As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                RevisaTamanoGrid(chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        iReg = Nothing
    End Sub
#Region "Our Code"

    Private Sub InicializaPaginacion()
        ' Restores the saved paging choice into the checkbox, then mirrors it onto the grid's
        ' AllowPaging.
        IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub
    Private Sub IniciaCamposGrid()
        Dim iReg As New CreaKardexAjuste_Class

        ' Fills the search dropdown; search and paging setup run only if this succeeds.
        iReg.ComboBusqueda(ddlBusqueda)
        If iReg.Err Then
            DisplayError(Me, iReg.ErrorStr, False)
        Else
            ' Runs after the combo is filled so the saved search can select an existing entry.
            IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        iReg = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim iReg As New Seguridad_Class

        ' On postbacks the cookie is removed before the access check.
        If Page.IsPostBack Then
            iReg.EliminaCookie(Me.Page)
        End If

        ' A failed check redirects away; Response.Redirect ends the response, so nothing after it
        ' runs.
        If Not iReg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 192) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' The same check with an extra argument of 2 decides whether the create button is
            ' shown.
            cmdAlta.Visible = iReg.Valida(User.Identity.Name, Session("Rol"), 1, 5, 192, 2)
        End If
        iReg = Nothing
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()

        ' Runs on first load only; postbacks rebind through their event handlers instead.
        If Not Page.IsPostBack Then
            ' Set before IniciaCamposGrid because the search and paging helpers read the user name
            ' from this label.
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' The sort expression from the clicked header goes to the overload that toggles direction.
        refreshGrid(e.SortExpression)
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is rebound only when EscribeBusqueda returns True.
        If EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index must be set before rebinding, because refreshGrid binds using
        ' CurrentPageIndex.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging must change before the rebind so the grid shows either pages or all rows.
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
                ' The footer is bound after the data rows, so Items.Count is the number of rows on
                ' the current page. This needs at least two columns.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
