Imports System.Web.UI.WebControls

Public Class UsuarioBodegaCompania
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Private Sub refreshGrid()

        Dim mySelect As New UsuarioBodegaCompania_Class
        Dim mydataset As DataSet

        ' Every call here keeps the last column sort (the default sort until one is chosen), so
        ' paging, filtering or toggling paging keeps any column sort.
        mySelect.CampoOrdena = "UBC.IDUsuario, UBC.IDBodega, UBC.IDCompania" 'default sort expression
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = mySelect.CampoOrdena 'Save the sort expression - in case its needed somewhere else
        mySelect.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            mySelect.CampoOrdena = CStr(ViewState("CampoOrdena"))
            mySelect.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        ' Rows are limited to the company in the session.
        mySelect.IDCompania = Session("Cia")

        'Do we have a search filter?
        If Trim(txtBusqueda.Text) = vbNullString Then
            mydataset = mySelect.Selecciona(False)
        Else
            'Yes - get the selected dropdown item to find out which field to search in
            mySelect.CampoBusca = mySelect.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            mySelect.ValorBusca = Trim(txtBusqueda.Text)
            mydataset = mySelect.SeleccionaBusca(False)
        End If

        If mySelect.Err Then
            Common_Class.DisplayError(Me, mySelect.ErrorStr, False)
        Else
            'Borra el dataset anterior
            DGDatos.DataSource = mydataset

            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Catch ex As Exception
                ' DataBind throws when the kept page index is beyond the new page count, for
                ' example page 3 after a filter leaves one page. Reset to the first page and bind
                ' again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Finally
                'No se encontraron registros
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows, the grid is rebound with no source and the paging choice is
                    ' not saved.
                    DGDatos.DataSource = vbNullString
                    DGDatos.DataBind()
                End If
            End Try
        End If

        mySelect = Nothing
    End Sub
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim mySelect As New UsuarioBodegaCompania_Class
        Dim myDataSet As DataSet

        'Ah, they clicked the heading - sort it
        'Toggle between ASC, DESC

        Select Case _CampoOrdena
            Case "IDUsuario"
                mySelect.CampoOrdena = "UBC.IDUsuario"
            Case "IDBodega"
                mySelect.CampoOrdena = "UBC.IDBodega"
            Case "IDCompania"
                mySelect.CampoOrdena = "UBC.IDCompania"
            ' Expressions not listed are passed through unprefixed.
            Case Else
                mySelect.CampoOrdena = _CampoOrdena
        End Select

        ' Repeating the same header sorts DESC and clears lblSort, so a third click sorts ASC
        ' again. For example, IDBodega then IDBodega gives ASC then DESC. lblSort holds the raw
        ' header expression, so the default text from refreshGrid() never matches a header and the
        ' first click is always ASC.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = vbNullString
            mySelect.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            mySelect.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = mySelect.CampoOrdena
        ViewState("TipoOrdena") = mySelect.TipoOrdena

        mySelect.IDCompania = Session("Cia")

        'Do we have a search filter?
        If Trim(txtBusqueda.Text) = vbNullString Then
            myDataSet = mySelect.Selecciona(False)
        Else
            'Yes - get the selected dropdown item to find out which field to search in
            mySelect.CampoBusca = mySelect.ComboSeleccion(ddlBusqueda.SelectedIndex, False)
            mySelect.ValorBusca = Trim(txtBusqueda.Text)
            myDataSet = mySelect.SeleccionaBusca(False)
        End If

        If mySelect.Err Then
            Common_Class.DisplayError(Me, mySelect.ErrorStr, False)
        Else
            'Borra el dataset anterior
            DGDatos.DataSource = myDataSet

            Try
                chkPaginacion.Enabled = True

                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Catch ex As Exception
                ' DataBind throws when the kept page index is beyond the new page count. Reset to
                ' the first page and bind again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()

                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima2, DGDatos)
            Finally
                'No se encontraron registros
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    ' With no rows, the grid is rebound with no source and the paging choice is
                    ' not saved.
                    DGDatos.DataSource = vbNullString
                    DGDatos.DataBind()
                End If
            End Try
        End If

        mySelect = Nothing
    End Sub


    Private Sub InicializaPaginacion()

        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)


        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

    End Sub

    Private Sub IniciaCamposGrid()

        Dim mySelect As New UsuarioBodegaCompania_Class

        mySelect.ComboBusqueda(ddlBusqueda, False)
        If mySelect.Err Then
            Common_Class.DisplayError(Me, mySelect.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)

            ' Only reached when the search combo loaded, so paging stays at its designer default
            ' otherwise.
            InicializaPaginacion()

        End If

        mySelect = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim mySeguridad As New Seguridad_Class

        'Si la llamada a esta pagina es postback entonces quitamos la marca
        If Me.Page.IsPostBack = True Then
            mySeguridad.EliminaCookie(Me.Page)
        End If

        If mySeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Aplicaciones.LORSANIX, Common_Class.Areas.Seguridad, Common_Class.Catalogos.UsuarioBodegaCompania) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            cmdAlta.Visible = mySeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.Aplicaciones.LORSANIX, Common_Class.Areas.Seguridad, Common_Class.Catalogos.UsuarioBodegaCompania, Common_Class.ListaAcciones.Alta)
        End If

        mySeguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, before any event handler. A failed check
        ' redirects, and cmdAlta is only shown with the Alta permission.
        ValidaPermisos()

        ' The search and paging settings must be restored before the first bind so it uses them.
        If (Me.Page.IsPostBack = False) Then ' if the page is loaded for the first time, then 
            lblUsuario.Text = User.Identity.Name

            IniciaCamposGrid()

            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick

        ' The grid is refreshed only when the filter was stored.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) = True Then
            refreshGrid()
        End If
    End Sub


    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        'Esto lo agregamos por que estamos utilizando autopaginación (esto es, añadimos la capacidad de paginación a
        'la herramienta-dataGrid-.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()

    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Esta es la máquina de estados ************************************************
        If Trim(txtBusqueda.Text) = vbNullString Then
            'Ya borró el texto - ofrecer paginación
            DGDatos.AllowPaging = True
        Else
            'Ya capturó el primer caracter - no se puede usar paginación
            DGDatos.AllowPaging = False
        End If

    End Sub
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
                ' The footer binds after the rows, so the count is the rows on the current page,
                ' not the total when paging is on.
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
