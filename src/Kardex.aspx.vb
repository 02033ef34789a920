Imports System.Web.UI.WebControls

Public Class kar_Kardex
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere la presencia del método siguiente.
    'No se debe modificar usando el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()
        Dim Datos As New Kardex_Class
        Dim dsDatos As DataSet

        ' lblSort is seeded with the default order, so a first click on a header whose sort
        ' expression is exactly these fields sorts them descending.
        Datos.CampoOrdena = "FechaInicial, FechaFinal"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = Datos.CampoOrdena
        Datos.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            Datos.CampoOrdena = CStr(ViewState("CampoOrdena"))
            Datos.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        'Regresa conjunto de registros
        Datos.IDBodega = txtIDBodega.Text
        Datos.IDCompania = txtIDCompania.Text
        Datos.FechaInicial = txtFechaInicial.Text.Trim
        Datos.FechaFinal = txtFechaFinal.Text.Trim

        ' In Visual Basic a string equal to Nothing is an empty string, so a blank or all-space
        ' search reads the whole range.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = Datos.Selecciona
        Else
            ' The search field is taken by position, so it depends on the order ComboBusqueda put
            ' into the dropdown.
            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = Datos.SeleccionaBusca
        End If

        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True
            'Enlaza grid con conjunto de registros
            DGDatos.DataSource = dsDatos
            ' DataBind throws when CurrentPageIndex is past the last page, e.g. after a search
            ' leaves fewer rows. The catch goes back to page 0 and binds again.
            Try
                DGDatos.DataBind()
                'REVISA EL TAMANO DEL GRID SI EL chkPaginacion DEL GRID ACTIVADO
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch er As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                'REVISA EL TAMANO DEL GRID SI EL chkPaginacion DEL GRID ACTIVADO
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' With no rows, the grid is bound again to Nothing so it shows empty rather than
                ' leftover rows.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Datos = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim Datos As New Kardex_Class
        Dim dsDatos As DataSet

        Datos.CampoOrdena = _CampoOrdena

        ' Toggle: lblSort holds the field last sorted ascending. Clicking it again sorts
        ' descending and clears the label, so a third click sorts ascending again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            Datos.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            Datos.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = Datos.CampoOrdena
        ViewState("TipoOrdena") = Datos.TipoOrdena

        'Regresa conjunto de registros
        Datos.IDBodega = txtIDBodega.Text
        Datos.IDCompania = txtIDCompania.Text
        Datos.FechaInicial = txtFechaInicial.Text.Trim
        Datos.FechaFinal = txtFechaFinal.Text.Trim

        If Trim(txtBusqueda.Text) = Nothing Then
            dsDatos = Datos.Selecciona
        Else
            Datos.CampoBusca = Datos.ComboSeleccion(ddlBusqueda.SelectedIndex)
            Datos.ValorBusca = Trim(txtBusqueda.Text)
            dsDatos = Datos.SeleccionaBusca
        End If

        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        Else
            chkPaginacion.Enabled = True
            'Enlaza grid con conjunto de registros
            DGDatos.DataSource = dsDatos
            ' Same page 0 fallback as the parameterless overload, for a page index left over from
            ' an earlier, longer result.
            Try
                DGDatos.DataBind()
                'REVISA EL TAMANO DEL GRID SI EL chkPaginacion DEL GRID ACTIVADO
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch er As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                'REVISA EL TAMANO DEL GRID SI EL chkPaginacion DEL GRID ACTIVADO
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        Datos = Nothing
    End Sub

    Private Sub InicializaForma()
        ' A non-numeric IDBodega throws here, so only a number reaches the text box.
        txtIDBodega.Text = CType(Me.Page.Request.QueryString.Get("IDBodega"), Long)
        txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)

        ' The company comes from the session, not the query string, which keeps the ledger to the
        ' signed-in user's company.
        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtFechaKardex.Text = Me.Page.Request.QueryString.Get("FechaKardex")
        txtFechaInicial.Text = Me.Page.Request.QueryString.Get("FechaInicial")
        txtFechaFinal.Text = Me.Page.Request.QueryString.Get("FechaFinal")

    End Sub
    Private Sub IniciaCamposGrid()
        Dim Datos As New Kardex_Class

        'LLena el combobox de busqueda
        Datos.ComboBusqueda(ddlBusqueda)

        If Datos.Err Then
            Common_Class.DisplayError(Me, Datos.ErrorStr, False)
        End If

        Datos = Nothing

    End Sub

    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            'ELIMINA COOKIE DE SEGURIDAD
            Seguridad.EliminaCookie(Me.Page)
        End If
        ' Response.Redirect ends the request, so no handler runs for a user who fails this check.
        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 34) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        Seguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'AQUI VALIDA SI EL ROL INVITADO PUEDE ENTRAR EN ESTA AREA
        Call ValidaPermisos()

        ' Only the first request fills the form. Postbacks rely on the values kept from that first
        ' load.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call InicializaForma()
            Call IniciaCamposGrid()
            Call refreshGrid()
        End If

    End Sub
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Call refreshGrid(e.SortExpression)
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new index is set before the refresh so DataBind shows that page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        Call refreshGrid()
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Call refreshGrid()
    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                ' This runs when the footer is bound, after the data rows, so it counts only the
                ' rows on the current page, not the whole result. With 10 rows per page and 25
                ' results, page 3 shows 5.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        'REVISA EL TAMANO DEL GRID SI SE DESACTIVA EL chkPaginacion DEL GRID
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        Call refreshGrid()
    End Sub
    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DGDatos.SelectedIndexChanged

    End Sub
End Class
