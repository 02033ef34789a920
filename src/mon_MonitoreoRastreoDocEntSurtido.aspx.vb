' Shows one entry document, and optionally one of its detail lines, as read-only header fields
' plus three chained grids of fulfillment and set history. Permissions are checked on every
' request. Only the first request reads the document and detail IDs from the query string, fills
' the header text boxes and binds the grids. Binding cascades: refreshGrid fills DGDatos and, when
' that grid has columns, calls refreshGrid1, which in turn calls refreshGrid2, whose query depends
' on the rblTipo selection. Later postbacks for paging, the paging toggles and the selection
' rebind from their own grid downward, using the IDs held in the text boxes.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports LORSANIX.BaseDeDatos

Partial Public Class mon_MonitoreoRastreoDocEntSurtido
    Inherits System.Web.UI.Page
    'ENUMERACION CON EL TIPO DE BUSQUEDA/SELECCION
    Private Enum Tipo
        ''' <summary>
        ''' refreshGrid2 compares these values with rblTipo.SelectedValue, so the list's item values
        ''' must line up with them or no query runs.
        ''' </summary>
        SurteConjunto = 0
        SalidaConjunto = 1
        AjusteCero = 2
    End Enum

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region " Codigo generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración de marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Procedimientos"
    ''' <summary>
    ''' Fills the lowest grid of the cascade with the history query chosen by rblTipo, for the
    ''' current document and, when given, its detail line.
    ''' </summary>
    Private Sub refreshGrid2()
        Dim dsDatos As DataSet
        Dim objConjunto As New HistTransConjunto_Class
        objConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text


        If Val(txtIDDetalleIngreso.Text) > 0 Then
            objConjunto.IDDetalleIngreso = CInt(txtIDDetalleIngreso.Text)
        End If

        ' If the selected value matches no case, dsDatos stays Nothing and the grid is bound to no
        ' data.
        Select Case rblTipo.SelectedValue
            Case Tipo.SurteConjunto
                dsDatos = objConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.SurteConjunto)
            Case Tipo.SalidaConjunto
                dsDatos = objConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.SalidaConjunto)
            Case Tipo.AjusteCero
                dsDatos = objConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.AjustaACero)
        End Select

        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr, False)
        Else
            DGDatos2.DataSource = dsDatos
            ' Paging is re-enabled before every bind so that RevisaTamanoGrid can decide again
            ' from the new row count whether paging is warranted.
            Try
                chkPaginacion2.Enabled = True
                DGDatos2.DataBind()

                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos2)
            Catch
                ' A bind can fail when the kept page index lies past the last page of fewer rows,
                ' for example page 3 of data that now fits on one page. Resetting to page 0 and
                ' binding again recovers.
                DGDatos2.CurrentPageIndex = 0
                DGDatos2.DataBind()

                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion2, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos2)
            Finally
                ' When the grid ends up with no columns, it is bound to Nothing so that no stale
                ' content stays shown.
                If DGDatos2.Columns.Count <= 0 Then
                    DGDatos2.DataSource = Nothing
                    DGDatos2.DataBind()
                End If
            End Try
        End If

        ' DataBind has already built the grid's rows, so the DataSet can be released here.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Middle grid of the cascade: fulfillment history for the document or detail line. On success
    ''' it passes control down to refreshGrid2.
    ''' </summary>
    Private Sub refreshGrid1()
        Dim dsDatos As DataSet
        Dim objConjunto As New HistTransConjunto_Class


        objConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text

        If Val(txtIDDetalleIngreso.Text) > 0 Then
            objConjunto.IDDetalleIngreso = CInt(txtIDDetalleIngreso.Text)
        End If

        dsDatos = objConjunto.Selecciona(HistTransConjunto_Class.OpcionConsulta.SurtidoParaDetalleIngreso)

        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr, False)
        Else
            DGDatos1.DataSource = dsDatos
            Try
                chkPaginacion1.Enabled = True
                DGDatos1.DataBind()


                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos1)
            Catch
                DGDatos1.CurrentPageIndex = 0
                DGDatos1.DataBind()


                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion1, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos1)
            Finally
                ' Runs after both the normal and the recovery bind, so the lower grid is refreshed
                ' whenever this grid has columns. Otherwise this grid is cleared and the cascade
                ' stops.
                If DGDatos1.Columns.Count > 0 Then
                    refreshGrid2()
                Else
                    DGDatos1.DataSource = Nothing
                    DGDatos1.DataBind()
                End If
            End Try
        End If
        objConjunto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Top of the cascade: the set detail of the document, or of one line when a positive detail ID
    ''' is given. A successful bind refreshes both grids below it.
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim objConjunto As New Conjunto_Class


        objConjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text

        If Val(txtIDDetalleIngreso.Text) > 0 Then
            objConjunto.IDDetalleIngreso = CInt(txtIDDetalleIngreso.Text)
        End If

        ' If the query reports an error, the message is shown and neither lower grid is refreshed
        ' on this request.
        dsDatos = objConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaDetalleDocto)

        If objConjunto.Err Then
            Common_Class.DisplayError(Me, objConjunto.ErrorStr, False)
        Else
            DGDatos.DataSource = dsDatos
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()


                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Catch
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()


                'REVISA SI AMERITA PAGINACION
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, Me.DGDatos)
            Finally
                ' Same recovery and cascade rule as in refreshGrid1: columns present means
                ' refreshGrid1 and then refreshGrid2 run.
                If DGDatos.Columns.Count > 0 Then
                    refreshGrid1()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If
        objConjunto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads the header text boxes from the document record. When a positive detail ID is present,
    ''' it then loads that line and shows its product.
    ''' </summary>
    Private Sub DocumentoIngreso()
        Dim objDocumento As New DocumentoIngreso_Class
        Dim objDetalleIngreso As New DetalleIngreso_Class

        objDocumento.IDDocumentoIngreso = txtIDDocumentoIngreso.Text


        objDocumento.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If objDocumento.Err Then
            Common_Class.DisplayError(Me, objDocumento.ErrorStr, False)
        Else
            txtIDCompania.Text = objDocumento.IDCompania
            txtNombreCompania.Text = objDocumento.NombreCompania
            txtIDBodega.Text = objDocumento.IDBodega
            txtNombreBodega.Text = objDocumento.NombreBodega
            txtDocumentoReferencia.Text = objDocumento.DocumentoReferencia
            txtIDOrigen.Text = objDocumento.IDOrigen
            txtNombreOrigen.Text = objDocumento.NombreOrigen
            txtIDDestino.Text = objDocumento.IDDestino
            txtNombreDestino.Text = objDocumento.NombreDestino
            txtIDEstadoIngreso.Text = objDocumento.IDEstadoIngreso
            txtNombreEstadoIngreso.Text = objDocumento.NombreEstadoIngreso
            'Detalle del documento
            If Val(txtIDDetalleIngreso.Text) > 0 Then
                ' The detail lookup runs only when the document lookup succeeded, and it uses the
                ' same document ID as its key.
                objDetalleIngreso.IDDocumentoIngreso = txtIDDocumentoIngreso.Text
                objDetalleIngreso.IDDetalleIngreso = CInt(txtIDDetalleIngreso.Text)
                objDetalleIngreso.SeleccionaProceso()
                If objDetalleIngreso.Err Then
                    Common_Class.DisplayError(Me, objDetalleIngreso.ErrorStr, False)
                Else
                    ' The line's own status replaces the document status that was just shown, so
                    ' with a detail ID the status fields describe the line.
                    txtIDEstadoIngreso.Text = objDetalleIngreso.IDEstadoIngreso
                    txtNombreEstadoIngreso.Text = objDetalleIngreso.NombreEstadoIngreso
                    txtIDProducto.Text = objDetalleIngreso.IDProducto
                    txtNombreProducto.Text = objDetalleIngreso.NombreProducto
                End If
            End If
        End If
        objDetalleIngreso = Nothing
        objDocumento = Nothing
    End Sub
    ''' <summary>
    ''' Query string values must be copied into the text boxes first, because DocumentoIngreso and
    ''' the grid refreshes read the IDs from those boxes.
    ''' </summary>
    Private Sub Inicializa()
        txtIDDocumentoIngreso.Text = Page.Request.QueryString.Get("IDDocumentoIngreso")
        txtIDDetalleIngreso.Text = Page.Request.QueryString.Get("IDDetalleIngreso")

        DocumentoIngreso()
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Runs on every request. A failed check redirects to the invalid-access page before any data
    ''' is loaded.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            ' On postbacks only, the security cookie is removed before the check runs.
            Call objSeguridad.EliminaCookie(Page)
        End If

        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session.Item("Rol")), 1, 4, 60) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        objSeguridad = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Initial loading runs only on the first request. Postbacks rely on the values kept in the
    ''' controls and rebind only through their own event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            Call Inicializa()
        End If
    End Sub
    ''' <summary>
    ''' The footer row is created after the data rows, so Items.Count here is the number of rows
    ''' shown on the current page, not the total across all pages.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' Rebinding the top grid also re-runs the whole cascade, so DGDatos1 and DGDatos2 are
    ''' refreshed too.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub
    ''' <summary>
    ''' Toggling paging rebinds the top grid and everything below it. Before each bind the refresh
    ''' re-enables the check box, and RevisaTamanoGrid then re-evaluates it.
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
    ''' Writes the row count of DGDatos1's current page into its footer, in the same way as for
    ''' DGDatos.
    ''' </summary>
    Private Sub DGDatos1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos1.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos1.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' Changes only the middle grid's page. Through refreshGrid1 the lowest grid is refreshed as
    ''' well, while the top grid is left as it is.
    ''' </summary>
    Private Sub DGDatos1_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos1.PageIndexChanged
        DGDatos1.CurrentPageIndex = e.NewPageIndex
        refreshGrid1()
    End Sub
    ''' <summary>
    ''' Turns paging on or off for DGDatos1 to match the check box, then rebinds it along with the
    ''' grid below.
    ''' </summary>
    Private Sub chkPaginacion1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion1.CheckedChanged
        If chkPaginacion1.Checked = False Then
            DGDatos1.AllowPaging = False
        Else
            DGDatos1.AllowPaging = True
        End If
        refreshGrid1()
    End Sub
    ''' <summary>
    ''' Writes the row count of DGDatos2's current page into its footer.
    ''' </summary>
    Private Sub DGDatos2_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos2.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos2.Items.Count.ToString
        End Select
    End Sub
    ''' <summary>
    ''' The lowest grid has nothing below it, so only DGDatos2 is rebound.
    ''' </summary>
    Private Sub DGDatos2_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos2.PageIndexChanged
        DGDatos2.CurrentPageIndex = e.NewPageIndex
        refreshGrid2()
    End Sub
    ''' <summary>
    ''' Turns paging on or off for DGDatos2 to match the check box, then rebinds it.
    ''' </summary>
    Private Sub chkPaginacion2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPaginacion2.CheckedChanged
        If chkPaginacion2.Checked = False Then
            DGDatos2.AllowPaging = False
        Else
            DGDatos2.AllowPaging = True
        End If
        refreshGrid2()
    End Sub
    ''' <summary>
    ''' A new history type changes only the query of the lowest grid. The grids above it keep their
    ''' data and pages.
    ''' </summary>
    Private Sub rblTipo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rblTipo.SelectedIndexChanged
        refreshGrid2()
    End Sub
End Class
