' Lists incoming documents for one warehouse in a data grid, with a text search, sorting by column
' header and optional paging. On first load the page checks permissions, fills the search
' dropdown, restores the saved search and warehouse ID for the current user and page path, then
' binds the grid. Every later event (sort, page change, filter button, paging checkbox) goes back
' through AplicaFiltro, which rebinds the grid. The sort column and direction persist between
' postbacks in ViewState, and lblSort holds the last column sorted ascending so the next click on
' it can flip the order.
Imports System.Web.UI.WebControls

Public Partial Class ent_ReimpresionAcuseRecibo
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Saves the warehouse ID under the key "&lt;page path&gt;.IDBodega" for the user in
    ''' lblUsuario, and ObtieneValores reads the same key, so both must build it the same way.
    ''' </summary>
    Private Sub EscribeValores()

        Dim VarsPCDAO As New VariablesPC_Class

        VarsPCDAO.Escribe(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega", Me.txtIDBodega.Text)
        If VarsPCDAO.Err Then
            Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds without changing the sort. If no header sort has run yet, it sorts by
    ''' IDDocumentoIngreso ascending and puts that name in lblSort, so a first header click on that
    ''' column sorts it descending.
    ''' </summary>
    Private Sub refreshGrid()

        Dim oDocumentoIngreso As New DocumentoIngreso_Class
        Dim dt As DataSet

        With oDocumentoIngreso
            .CampoOrdena = "IDDocumentoIngreso"
            If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = .CampoOrdena
            .TipoOrdena = "ASC"
            If ViewState("CampoOrdena") IsNot Nothing Then
                .CampoOrdena = CStr(ViewState("CampoOrdena"))
                .TipoOrdena = CStr(ViewState("TipoOrdena"))
            End If
            ' CLng throws on non-numeric text, and AplicaFiltro only calls this after
            ' Long.TryParse succeeds.
            .IDBodega = CLng(Me.txtIDBodega.Text)
            .IDCompania = CLng(Session("Cia"))

            ' A blank or whitespace-only search box counts as no search, because VB compares
            ' Nothing equal to an empty string, so every row for the warehouse is selected.
            If Trim(Me.txtBusqueda.Text) = Nothing Then
                dt = .Selecciona()
            Else
                ' The search field is picked by the dropdown's position, so ComboSeleccion must
                ' list fields in the same order ComboBusqueda used to fill ddlBusqueda.
                .CampoBusca = .ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
                .ValorBusca = Trim(Me.txtBusqueda.Text)
                dt = .SeleccionaBusca()
            End If

            If .Err Then
                Common_Class.DisplayError(Me, .ErrorStr, False)
            Else
                Me.DGDatos.DataSource = dt

                Try
                    Me.chkPaginacion.Enabled = True
                    Me.DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
                Catch ex As Exception
                    Me.DGDatos.CurrentPageIndex = 0
                    Me.DGDatos.DataBind()
                    Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
                Finally
                    ' The warehouse ID is saved only when rows came back. An empty result unbinds
                    ' the grid instead. This block also runs if the retry in the catch throws, and
                    ' the exception still propagates.
                    If Me.DGDatos.Items.Count > 0 Then
                        EscribeValores()
                    Else
                        Me.DGDatos.DataSource = Nothing
                        Me.DGDatos.DataBind()
                    End If
                End Try
            End If

        End With

        oDocumentoIngreso = Nothing
        ' The DataSet can be disposed here because DataBind has already built the grid items from
        ' it.
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Handles a header sort: it works out the column and direction, stores them in ViewState for
    ''' refreshGrid(), then selects and binds exactly as the other overload does.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)

        Dim oDocumentoIngreso As New DocumentoIngreso_Class
        Dim dt As DataSet

        ' These three sort expressions get the DI prefix. Any other expression is passed through
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDBodega"
                oDocumentoIngreso.CampoOrdena = "DI.IDBodega"
            Case "IDTipoIngreso"
                oDocumentoIngreso.CampoOrdena = "DI.IDTipoIngreso"
            Case "IDOrigen"
                oDocumentoIngreso.CampoOrdena = "DI.IDOrigen"
            Case Else
                oDocumentoIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' Clicking the same column toggles the order. For IDBodega, the first click gives ASC and
        ' sets lblSort to "IDBodega". The second click matches, so it gives DESC and clears
        ' lblSort. The third click no longer matches and gives ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            oDocumentoIngreso.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            oDocumentoIngreso.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the prefixed name, so a later page change sorts on the same column
        ' without going through the mapping again.
        ViewState("CampoOrdena") = oDocumentoIngreso.CampoOrdena
        ViewState("TipoOrdena") = oDocumentoIngreso.TipoOrdena
        oDocumentoIngreso.IDBodega = CLng(Me.txtIDBodega.Text)
        oDocumentoIngreso.IDCompania = CLng(Session("Cia"))

        If Trim(Me.txtBusqueda.Text) = Nothing Then
            dt = oDocumentoIngreso.Selecciona()
        Else
            oDocumentoIngreso.CampoBusca = oDocumentoIngreso.ComboSeleccion(Me.ddlBusqueda.SelectedIndex)
            oDocumentoIngreso.ValorBusca = Trim(Me.txtBusqueda.Text)
            dt = oDocumentoIngreso.SeleccionaBusca()
        End If

        If oDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, oDocumentoIngreso.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = dt

            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(Me.chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                If Me.DGDatos.Items.Count > 0 Then
                    EscribeValores()
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        oDocumentoIngreso = Nothing
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)

        ' With no valid warehouse chosen the grid is not refreshed and only the name is cleared.
        Dim lIDBodega As Long
        If Long.TryParse(Me.txtIDBodega.Text, lIDBodega) Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(lIDBodega)
            ' An empty sort expression also equals Nothing here, so it keeps the stored sort
            ' rather than starting a new one.
            If _CampoOrdena = Nothing Then
                refreshGrid()
            Else
                refreshGrid(_CampoOrdena)
            End If
        Else
            Me.txtNombreBodega.Text = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Page_Load must run this before InicializaForma, because refreshGrid reads ddlBusqueda and
    ''' txtBusqueda, which this method fills and restores from the saved search.
    ''' </summary>
    Private Sub IniciaCamposGrid()

        Dim objDocumentoIngresoDAO As New DocumentoIngreso_Class
        objDocumentoIngresoDAO.ComboBusqueda(Me.ddlBusqueda)
        If objDocumentoIngresoDAO.Err Then
            Common_Class.DisplayError(Me, objDocumentoIngresoDAO.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda, Me.txtBusqueda)
        End If
        objDocumentoIngresoDAO = Nothing
    End Sub


    Private Sub ObtieneValores()
        Dim VarsPCDAO As New VariablesPC_Class

        ' Restores the warehouse ID saved by EscribeValores, using the same user and key.
        Me.txtIDBodega.Text = VarsPCDAO.ObtieneValor(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString & ".IDBodega")
        VarsPCDAO = Nothing
    End Sub

    Private Sub InicializaForma()

        ObtieneValores()

        AplicaFiltro()
    End Sub

    Private Sub ValidaPermisos()
        Dim sSeguridad As New Seguridad_Class

        ' On a postback the cookie is removed before access is validated again.
        If Page.IsPostBack Then
            sSeguridad.EliminaCookie(Me.Page)
        End If

        If sSeguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), 1, 2, 31, 5) = False Then
            ' Response.Redirect(String) ends the response, so the rest of the page does not run
            ' for a user who fails validation.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        sSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        ' lblUsuario is set only on first load. Postbacks rely on the label keeping its text,
        ' because it is part of every save and restore key.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            InicializaForma()
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        AplicaFiltro(e.SortExpression)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index has to be set before rebinding, since refreshGrid binds whatever
        ' CurrentPageIndex holds.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex
        ' This goes through refreshGrid() without an argument, so changing page keeps the last
        ' column sort.
        AplicaFiltro()
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                ' The footer is bound after the item rows, so Items.Count is already final here.
                ' With paging on, it counts only the rows on the current page.
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        '------------------------------------------------------------------------
        'Escribimos los valores de la busqueda
        '------------------------------------------------------------------------
        If Common_Class.EscribeBusqueda(Me.lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, Me.ddlBusqueda.SelectedValue, Me.txtBusqueda.Text) Then
            ' The grid is refreshed only if the search settings were written successfully.
            AplicaFiltro()
        End If
    End Sub

    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Changing AllowPaging has no visible effect until the grid is rebound, which is why
        ' AplicaFiltro runs afterwards.
        If Me.chkPaginacion.Checked = False Then
            '------------------------------------------------------------------------
            'Quitamos la paginacion
            '------------------------------------------------------------------------
            Me.DGDatos.AllowPaging = False
        Else
            '------------------------------------------------------------------------
            'Ponemos la paginacion
            '------------------------------------------------------------------------
            Me.DGDatos.AllowPaging = True
        End If
        AplicaFiltro()
    End Sub

End Class
