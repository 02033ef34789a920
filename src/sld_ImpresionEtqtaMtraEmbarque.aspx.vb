' Shows a paged, sortable grid of shipment detail rows from the consolidated query of
' DetalleEmbarque_Class, filtered by company, warehouse, dock and shipment. Every request first
' passes the permission check in Page_Load. On first load, Inicializa fills the filters from the
' query string and session. The filter button, paging changes and the paging checkbox call the
' parameterless refreshGrid, which reuses the sort stored in ViewState. Header clicks call the
' overload, which chooses and stores a new sort. Both paths end in Grid, which runs the query and
' binds it, with the text boxes, lblSort and ViewState acting as shared state between postbacks.
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.Mobile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.MobileControls
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.HttpServerUtility
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser

Public Class sld_ImpresionEtqtaMtraEmbarque
    Inherits System.Web.UI.Page



#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms de ASP.NET.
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
    ''' The caller supplies only the sort fields; this method adds the filters from the text boxes,
    ''' runs the query and binds the result. As a side effect it also refreshes the displayed
    ''' warehouse and dock names.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleEmbarque As DetalleEmbarque_Class)
        Dim ds As DataSet

        ' A blank warehouse is taken as 0, which no shipment has, so the grid comes back empty.
        _DetalleEmbarque.IDBodega = CLng(SSi(txtIDBodega.Text, Nothing, txtIDBodega.Text))
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(SSi(txtIDBodega.Text, Nothing, txtIDBodega.Text)))

        ' The company comes from the session value copied into txtIDCompania on first load.
        _DetalleEmbarque.IDCompania = CLng(txtIDCompania.Text)
        ' The dock filter is set only when a dock was entered; otherwise the property keeps its
        ' default and the dock name is cleared.
        If txtIDAnden.Text <> Nothing Then
            _DetalleEmbarque.IDAnden = CInt(txtIDAnden.Text)
            txtNombreAnden.Text = Anden_Class.readIndex(CLng(SSi(txtIDBodega.Text, Nothing, txtIDBodega.Text)), CInt(txtIDAnden.Text))
        Else
            txtNombreAnden.Text = Nothing
        End If
        If txtIDEmbarque.Text <> Nothing Then
            _DetalleEmbarque.IDEmbarque = Trim(txtIDEmbarque.Text)
        End If
        ds = _DetalleEmbarque.Selecciona(DetalleEmbarque_Class.TipoConsulta.EmbarquesPorSurtirConsolidado)

        ' On a query error the grid is not rebound, so it keeps whatever it showed before, and the
        ' error text is displayed.
        If _DetalleEmbarque.Err = True Then
            DisplayError(Me, _DetalleEmbarque.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.chkPaginacion.Enabled = True
                Me.DGDatos.DataBind()

                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch exc As Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
                RevisaTamanoGrid(Me.chkPaginacion, TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' This runs after either bind path. The paging preference is saved only when rows
                ' are shown; otherwise the grid is unbound so it shows nothing.
                If Me.DGDatos.Items.Count > 0 Then
                    EscribePaginacion(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    Me.DGDatos.DataSource = Nothing
                    Me.DGDatos.DataBind()
                End If
            End Try
        End If

        _DetalleEmbarque = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub refreshGrid()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        ' This default multi-column order never equals a column sort expression, so the first
        ' header click after a refresh always sorts ascending while no column sort was chosen.
        _DetalleEmbarque.CampoOrdena = "DE.IDBodega, DE.IDAnden, DE.IDEmbarque, DE.IDDetalleEmbarque"
        ' lblSort shows the default order only while no header sort is stored, which keeps it from
        ' matching a real sort expression.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = _DetalleEmbarque.CampoOrdena
        _DetalleEmbarque.TipoOrdena = "ASC"
        ' A sort chosen by an earlier header click replaces the default, so paging, filtering and
        ' toggling paging keep that order.
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleEmbarque.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleEmbarque.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        _DetalleEmbarque.IDBodega = CLng(SSi(Me.txtIDBodega.Text, Nothing, Me.txtIDBodega.Text))

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing
        Dim ds As DataSet
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Called for header clicks with the column's sort expression.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim ds As DataSet
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        ' Known expressions get the DE table prefix; any other expression is passed to the query
        ' unchanged.
        Select Case _CampoOrdena
            Case "IDAnden"
                _DetalleEmbarque.CampoOrdena = "DE.IDAnden"
            Case "IDEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEmbarque"
            Case "IDEstadoEmbarque"
                _DetalleEmbarque.CampoOrdena = "DE.IDEstadoEmbarque"
            Case "Observacion"
                _DetalleEmbarque.CampoOrdena = "DE.Observacion"
            Case Else
                _DetalleEmbarque.CampoOrdena = _CampoOrdena
        End Select
        ' lblSort holds the raw expression of the last ascending sort. For example, the first
        ' click on IDAnden gives ASC and stores IDAnden, a second click gives DESC and clears
        ' lblSort, and a third click gives ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            _DetalleEmbarque.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            _DetalleEmbarque.TipoOrdena = "ASC"
        End If
        ' The mapped column and direction are stored so the parameterless refreshGrid can reapply
        ' them on later postbacks.
        ViewState("CampoOrdena") = _DetalleEmbarque.CampoOrdena
        ViewState("TipoOrdena") = _DetalleEmbarque.TipoOrdena

        Grid(_DetalleEmbarque)

        _DetalleEmbarque = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Filters come from the query string and the company from the session. The grid loads only if
    ''' at least one of warehouse, dock or shipment was given, so a bare visit shows an empty page.
    ''' </summary>
    Private Sub Inicializa()

        Me.txtIDBodega.Text = Me.Page.Request.QueryString.Get("IDBodega")
        If txtIDBodega.Text <> Nothing Then
            txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        End If
        Me.txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        Me.txtIDAnden.Text = Me.Page.Request.QueryString.Get("IDAnden")
        If txtIDAnden.Text <> Nothing Then
            txtNombreAnden.Text = Anden_Class.readIndex(CLng(SSi(txtIDBodega.Text, Nothing, txtIDBodega.Text)), CInt(txtIDAnden.Text))
        Else
            txtNombreAnden.Text = Nothing
        End If
        Me.txtIDEmbarque.Text = Me.Page.Request.QueryString.Get("IDEmbarque")

        If txtIDBodega.Text <> Nothing Or txtIDAnden.Text <> Nothing Or txtIDEmbarque.Text <> Nothing Then
            refreshGrid()
        End If
    End Sub
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        ' On postbacks the cookie is removed before validation runs.
        If Me.Page.IsPostBack = True Then
            _Seguridad.EliminaCookie(Page)
        End If
        ' A failed check redirects away, which ends the request before any grid work is done.
        If _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Nomade.NBase.Enumeraciones.Aplicacion.Web, 2, 62) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        _Seguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()

        If Me.Page.IsPostBack = False Then
            ' The user name kept in lblUsuario is later passed to EscribePaginacion when paging
            ' preferences are saved.
            Me.lblUsuario.Text = User.Identity.Name

            Inicializa()
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
    Private Sub dgDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub
    Private Sub dgDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        ' The new page index is set before refreshing so that the bind shows that page; Grid falls
        ' back to the first page if the index no longer exists.
        Me.DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()
    End Sub
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        ' This only switches paging on the grid; refreshGrid then rebinds so the change takes
        ' effect.
        If chkPaginacion.Checked = False Then
            Me.DGDatos.AllowPaging = False
        Else
            Me.DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

End Class
