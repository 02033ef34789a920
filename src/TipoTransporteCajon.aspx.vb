' Lists the caja records for the transport type taken from Session("Cia") in a DataGrid that
' supports column sorting, a single search filter and optional paging. Page_Load checks
' permissions on every request. On the first request it restores the saved search and paging
' settings and binds the grid. Sort clicks go through the refreshGrid overload that takes a column
' name. That overload saves the resolved column and direction in ViewState. Paging, filtering and
' the paging checkbox call the parameterless refreshGrid, which reads that ViewState back, so
' every rebind keeps the last sort.
Imports System.Data.SqlTypes
Imports System.Web.UI.WebControls
Partial Public Class TipoTransporteCajon
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'Declaración de marcador de posición requerida por el Diseñador de Web Forms.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    Private Sub refreshGrid()
        Dim lcTipoTransporteCajon As New TipoTransporteCajon_Class

        ' Con la función para traer todos los registros
        lcTipoTransporteCajon.CampoOrdena = "TC.IDTipoTransporte, TC.IDBodega, TC.IDAreaCajon, TC.IDPasilloCajon, TC.IDLadoCajon, TC.IDCajon"
        ' lblSort gets the full default list, which never equals a single column's sort
        ' expression, so the first click on any column sorts ascending. Paging, filtering and the
        ' paging checkbox all call this overload, so they keep the last column sort.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = lcTipoTransporteCajon.CampoOrdena
        ' The default sort is ascending on the full key list; saved ViewState values replace both
        ' column and direction when present.
        lcTipoTransporteCajon.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            lcTipoTransporteCajon.CampoOrdena = CStr(ViewState("CampoOrdena"))
            lcTipoTransporteCajon.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        lcTipoTransporteCajon.IDTipoTransporte = CLng(Session("Cia"))

        Dim ds As DataSet

        ' Trimming and comparing with Nothing treats an empty or whitespace-only box as no filter,
        ' so every record is loaded.
        If Trim(txtBusqueda.Text) = Nothing Then
            ds = lcTipoTransporteCajon.Selecciona
        Else
            ' Con la función que toma en cuenta los campos para búsqueda
            lcTipoTransporteCajon.CampoBusca = lcTipoTransporteCajon.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lcTipoTransporteCajon.ValorBusca = Trim(txtBusqueda.Text)
            ds = lcTipoTransporteCajon.SeleccionaBusca
        End If

        ' Binding happens only when the data class reports no error; otherwise the error is shown
        ' and the grid keeps its previous contents.
        If lcTipoTransporteCajon.Err Then
            Common_Class.DisplayError(Me, lcTipoTransporteCajon.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            ' The bare Catch covers any DataBind failure, such as a saved page index past the last
            ' page after the filter shrinks the result, by rebinding from page 0.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                ' Finally runs even if the retry in Catch throws. With rows present, the current
                ' paging choice is saved for this user and page; with none, the grid is bound to
                ' Nothing so it renders empty.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        lcTipoTransporteCajon = Nothing
    End Sub
    ''' <summary>
    ''' Known column names are mapped to TC-qualified columns with a leading space; any other sort
    ''' expression is passed through unchanged.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim lcTipoTransporteCajon As New TipoTransporteCajon_Class

        ' Con la función para traer todos los registros
        Select Case _CampoOrdena
            Case "IDTipoTransporte"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDTipoTransporte"
            Case "IDBodega"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDBodega"
            Case "IDAreaCajon"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDAreaCajon"
            Case "IDPasilloCajon"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDPasilloCajon"
            Case "IDLadoCajon"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDLadoCajon"
            Case "IDCajon"
                lcTipoTransporteCajon.CampoOrdena = " TC.IDCajon"
            Case Else
                lcTipoTransporteCajon.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last column clicked, so clicks alternate direction. Example: the first
        ' click on IDBodega differs from lblSort and gives ASC with lblSort = "IDBodega". A second
        ' click matches and gives DESC with lblSort cleared. A third click gives ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            lcTipoTransporteCajon.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            lcTipoTransporteCajon.TipoOrdena = "ASC"
        End If
        ' The mapped column (for example " TC.IDBodega") is stored, not the raw expression,
        ' because the parameterless overload assigns it directly to CampoOrdena.
        ViewState("CampoOrdena") = lcTipoTransporteCajon.CampoOrdena
        ViewState("TipoOrdena") = lcTipoTransporteCajon.TipoOrdena

        lcTipoTransporteCajon.IDTipoTransporte = CLng(Session("Cia"))

        Dim ds As DataSet

        If Trim(txtBusqueda.Text) = Nothing Then
            ds = lcTipoTransporteCajon.Selecciona
        Else
            ' Con la función que toma en cuenta los campos para búsqueda
            lcTipoTransporteCajon.CampoBusca = lcTipoTransporteCajon.ComboSeleccion(ddlBusqueda.SelectedIndex)
            lcTipoTransporteCajon.ValorBusca = Trim(txtBusqueda.Text)
            ds = lcTipoTransporteCajon.SeleccionaBusca
        End If

        If lcTipoTransporteCajon.Err Then
            Common_Class.DisplayError(Me, lcTipoTransporteCajon.ErrorStr, False)
        Else
            DGDatos.DataSource = ds
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Finally
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        lcTipoTransporteCajon = Nothing
    End Sub
    ''' <summary>
    ''' The stored paging preference sets the checkbox, and the checkbox then decides whether the
    ''' grid pages.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub
    Private Sub IniciaCamposGrid()
        ' The search combo must be filled before IniciaBusqueda, which restores the saved search
        ' field and text into it.
        Dim lcTipoTransportePasilloLado As New TipoTransporteCajon_Class

        ' Con la función que popula el combo de búsqueda
        lcTipoTransportePasilloLado.ComboBusqueda(ddlBusqueda)
        ' On a combo error, search and paging restoration are skipped, and refreshGrid later runs
        ' with the controls as they are.
        If lcTipoTransportePasilloLado.Err Then
            Common_Class.DisplayError(Me, lcTipoTransportePasilloLado.ErrorStr, False)
        Else
            Common_Class.IniciaBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If

        lcTipoTransportePasilloLado = Nothing
    End Sub
    ''' <summary>
    ''' Runs on every request, including postbacks, so access is checked again before any event
    ''' handler acts.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim lcSeguridad As New Seguridad_Class
        If Page.IsPostBack Then
            lcSeguridad.EliminaCookie(Me.Page)
        End If
        ' Proteccion de la página
        If Not lcSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TPermiso.SoloLectura, Common_Class.TMenu.Transportes, Common_Class.TPantalla.TipoTransporteCajon) Then
            ' Users without read-only access to this screen are sent away; Response.Redirect with
            ' only a URL also ends the current response.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            ' Habilita botones para redireccion de página
            cmdAlta.Visible = lcSeguridad.Valida(User.Identity.Name, Session("Rol"), Common_Class.TPermiso.SoloLectura, Common_Class.TMenu.Transportes, Common_Class.TPantalla.TipoTransporteCajon, Common_Class.TPermiso.Actualizacion)
        End If
        ' The create button appears only when the user also holds update permission.
        lcSeguridad = Nothing
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Revisa permisos de pagina
        ValidaPermisos()

        ' On postbacks the grid is not rebound here; the event handlers below call refreshGrid
        ' themselves.
        If Page.IsPostBack = False Then
            lblUsuario.Text = User.Identity.Name
            IniciaCamposGrid()
            ' Carga informacion inicial en el Grid
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        ' Permite usar el sort para reordenar la informacion
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        ' The grid is refreshed only when the search is saved successfully.
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' Permite movernos entre el paginado del Grid
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Turns paging off while search text is present and back on when the box is blank; it does not
    ''' rebind the grid.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Deshabilita la paginación del grid cuando hay criterios de búsqueda
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' AllowPaging follows the checkbox before the rebind, and refreshGrid then saves the new
        ' choice through EscribePaginacion.
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        ' Carga informacion inicial en el Grid
        refreshGrid()
    End Sub
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' Label de total de registros
        Select Case e.Item.ItemType
            ' The footer is built after the data rows, so Items.Count is the number of rows bound
            ' on the current page, not the total when paging is on.
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString()
        End Select
    End Sub
End Class
