' Shows and resets the radio-frequency variables stored for one user. Every load first checks the
' current user's access. The filter button, the paging checkbox and column sorting all go through
' AplicaFiltro, which looks up the user's name and then calls one of the refreshGrid overloads.
' Those overloads pick the sort field and direction and hand a VariablesRF_Class to Grid, which
' queries by user and binds the result. The sort state lives in ViewState and in lblSort between
' postbacks. Reiniciar deletes the user's variables and then reapplies the filter, so the grid
' shows the emptied result.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Class diag_VariablesRF
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms de ASP.NET
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: la siguiente declaración de marcador de posición es requerida por el Diseñador de Web Forms.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente método de marcador de posición
    'No se debe modificar mediante el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub Reiniciar()
        ' Deletes by the user ID typed in the box, not by the signed-in user; on success the grid
        ' is rebuilt through AplicaFiltro.
        Dim objVariablesRF As New VariablesRF_Class

        objVariablesRF.IDUsuario = txtIDUsuario.Text.Trim
        objVariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        If objVariablesRF.Err Then
            Common_Class.DisplayError(Me, objVariablesRF.ErrorStr)
        Else
            Common_Class.DisplayMsg(Me, "Reinicio de variables de rf de un usuario", _
                "Reinicio de las variables de radio frecuencia completado con exito")
            AplicaFiltro()
        End If

        objVariablesRF = Nothing
    End Sub
    Private Sub Grid(ByVal _VariablesRF As VariablesRF_Class)
        Dim dsDatos As DataSet

        ' The caller has already set the sort field and direction, so only the user ID is added
        ' here before querying.
        _VariablesRF.IDUsuario = txtIDUsuario.Text.Trim
        dsDatos = _VariablesRF.Selecciona(VariablesRF_Class.TipoConsulta.PorUsuario)
        If _VariablesRF.Err Then
            Common_Class.DisplayError(Me, _VariablesRF.ErrorStr)
        Else
            DGDatos.DataSource = dsDatos
            ' If binding throws, the grid returns to page 0 and binds again, so a page index left
            ' over from a larger earlier result does not break the page.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' The paging choice is saved, keyed by the signed-in user and this page's path,
                ' only when rows were bound; an empty result clears the grid instead.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sorts by NombreVariable ascending until a sort has been stored; after that the ViewState
    ''' values win.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objVariablesRF As New VariablesRF_Class

        objVariablesRF.CampoOrdena = "NombreVariable"
        ' lblSort is set only when no sort is stored, so the next click on this column's header
        ' sorts it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objVariablesRF.CampoOrdena
        objVariablesRF.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            objVariablesRF.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objVariablesRF.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(objVariablesRF)

        objVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Called from a header click, and turns the sort into a toggle keyed on lblSort.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objVariablesRF As New VariablesRF_Class

        Select Case _CampoOrdena
            Case "IDUsuario"
                objVariablesRF.CampoOrdena = "IDUsuario"
            Case Else
                objVariablesRF.CampoOrdena = _CampoOrdena
        End Select
        ' For example, lblSort "NombreVariable" and a click on that column give DESC and clear
        ' lblSort, so the next click gives ASC and sets lblSort again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objVariablesRF.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objVariablesRF.TipoOrdena = "ASC"
        End If
        ' Saving the choice lets later parameterless refreshes, such as paging changes or a reset,
        ' keep the same ordering.
        ViewState("CampoOrdena") = objVariablesRF.CampoOrdena
        ViewState("TipoOrdena") = objVariablesRF.TipoOrdena
        Grid(objVariablesRF)

        objVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' With no sort field the stored or default sort is used; with one, the ascending/descending
    ''' toggle applies.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        Dim _usr As New Usuario_Class

        ' Comparing a string to Nothing in VB also matches the empty string, so an empty box only
        ' clears the name and leaves the grid unchanged.
        If txtIDUsuario.Text <> Nothing Then
            _usr.IDUsuario = txtIDUsuario.Text.Trim
            _usr.SeleccionaProceso()
            If _usr.Err Then
                Common_Class.DisplayError(Me, _usr.ErrorStr)
            Else
                ' The grid refreshes only after the user lookup succeeds, so an unknown or failing
                ' user ID shows the error and no rows.
                txtNombreUsuario.Text = _usr.Nombre + Space(1) + _usr.ApellidoPaterno + Space(1) + _usr.ApellidoMaterno
                If _CampoOrdena = Nothing Then
                    refreshGrid()
                Else
                    refreshGrid(_CampoOrdena)
                End If
            End If
        Else
            txtNombreUsuario.Text = Nothing
        End If

        _usr = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' On postbacks a cookie is removed before access is checked again.
        If Me.Page.IsPostBack = True Then
            objSeguridad.EliminaCookie(Me.Page)
        End If
        If objSeguridad.Valida(User.Identity.Name, CInt(Me.Session("Rol")), 1, 4, 63) = False Then
            ' Redirect ends processing of the request, so the handlers below never run for a
            ' refused user.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ValidaPermisos()
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            ' The grid's paging mode follows the checkbox, and the data is then rebound so the
            ' change takes effect.
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the data rows, so the count is the number of rows on
                ' the current page.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    Private Sub cmdReiniciar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReiniciar.ServerClick
        Reiniciar()
    End Sub
End Class
