''' <summary>
''' Lists the process–submodule records for the system, module and submodule named in the query
''' string, in a DataGrid that can be sorted, filtered and paged. Page_Load checks permissions on
''' every request; only the first request fills the search dropdown, loads the IDs and names into
''' the header text boxes and binds the grid. The parameterless refreshGrid rebinds using the sort
''' kept in ViewState and the current search text. The overload that takes a column name flips
''' between ascending and descending, saves the result in ViewState and rebinds. Both read the IDs
''' from the header text boxes, so InicializaForma must have filled them before any rebind.
''' </summary>
Public Class ProcesoSubmodulo
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Sorts by system, module and submodule ascending until a header click has stored a sort in
    ''' ViewState; after that the stored field and direction win. lblSort gets the default string
    ''' only while nothing is stored.
    ''' </summary>
    Private Sub refreshGrid()
        Dim pProcesoSubModulo As New ProcesoSubModulo_Class

        pProcesoSubModulo.CampoOrdena = "PSM.IDSistema, PSM.IDModulo, PSM.IDSubmodulo"
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = pProcesoSubModulo.CampoOrdena
        pProcesoSubModulo.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            pProcesoSubModulo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            pProcesoSubModulo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        pProcesoSubModulo.IDSistema = txtIDSistema.Text
        pProcesoSubModulo.IDModulo = txtIDModulo.Text
        pProcesoSubModulo.IDSubModulo = txtIDSubmodulo.Text

        Dim DataSet As DataSet
        ' In VB a string compared with Nothing is compared with the empty string, so blank or
        ' whitespace-only search text takes the unfiltered branch.
        If Trim(txtBusqueda.Text) = Nothing Then
            DataSet = pProcesoSubModulo.SeleccionaBuscaGeneral()
        Else
            ' The search field is chosen by the dropdown's position, so the items that
            ' ComboBusqueda loaded must stay in the order ComboSeleccion expects.
            pProcesoSubModulo.CampoBusca = pProcesoSubModulo.ComboSeleccion(ddlBusqueda.SelectedIndex)
            pProcesoSubModulo.ValorBusca = Trim(txtBusqueda.Text)
            DataSet = pProcesoSubModulo.SeleccionaBuscaGeneral(True) 'Con pagina
        End If

        If pProcesoSubModulo.Err Then
            DisplayError(Me, pProcesoSubModulo.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = DataSet
            ' If binding fails, for example because the kept page index lies past the last page of
            ' a smaller result, the grid goes back to the first page and binds again; a second
            ' failure is not caught.
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            End Try
        End If
        pProcesoSubModulo = Nothing
    End Sub
    ''' <summary>
    ''' Maps the grid's sort expression to a qualified column, e.g. "IDProcesoSubmodulo" becomes
    ''' "PSM.IDSubmodulo"; any expression it does not know is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim pProcesoSubModulo As New ProcesoSubModulo_Class
        Dim DataSet As DataSet

        Select Case _CampoOrdena
            Case "IDProceso"
                pProcesoSubModulo.CampoOrdena = "PSM.IDProceso"
            Case "IDSistema"
                pProcesoSubModulo.CampoOrdena = "PSM.IDSistema"
            Case "IDModulo"
                pProcesoSubModulo.CampoOrdena = "PSM.IDModulo"
            Case "IDProcesoSubmodulo"
                pProcesoSubModulo.CampoOrdena = "PSM.IDSubmodulo"
            Case "IDEstadoSeguridad"
                pProcesoSubModulo.CampoOrdena = "PSM.IDEstadoSeguridad"
            Case Else
                pProcesoSubModulo.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression of the last ascending sort. Clicking "IDModulo" sorts
        ' ASC and stores it; a second click matches, sorts DESC and clears the label; a third
        ' click sorts ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            pProcesoSubModulo.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            pProcesoSubModulo.TipoOrdena = "ASC"
        End If
        ' Kept so that later parameterless rebinds (paging, filter, page-size toggle) keep this
        ' sort.
        ViewState("CampoOrdena") = pProcesoSubModulo.CampoOrdena
        ViewState("TipoOrdena") = pProcesoSubModulo.TipoOrdena
        pProcesoSubModulo.IDSistema = txtIDSistema.Text
        pProcesoSubModulo.IDModulo = txtIDModulo.Text
        pProcesoSubModulo.IDSubModulo = txtIDSubmodulo.Text
        DataSet = pProcesoSubModulo.SeleccionaBuscaGeneral(True)
        If pProcesoSubModulo.Err Then
            DisplayError(Me, pProcesoSubModulo.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = DataSet
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch ex As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            End Try
        End If

        pProcesoSubModulo = Nothing
    End Sub
    ''' <summary>
    ''' Each ID is passed through CInt, so a parameter that is not numeric makes the conversion
    ''' throw.
    ''' </summary>
    Private Sub InicializaForma()
        'Nombre Sistema, Modulo y Submodulo
        Me.txtIDSistema.Text = CInt(Me.Page.Request.QueryString.Get("IDSistema"))
        Me.txtNombreSistema.Text = EntidadABC_Class.readIndex(CInt(Me.txtIDSistema.Text), EntidadABC_Class.Entidad.Sistema)
        Me.txtIDModulo.Text = CInt(Me.Page.Request.QueryString.Get("IDModulo"))
        Me.txtNombreModulo.Text = Modulo_Class.readIndex(CInt(Me.txtIDSistema.Text), CInt(Me.txtIDModulo.Text))
        Me.txtIDSubmodulo.Text = CInt(Me.Page.Request.QueryString.Get("IDSubmodulo"))
        Me.txtNombreSubmodulo.Text = SubModulo_Class.readIndex(CInt(Me.txtIDSistema.Text), CInt(Me.txtIDModulo.Text), CInt(Me.txtIDSubmodulo.Text))

        ' A return URL that fails EsUrlLocal becomes empty, which leaves txtUrl as just the query
        ' string, relative to the current page.
        Dim urlRegreso As String = Me.Page.Request.QueryString.Get("Url").Trim
        If Not EsUrlLocal(urlRegreso) Then
            urlRegreso = String.Empty
        End If

        ' Rebuilds the return link with the child, parent and root IDs converted to integers, e.g.
        ' "/Cat/arbol.aspx?IDSistemaHijo=3&IDModuloHijo=1&...".
        Me.txtUrl.Text = urlRegreso & "?IDSistemaHijo=" & CInt(Me.Page.Request.QueryString.Get("IDSistemaHijo")) & _
                            "&IDModuloHijo=" & CInt(Me.Page.Request.QueryString.Get("IDModuloHijo")) & _
                            "&IDSubmoduloHijo=" & CInt(Me.Page.Request.QueryString.Get("IDSubmoduloHijo")) & _
                            "&NodoRaiz=" & CInt(Me.Page.Request.QueryString.Get("NodoRaiz")) & _
                            "&IDSistemaPadre=" & CInt(Me.Page.Request.QueryString.Get("IDSistemaPadre")) & _
                            "&IDModuloPadre=" & CInt(Me.Page.Request.QueryString.Get("IDModuloPadre")) & _
                            "&IDSubmoduloPadre=" & CInt(Me.Page.Request.QueryString.Get("IDSubmoduloPadre"))
    End Sub
    Private Shared Function EsUrlLocal(ByVal url As String) As Boolean
        For Each c As Char In url
            If Char.IsControl(c) Then Return False
        Next
        If url.StartsWith("/") OrElse url.StartsWith("\") Then
            Return url.Length = 1 OrElse (url(1) <> "/"c AndAlso url(1) <> "\"c)
        End If
        Dim fin As Integer = url.IndexOfAny(New Char() {"/"c, "\"c, "?"c, "#"c})
        Dim inicio As String = If(fin < 0, url, url.Substring(0, fin))
        Return inicio.IndexOf(":"c) < 0
    End Function
    Private Sub IniciaCamposGrid()
        Dim pProcesoSubModulo As New ProcesoSubModulo_Class

        ' The header fields are only initialised if loading the search dropdown succeeded.
        pProcesoSubModulo.ComboBusqueda(Me.ddlBusqueda)
        If pProcesoSubModulo.Err Then
            DisplayError(Me, pProcesoSubModulo.ErrorStr, False)
        Else
            InicializaForma()
        End If
        pProcesoSubModulo = Nothing
    End Sub
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class

        ' On postbacks the security cookie is removed before validation runs.
        If Me.Page.IsPostBack = True Then
            seguridad.EliminaCookie(Me.Page)
        End If

        If seguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), TipoSeguridad.Formas, Aplicacion.Catalogos, Pantalla.c_ProcesoSubmodulo) = False Then
            ' Response.Redirect ends the response here, so the page does not load for a user
            ' without access.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        seguridad = Nothing
    End Sub
    ''' <summary>
    ''' Permissions are checked first on every request; postbacks rebind only through the event
    ''' handlers below.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Me.Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index must be set before rebinding, or DataBind shows the old page.
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Blank search text turns paging on; any search text turns it off.
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If

    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' Both branches rebind, so the grid is rebuilt at once under the new paging setting.
        If Me.chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
            refreshGrid()
        Else
            DGDatos.AllowPaging = True
            refreshGrid()
        End If
    End Sub
End Class
