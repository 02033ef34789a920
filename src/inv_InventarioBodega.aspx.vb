' Shows available warehouse inventory for the company stored in the session, narrowed by optional
' warehouse, product, container type, quality state and internal lot filters. Page_Load checks
' access on every request and, on the first request only, fills in the user, time and company
' boxes. The filter button runs AplicaFiltro, which checks warehouse permission, fills in the
' display names for the entered codes, and then calls refreshGrid to query and bind the grid.
' While rows are bound, negative quantities in three columns are shown as zero, and the footer
' shows the row count.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class inv_InventarioBodega
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir1 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents cmdBodega As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdProducto As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreCompania As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreProducto As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoContenedor As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdTipoContenedor As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstadoCalidad As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdEstadoCalidad As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdLoteInterno As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtLoteInterno As System.Web.UI.WebControls.TextBox

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.  
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Metodos del Formulario Web "

    ''' <summary>
    ''' Builds a query object from the session company, the current user and each filter box that is
    ''' not empty, then binds the available-inventory result to the grid.
    ''' </summary>
    Private Sub refreshGrid()

        Dim o As New InventarioBodega_Class

        ' The grid is emptied before the query, so if the query fails no earlier results stay on
        ' screen.
        DGDatos.DataSource = Nothing
        DGDatos.DataBind()

        o.IDCompania = CLng(Session("Cia"))
        o.IDUsuario = User.Identity.Name

        'Filtro específico
        If Trim(txtIDBodega.Text) <> Nothing Then
            ' Unlike the other filters, this one is trimmed before the empty test, so a box
            ' holding only spaces adds no warehouse filter.
            o.IDBodega = CLng(txtIDBodega.Text)
        End If

        ' In VB, comparing a string with Nothing is the same as comparing it with "", so the
        ' filter is applied whenever the box has any text.
        If txtIDProducto.Text <> Nothing Then
            o.IDProducto = Trim(txtIDProducto.Text)
        End If

        If txtIDTipoContenedor.Text <> Nothing Then
            o.IDTipoContenedor = CInt(txtIDTipoContenedor.Text)
        End If

        If txtIDEstadoCalidad.Text <> Nothing Then
            ' Quality state codes are trimmed and upper-cased before use, so " ab " is sent as
            ' "AB".
            o.IDEstadoCalidad = txtIDEstadoCalidad.Text.Trim.ToUpper
        End If

        If txtLoteInterno.Text <> Nothing Then
            o.LoteInterno = Trim(txtLoteInterno.Text)
        End If

        'Encontramos datos
        DGDatos.DataSource = o.Selecciona(InventarioBodega_Class.TipoConsulta.InventarioBodegaDisponible)

        ' The grid is bound only when the query reports no error; otherwise it stays cleared and
        ' the error text is shown.
        If Not o.Err Then
            DGDatos.DataBind()
        Else
            Common_Class.DisplayError(Me, o.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString

        o = Nothing

    End Sub

    ''' <summary>
    ''' Changes only the displayed text: a cell showing "-2.5" is replaced by "0", and cells that
    ''' are already zero or positive are left as they are.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)

        ' The DataGrid renders an empty or null value as "&nbsp;", which CDbl cannot convert, so
        ' that text is skipped. Columns 11 to 13 depend on the column order declared in the grid.
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells(11).Text) < 0 Then
                e.Item.Cells(11).Text = 0
            End If
        End If

        If e.Item.Cells(12).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells(12).Text) < 0 Then
                e.Item.Cells(12).Text = 0
            End If
        End If

        If e.Item.Cells(13).Text <> "&nbsp;" Then
            If CDbl(e.Item.Cells(13).Text) < 0 Then
                e.Item.Cells(13).Text = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Warehouse permission is checked first; the name lookups run in any case, and the grid is
    ''' refreshed only when the permission check returned no error text.
    ''' </summary>
    Private Sub AplicaFiltro()

        Dim strAllError As String

        If Trim(txtIDBodega.Text) <> Nothing Then

            ' A result of Nothing or an empty string means access is allowed; any other text is
            ' shown as the error message.
            strAllError = ValidaPermisoBodega(CLng(txtIDBodega.Text), Session("Cia"), User.Identity.Name)

            If strAllError = Nothing Then
                txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
            End If

        Else
            ' With no warehouse entered there is no permission check, so the grid is refreshed
            ' with the other filters alone.
            strAllError = Nothing
            txtNombreBodega.Text = Nothing
        End If

        If txtIDProducto.Text <> Nothing Then
            ' The company code comes from the box filled on the first load, not straight from the
            ' session.
            txtNombreProducto.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), Trim(txtIDProducto.Text))
        Else
            txtNombreProducto.Text = Nothing
        End If

        If txtIDTipoContenedor.Text <> Nothing Then
            txtNombreTipoContenedor.Text = EntidadABC_Class.readIndex(CInt(txtIDTipoContenedor.Text), EntidadABC_Class.Entidad.TipoContenedor)
        Else
            txtNombreTipoContenedor.Text = Nothing
        End If

        If txtIDEstadoCalidad.Text <> Nothing Then
            txtNombreEstadoCalidad.Text = EntidadABCStr_Class.readIndex(txtIDEstadoCalidad.Text.Trim, EntidadABCStr_Class.Entidad.EstadoCalidad)
        Else
            txtNombreEstadoCalidad.Text = Nothing
        End If

        ' When access is denied, the grid is cleared so that results from an earlier filter are
        ' not left on screen.
        If strAllError = Nothing Then
            refreshGrid()
        Else
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            Common_Class.DisplayError(Me, strAllError, False)
        End If

    End Sub

#End Region

#Region " Metodos Generales "

    ''' <summary>
    ''' Runs on every request; if Valida fails, the user is redirected to the invalid-access page
    ''' and the rest of the page does not run.
    ''' </summary>
    Private Sub ValidaPermisos()

        Dim o As New Seguridad_Class

        If Page.IsPostBack Then
            ' The cookie is removed only on postbacks, before the access check runs.
            o.EliminaCookie(Page)
        End If

        If Not (o.Valida(User.Identity.Name, Session("Rol"), 1, 4, 14)) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        o = Nothing

    End Sub

#End Region

#Region " Eventos del Formulario Web "

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Introducir aquí el código de usuario para inicializar la página

        ValidaPermisos()

        ' These boxes and labels keep their values across postbacks, so they are filled in only on
        ' the first request.
        If Not Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            lblTimeStamp.Text = Now.ToString

            txtIDCompania.Text = Session("Cia")
            txtNombreCompania.Text = Session("CiaDesc")

        End If

    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Data rows go through CeldaGrid; the footer shows a label in cell 0 and the row count in cell
    ''' 1.
    ''' </summary>
    Private Sub dgDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound

        Select Case e.Item.ItemType

            Case ListItemType.Item, ListItemType.AlternatingItem

                CeldaGrid(e)

            Case ListItemType.Footer

                e.Item.Cells(0).Text = "Registros:"
                ' The footer is bound after all data rows, so Items already holds every data row
                ' the grid has rendered.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString

        End Select

    End Sub

#End Region

End Class
