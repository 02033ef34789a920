' Shows the detail lines of outbound documents in a sortable, optionally paged grid. Which lines
' appear depends on the Tipo query value and, for Tipo 0, on the option list. On first load the
' page checks permissions, restores the paging setting and reads the warehouse, company, origin
' and destination values saved for the user under the calling form's name. It then fills in their
' names and binds the grid. Every later rebind (sort, page change, paging toggle, option change)
' goes through refreshGrid, which gives Grid a DetalleSalida_Class carrying a sort column and
' direction kept in ViewState.
Option Strict On
Option Explicit On

Imports Win
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Public Class mon_MonitoreoDocSalEnProcesoDetSal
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

#Region "Enumeraciones"

    ''' <summary>
    ''' Values of rblOpcion, read only when Tipo is 0; each one picks a detail query in Grid.
    ''' </summary>
    Private Enum Opcion
        TodosDetalles = 1
        DetallesAsignados = 2
        DetallesFaltantesAsignacion = 3
        DetallesCancelados = 4
    End Enum

    ''' <summary>
    ''' Values the Tipo query string carries; Grid compares txtTipo against them, and 0 leaves the
    ''' choice to rblOpcion.
    ''' </summary>
    Public Enum TipoConsulta
        TotalDoctos = 0
        DoctosAsignados = 1
        DoctosFalAsignacion = 2
        DoctosProcesoNoEmb = 3
        DoctosProcesoEmb = 4
        DoctosFacturados = 5
    End Enum

#End Region


    ''' <summary>
    ''' Runs the query chosen by Tipo and binds the result to DGDatos, using the sort already set on
    ''' the object by a refreshGrid overload.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleSalida As DetalleSalida_Class)

        Dim dts As DataSet

        _DetalleSalida.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim

        ' Tipo 1 to 5 map straight to the query of the same name; for any other value besides 0,
        ' no query runs and dts stays Nothing.
        Select Case CInt(txtTipo.Text)
            Case 0
                ' Only Tipo 0 turns the option list on, so for other Tipo values it stays as the
                ' markup leaves it.
                rblOpcion.Enabled = True
                Select Case CInt(rblOpcion.SelectedValue)
                    Case Opcion.TodosDetalles
                        dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumento)
                    Case Opcion.DetallesAsignados
                        dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosAsignados)
                    Case Opcion.DetallesFaltantesAsignacion
                        dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosFalAsignacion)
                    Case Opcion.DetallesCancelados
                        dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetallesDeUnDocumentoCancelados)
                End Select
            Case TipoConsulta.DoctosAsignados
                dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosAsignados)
            Case TipoConsulta.DoctosFalAsignacion
                dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosFalAsignacion)
            Case TipoConsulta.DoctosProcesoNoEmb
                dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosProcesoNoEmb)
            Case TipoConsulta.DoctosProcesoEmb
                dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosProcesoEmb)
            Case TipoConsulta.DoctosFacturados
                dts = _DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DoctosFacturados)

        End Select


        If _DetalleSalida.Err Then
            Common_Class.DisplayError(Me, _DetalleSalida.ErrorStr, False)
        Else
            DGDatos.DataSource = dts
            ' A DataGrid throws when CurrentPageIndex is past the last page of the new data, for
            ' example after a filter shrinks the rows, so the catch falls back to the first page
            ' and binds again.
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The paging setting is saved only when rows were bound; an empty result is
                ' rebound with no source so the grid shows nothing.
                If DGDatos.Items.Count > 0 Then
                    Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Rebinds with the sort stored in ViewState, or with document, detail and subdetail ascending
    ''' when no header has been clicked yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _DetalleSalida As New DetalleSalida_Class

        _DetalleSalida.CampoOrdena = "DetS.IDDocumentoSalida, DetS.IDDetalleSalida, DetS.IDSubdetalleSalida"
        ' On the first bind lblSort takes the default expression, so a header click on that exact
        ' expression would count as a repeat and sort it descending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = _DetalleSalida.CampoOrdena
        _DetalleSalida.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            _DetalleSalida.CampoOrdena = CStr(ViewState("CampoOrdena"))
            _DetalleSalida.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If

        Grid(_DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Called from a header click: maps the grid's sort expression to a table-qualified column,
    ''' toggles the direction and stores both in ViewState for later rebinds.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim _DetalleSalida As New DetalleSalida_Class

        Select Case _CampoOrdena
            Case "IDProducto"
                _DetalleSalida.CampoOrdena = "DetS.IDProducto"
            Case "IDProcedencia"
                _DetalleSalida.CampoOrdena = "DetS.IDProcedencia"
            Case "IDEmbarque"
                _DetalleSalida.CampoOrdena = "DetS.IDEmbarque"
            Case "IDDetalleEmbarque"
                _DetalleSalida.CampoOrdena = "DetS.IDDetalleEmbarque"
            Case "IDEstadoEmbarque"
                _DetalleSalida.CampoOrdena = "DetS.IDEstadoEmbarque"
            ' Any other expression is passed through unchanged as the sort column.
            Case Else
                _DetalleSalida.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the raw expression last sorted ascending. Clicking IDProducto gives ASC
        ' and lblSort = "IDProducto"; clicking it again gives DESC and clears lblSort, so a third
        ' click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            _DetalleSalida.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            _DetalleSalida.TipoOrdena = "ASC"
        End If
        ' ViewState keeps the mapped column, such as "DetS.IDProducto", not the raw header
        ' expression kept in lblSort.
        ViewState("CampoOrdena") = _DetalleSalida.CampoOrdena
        ViewState("TipoOrdena") = _DetalleSalida.TipoOrdena

        Grid(_DetalleSalida)

        _DetalleSalida = Nothing

    End Sub

    ''' <summary>
    ''' Loads the outbound document named by txtIDDocumentoSalida and shows its reference document,
    ''' or shows the error the class reports.
    ''' </summary>
    Private Sub DocumentoSalida()
        Dim _DocumentoSalida As New DocumentoSalida_Class

        _DocumentoSalida.IDDocumentoSalida = txtIDDocumentoSalida.Text.Trim
        _DocumentoSalida.SeleccionaProceso()
        If _DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, _DocumentoSalida.ErrorStr, False)
        Else
            txtDocumentoReferencia.Text = _DocumentoSalida.DocumentoReferencia
        End If

        _DocumentoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Reads the per-user saved values whose keys are the NombreForma query value plus a field
    ''' suffix, copies the query string into hidden text boxes and builds txtUrl back to the
    ''' document list with the same Tipo, UrlOrigen and NombreForma.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim _VariablesPC As New VariablesPC_Class

        txtIDBodega.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDBodega")
        txtIDCompania.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDCompania")
        txtIDOrigen.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDOrigen")
        txtIDDestino.Text = _VariablesPC.ObtieneValor(lblUsuario.Text, Me.Page.Request.QueryString.Get("NombreForma") & ".IDDestino")
        txtIDDocumentoSalida.Text = Me.Page.Request.QueryString.Get("IDDocumentoSalida")
        txtUrlOrigen.Text = Me.Page.Request.QueryString.Get("UrlOrigen")
        txtTipo.Text = Me.Page.Request.QueryString.Get("Tipo")
        txtNombreForma.Text = Me.Page.Request.QueryString.Get("NombreForma")
        '*********************************************
        txtUrl.Text = "/LORSANIX/Monitoreo/mon_MonitoreoDocSalEnProcesoDocSal.aspx?Tipo=" & CStr(Me.Page.Request.QueryString.Get("Tipo")) & "&UrlOrigen=" & txtUrlOrigen.Text & "&NombreForma=" & txtNombreForma.Text
        '*********************************************

        _VariablesPC = Nothing

    End Sub

    ''' <summary>
    ''' Sets chkPaginacion from the stored paging setting for this user and page, then turns grid
    ''' paging on or off to match.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)

        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' ObtieneValores must run before the name lookups, because they read the IDs it writes into
    ''' the text boxes.
    ''' </summary>
    Private Sub Inicializa()
        InicializaPaginacion()
        ObtieneValores()
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        ' The document, origin and destination lookups run only when their IDs are not empty.
        If txtIDDocumentoSalida.Text <> Nothing Then
            DocumentoSalida()
        End If
        If txtIDOrigen.Text <> Nothing Then
            txtNombreOrigen.Text = Origen_Class.readIndex(txtIDOrigen.Text.Trim)
        End If
        If txtIDDestino.Text <> Nothing Then
            txtNombreDestino.Text = Destino_Class.readIndex(txtIDDestino.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, before any data is loaded.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seguridad As New Seguridad_Class

        '*********************************************************************
        'Eliminamos la cookie de paginacion
        '*********************************************************************
        If Page.IsPostBack Then
            _Seguridad.EliminaCookie(Page)
        End If

        ' A user who fails the role check is sent to the invalid-access page, and the response
        ' ends there.
        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 4, 47) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        _Seguridad = Nothing

    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load

        ValidaPermisos()

        ' Setup and the first bind happen only on the initial request; postbacks rebind through
        ' the control event handlers.
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            Inicializa()

            refreshGrid()
        End If

    End Sub

    Private Sub DGDatos_SortCommand1(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression.ToString)
    End Sub

    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged

        ' refreshGrid() keeps the last column sort, so a header sort chosen earlier is kept when
        ' the page changes.
        DGDatos.CurrentPageIndex = e.NewPageIndex

        refreshGrid()

    End Sub

    ''' <summary>
    ''' Writes the row count into the first two footer cells.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                ' The footer is bound after the data rows, so this is the number of rows on the
                ' current page, not the total when paging is on.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Changing the paging setting rebinds with the last column sort.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If

        refreshGrid()
    End Sub

    ''' <summary>
    ''' With Tipo 0, picking another option reruns Grid with the matching detail query and keeps the
    ''' current sort.
    ''' </summary>
    Private Sub rblOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblOpcion.SelectedIndexChanged
        refreshGrid()
    End Sub
End Class
