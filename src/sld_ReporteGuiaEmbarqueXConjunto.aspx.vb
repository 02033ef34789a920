''' <summary>
''' A page that lists the sets loaded against one shipment detail, with header data about warehouse,
''' dock, transport and notes, or that builds a PDF receipt for the shipment and redirects to it.
''' Each load first checks permissions, then handles any PDF request, and on the first load only
''' reads the shipment and detail IDs from the query string into hidden text boxes. IniciaCamposGrid
''' fills the header from the transport reception, from the detail itself or from the shipment
''' record, and every successful path ends with OcultaMuestraCampos and refreshGrid. refreshGrid
''' picks live or historical sets by shipment state. Binding the grid runs DGDatos_ItemDataBound,
''' which sums column 13 into txtTotalCantidad and writes it to the footer, and VistaReporte then
''' applies the user's saved column visibility.
''' </summary>
Public Class sld_ReporteGuiaEmbarqueXConjunto '#6364
    Inherits System.Web.UI.Page

#Region " Form Inicializing "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Holds the request's URL path, set on first load, which serves as the report name when saved
    ''' column layouts are looked up.
    ''' </summary>
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' When the user has no saved layout, this box and txtNombreColumnas receive the grid's column
    ''' indexes and header texts, each joined with a comma separator.
    ''' </summary>
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLibera As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The query IDs are kept in these boxes so that later queries read them from here and not from
    ''' the request again.
    ''' </summary>
    Protected WithEvents txtIDEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDDetalleEmbarque As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNombreOperador As System.Web.UI.WebControls.Label
    Protected WithEvents txtNombreOperador As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPlacaTractor As System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaTractor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoTractor As System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoTractor As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPlacaRemolque1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaRemolque1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoRemolque1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoRemolque1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblPlacaRemolque2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPlacaRemolque2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNoEcoRemolque2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNoEcoRemolque2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblObservacion As System.Web.UI.WebControls.Label
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNota2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdImprimir As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Running total for the quantity column across ItemDataBound events. It is reset to "0" by the
    ''' header and read by each item and by the footer, so it must always hold a number.
    ''' </summary>
    Protected WithEvents txtTotalCantidad As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Shipment state copied from the detail record. refreshGrid converts it to Integer, so it must
    ''' be filled (by IniciaCamposGrid) before any grid refresh.
    ''' </summary>
    Protected WithEvents txtIDEstadoEmbarque As System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Numeric shipment states. State 6 selects live set data in refreshGrid, and any other state,
    ''' 7 included, reads history.
    ''' </summary>
    Private Enum EstadoEmbarque  'EstadoEmbarque_tbl
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region " Form Initializing"

    ''' <summary>
    ''' Applies the saved column layout for the current user and report name. Each row's Posicion is
    ''' a grid column index and its Visible flag decides that column's visibility.
    ''' </summary>
    Private Sub VistaReporte()
        Dim oVistaReporte As New VistaReporte_Class
        Dim dsRep As DataSet
        Dim dtRep As DataTable
        Dim i As Integer = 0

        oVistaReporte.IDUsuario = User.Identity.Name.Trim
        oVistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        dsRep = oVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not oVistaReporte.Err Then
            dtRep = dsRep.Tables(0)
            If dtRep.Rows.Count > 0 Then
                For Each drRep As DataRow In dtRep.Rows
                    ' Rows are read by the counter i, which moves in step with the For Each.
                    ' Posicion must lie within DGDatos.Columns, or indexing throws.
                    oVistaReporte.Posicion = CType(dtRep.Rows(i).Item("Posicion"), Integer)
                    oVistaReporte.Visible = CType(dtRep.Rows(i).Item("Visible"), String)
                    ' Only the exact value "SI" shows the column. Any other value, empty included,
                    ' hides it.
                    If oVistaReporte.Visible = "SI" Then
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(oVistaReporte.Posicion).Visible = False
                    End If
                    i = i + 1
                Next
            Else 'si no se ha personalizado vista

                ' i is reused from zero here. Nothing is hidden in this branch, so the grid keeps
                ' the visibility set in its markup.
                For i = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CType(i, String), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(i).HeaderText.Trim, ",")
                Next
            End If
        Else
            ' On a query error the layout is left as it is and only the error is shown.
            Common_Class.DisplayError(Me, oVistaReporte.ErrorStr, False)
        End If

        oVistaReporte = Nothing
        If Not dsRep Is Nothing Then
            dsRep.Dispose()
            dsRep = Nothing
        End If
        If Not dtRep Is Nothing Then
            dtRep.Dispose()
            dtRep = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Binds sets for the shipment and detail from the historical source, sorted by IDConjunto
    ''' ascending. It is used for every state except 6.
    ''' </summary>
    Private Sub Historico()
        Dim oHistorico As New HistTransConjunto_Class
        Dim dsDatos As Data.DataSet

        oHistorico.CampoOrdena = "IDConjunto"
        oHistorico.TipoOrdena = "ASC"
        oHistorico.IDEmbarque = txtIDEmbarque.Text.Trim
        ' Throws if the detail ID text is empty or not an integer, for example when the query
        ' string lacks IDDetalleEmbarque.
        oHistorico.IDDetalleEmbarque = CType(txtIDDetalleEmbarque.Text, Integer)

        dsDatos = oHistorico.Selecciona(HistTransConjunto_Class.OpcionConsulta.ConjuntosPorEmbarque)
        If Not oHistorico.Err Then
            DGDatos.DataSource = dsDatos
            ' If binding throws, for example a DataGrid page index beyond the new page count, the
            ' grid goes back to page 0 and binds again. The Finally block runs in either case.
            Try
                ' The configuration button is enabled as soon as the query succeeds, even when no
                ' rows come back.
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' The saved layout is applied only when rows were bound. An empty result is
                ' rebound with no source so that the grid is cleared.
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            Common_Class.DisplayError(Me, oHistorico.ErrorStr, False)
        End If

        oHistorico = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same flow as Historico but reads current sets. The two methods should return the same column
    ''' layout, because ItemDataBound reads the quantity from cell 13 in both cases.
    ''' </summary>
    Private Sub Vigente()
        Dim oTransConjunto As New TransConjunto_Class
        Dim dsDatos As Data.DataSet

        oTransConjunto.CampoOrdena = "IDConjunto"
        oTransConjunto.TipoOrdena = "ASC"
        oTransConjunto.IDEmbarque = txtIDEmbarque.Text.Trim
        oTransConjunto.IDDetalleEmbarque = CType(txtIDDetalleEmbarque.Text, Integer)

        dsDatos = oTransConjunto.Selecciona(TransConjunto_Class.OpcionConsulta.ConjuntosPorEmbarque)
        If Not oTransConjunto.Err Then
            DGDatos.DataSource = dsDatos
            Try
                cmdConfiguracion.Disabled = False
                DGDatos.DataBind()
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                If DGDatos.Items.Count > 0 Then
                    VistaReporte()
                Else
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        Else
            Common_Class.DisplayError(Me, oTransConjunto.ErrorStr, False)
        End If

        oTransConjunto = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Chooses the data source by shipment state: 6 reads current sets through Vigente, and
    ''' anything else reads history. It throws if the state text is not an integer.
    ''' </summary>
    Private Sub refreshGrid()
        If CType(txtIDEstadoEmbarque.Text, Integer) = EstadoEmbarque.SurtidoCargandoListoCierre Then
            Vigente()
        Else
            Historico()
        End If

    End Sub

    'Suma totales
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        ' Cell 13 holds the quantity. Empty cells render as "&nbsp;" and are skipped. Both the
        ' running total and the cell are rounded before adding. For example, with nDECIMALES = 2,
        ' a total of 10.5 plus a cell of 1.234 gives 11.73.
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            ' The running total starts as "0" from the header row, so the first item adds to zero.
            ' The conversions follow the current culture's number format.
            txtTotalCantidad.Text = CType(Math.Round(CType(txtTotalCantidad.Text, Double), nDECIMALES) + Math.Round(CType(e.Item.Cells(13).Text, Double), nDECIMALES), String)
        End If
    End Sub

    ''' <summary>
    ''' Shows each label and text box pair only when its text is non-empty. A VB comparison with
    ''' Nothing treats Nothing and "" alike, so both hide the pair, while whitespace still shows it.
    ''' </summary>
    Private Sub OcultaMuestraCampos()

        If txtNombreOperador.Text <> Nothing Then
            lblNombreOperador.Visible = True
            txtNombreOperador.Visible = True
        Else
            lblNombreOperador.Visible = False
            txtNombreOperador.Visible = False
        End If

        If txtPlacaTractor.Text <> Nothing Then
            lblPlacaTractor.Visible = True
            txtPlacaTractor.Visible = True
        Else
            lblPlacaTractor.Visible = False
            txtPlacaTractor.Visible = False
        End If

        If txtPlacaRemolque1.Text <> Nothing Then
            lblPlacaRemolque1.Visible = True
            txtPlacaRemolque1.Visible = True
        Else
            lblPlacaRemolque1.Visible = False
            txtPlacaRemolque1.Visible = False
        End If

        If txtPlacaRemolque2.Text <> Nothing Then
            lblPlacaRemolque2.Visible = True
            txtPlacaRemolque2.Visible = True
        Else
            lblPlacaRemolque2.Visible = False
            txtPlacaRemolque2.Visible = False
        End If

        If txtNoEcoTractor.Text <> Nothing Then
            lblNoEcoTractor.Visible = True
            txtNoEcoTractor.Visible = True
        Else
            lblNoEcoTractor.Visible = False
            txtNoEcoTractor.Visible = False
        End If

        If txtNoEcoRemolque1.Text <> Nothing Then
            lblNoEcoRemolque1.Visible = True
            txtNoEcoRemolque1.Visible = True
        Else
            lblNoEcoRemolque1.Visible = False
            txtNoEcoRemolque1.Visible = False
        End If

        If txtNoEcoRemolque2.Text <> Nothing Then
            lblNoEcoRemolque2.Visible = True
            txtNoEcoRemolque2.Visible = True
        Else
            lblNoEcoRemolque2.Visible = False
            txtNoEcoRemolque2.Visible = False
        End If

        If txtObservacion.Text <> Nothing Then
            lblObservacion.Visible = True
            txtObservacion.Visible = True
        Else
            lblObservacion.Visible = False
            txtObservacion.Visible = False
        End If

        If txtNota1.Text <> Nothing Then
            lblNota1.Visible = True
            txtNota1.Visible = True
        Else
            lblNota1.Visible = False
            txtNota1.Visible = False
        End If

        If txtNota2.Text <> Nothing Then
            lblNota2.Visible = True
            txtNota2.Visible = True
        Else
            lblNota2.Visible = False
            txtNota2.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Fallback header source used when the detail has neither a transport reception nor an
    ''' observation. It takes the observation and notes from the shipment record and keeps the plate
    ''' already copied from the detail.
    ''' </summary>
    Private Sub Embarque()
        Dim oEmbarque As New Embarque_Class

        oEmbarque.IDEmbarque = txtIDEmbarque.Text.Trim
        oEmbarque.SeleccionaProceso()

        If Not oEmbarque.Err Then
            txtObservacion.Text = oEmbarque.Observacion
            txtNota1.Text = oEmbarque.Nota1
            txtNota2.Text = oEmbarque.Nota2
            OcultaMuestraCampos()
            refreshGrid()
        Else
            Common_Class.DisplayError(Me, oEmbarque.ErrorStr, False)
        End If
        oEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Fills the header from the transport reception record. Warehouse and dock set earlier from
    ''' the detail are overwritten, and company ID and name come from Session.
    ''' </summary>
    Private Sub RecepcionTransporte(ByVal sIDRecepcionTransporte As String)
        Dim oRecepcionTransporte As New RecepcionTransporte_Class

        oRecepcionTransporte.IDRecepcionTransporte = sIDRecepcionTransporte
        oRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If Not oRecepcionTransporte.Err Then
            txtIDBodega.Text = CType(oRecepcionTransporte.IDBodega, String)
            txtNombreBodega.Text = oRecepcionTransporte.NombreBodega
            ' A missing Session value converts to Nothing, and the box then shows empty.
            txtCompaniaID.Text = CType(Session("Cia"), String)
            txtCompaniaDesc.Text = CType(Session("CiaDesc"), String)
            txtIDAnden.Text = CType(oRecepcionTransporte.IDAnden, String)
            txtNombreAnden.Text = oRecepcionTransporte.NombreAnden
            txtIDRecepcion.Text = oRecepcionTransporte.IDRecepcionTransporte

            txtPlacaTractor.Text = oRecepcionTransporte.PlacaTractor
            txtPlacaRemolque1.Text = oRecepcionTransporte.PlacaRemolque1
            txtPlacaRemolque2.Text = oRecepcionTransporte.PlacaRemolque2

            txtNoEcoTractor.Text = oRecepcionTransporte.NoEcoTractor
            txtNoEcoRemolque1.Text = oRecepcionTransporte.NoEcoRemolque1
            txtNoEcoRemolque2.Text = oRecepcionTransporte.NoEcoRemolque2
            txtObservacion.Text = oRecepcionTransporte.Observacion
            txtNota1.Text = oRecepcionTransporte.Nota1
            txtNota2.Text = oRecepcionTransporte.Nota2
            OcultaMuestraCampos()
            refreshGrid()
        Else
            Common_Class.DisplayError(Me, oRecepcionTransporte.ErrorStr, False)
        End If
        oRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Loads the shipment detail and decides where the header comes from. A reception ID that is
    ''' present and not "0" wins. Otherwise a non-empty detail observation is used. Otherwise the
    ''' shipment record is used.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim oDetalleEmbarque As New DetalleEmbarque_Class

        oDetalleEmbarque.IDEmbarque = txtIDEmbarque.Text.Trim
        oDetalleEmbarque.IDDetalleEmbarque = CType(txtIDDetalleEmbarque.Text, Integer)
        oDetalleEmbarque.SeleccionaProceso()

        If Not oDetalleEmbarque.Err Then
            txtIDBodega.Text = CType(oDetalleEmbarque.IDBodega, String)
            txtNombreBodega.Text = oDetalleEmbarque.NombreBodega
            ' Must be set before any branch below calls refreshGrid, which reads this state.
            txtIDEstadoEmbarque.Text = CType(oDetalleEmbarque.IDEstadoEmbarque, String)
            txtCompaniaID.Text = CType(Session("Cia"), String)
            txtCompaniaDesc.Text = CType(Session("CiaDesc"), String)
            txtIDAnden.Text = CType(oDetalleEmbarque.IDAnden, String)
            txtNombreAnden.Text = oDetalleEmbarque.NombreAnden
            txtIDRecepcion.Text = oDetalleEmbarque.IDRecepcionTransporte
            'buscar los datos en recepcion-transporte
            If txtIDRecepcion.Text <> Nothing And txtIDRecepcion.Text <> "0" Then
                RecepcionTransporte(txtIDRecepcion.Text.Trim)
            Else
                ' Without a reception, only the tractor plate comes from the detail, so the
                ' trailer and economic-number fields stay empty and hidden.
                txtPlacaTractor.Text = oDetalleEmbarque.Placas
                txtObservacion.Text = oDetalleEmbarque.Observacion
                ' A non-empty detail observation means the detail's own notes are used. Otherwise
                ' Embarque replaces observation and notes from the shipment header.
                If txtObservacion.Text <> Nothing Then
                    txtNota1.Text = oDetalleEmbarque.Nota1
                    txtNota2.Text = oDetalleEmbarque.Nota2
                    OcultaMuestraCampos()
                    refreshGrid()
                Else
                    Embarque()
                End If
            End If
        Else
            Common_Class.DisplayError(Me, oDetalleEmbarque.ErrorStr, False)
        End If
        oDetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Runs only on the first load. Missing query parameters leave the boxes empty, which makes the
    ''' detail ID conversion in IniciaCamposGrid throw.
    ''' </summary>
    Private Sub Inicializa()
        txtIDEmbarque.Text = Page.Request.QueryString.Get("IDEmbarque")
        txtIDDetalleEmbarque.Text = Page.Request.QueryString.Get("IDDetalleEmbarque")

        IniciaCamposGrid()

    End Sub

    ''' <summary>
    ''' On postback the cookie handled by Seguridad_Class is removed before validation. Access is
    ''' checked with the user name, the role from Session and fixed numeric arguments.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim oSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            oSeguridad.EliminaCookie(Page)
        End If

        ' A missing role in Session converts to 0. Response.Redirect ends the request, so nothing
        ' after it runs for a denied user.
        If Not oSeguridad.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 2, 19, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        oSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, right after the permission check. When the PDF
    ''' flag is true it builds the receipt and redirects, so the page's own data never loads.
    ''' </summary>
    Private Sub GeneraAcuseSalidaPDF()
        ' Request.Item looks in the query string, form, cookies and server variables, but the flag
        ' is then read only from the query string, where it must convert to Boolean.
        If Not IsNothing(Request.Item("PDF")) Then 'si se quiere un reporte PDF
            If CType(Page.Request.QueryString.Get("PDF"), Boolean) Then
                Dim strIDEmbarque As String
                Dim strTipoReporte As String
                Dim strNombreArchivo As String
                Dim strProyecto As String
                Dim oReportePDF As New ReportePDF_Class

                strIDEmbarque = Page.Request.QueryString.Get("IDEmbarque")
                strTipoReporte = Page.Request.QueryString.Get("TipoReporte")
                ' File name is the configured folder, then the shipment ID with slashes and
                ' backslashes removed, then ".pdf". For example, ID "A/12" gives "A12.pdf" in that
                ' folder.
                strNombreArchivo = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaPDF").GetValue(0) & strIDEmbarque.Replace("\", "").Replace("/", "") & ".pdf"
                strProyecto = Common_Class.ObtieneSubProyecto(CType(Session("Cia"), String))
                ' The sub-project for the session company can override the report type from the
                ' query string. Other sub-projects keep the requested type.
                Select Case strProyecto
                    Case "ATA" : strTipoReporte = "ATA"
                    Case "SYVELIN" : strTipoReporte = "SYVELIN"
                End Select

                oReportePDF.AcuseSalidaPDF(strIDEmbarque, strNombreArchivo, strTipoReporte, "")
                If Not oReportePDF.Err Then
                    oReportePDF = Nothing
                    ' Redirects to the web path built from the same cleaned ID, so it matches the
                    ' file name written above.
                    Response.Redirect("/LORSANIX/PDF/" & strIDEmbarque.Replace("\", "").Replace("/", "") & ".pdf")
                Else
                    Common_Class.DisplayError(Me, oReportePDF.ErrorStr, False)
                    oReportePDF = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: permissions first, then a possible PDF redirect, then first-load setup.
    ''' Postbacks only repeat the first two steps.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        GeneraAcuseSalidaPDF()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name

            ' The URL path acts as the report name for saved layouts, so moving or renaming the
            ' page changes which layout rows match.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString

            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' Header resets the total, each item and alternating item adds its quantity, and the footer
    ''' prints the row count and total. This depends on the DataGrid raising header, items and
    ''' footer in that order.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidad.Text = CType(0, String)
            Case ListItemType.Item, ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                ' At footer time every data row has been created, so this is the number of rows on
                ' the current page.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                If e.Item.Cells(13).Visible = True Then
                    ' The "Total:" label goes in cell 2 only when the quantity cell is visible.
                    e.Item.Cells(2).Text = "Total:"
                End If
                ' The total is rounded again to nDECIMALES digits for display. For example, a
                ' running total of "11.73" prints as 11.73.
                e.Item.Cells(13).Text = CType(Math.Round(CType(txtTotalCantidad.Text, Decimal), nDECIMALES), String)
        End Select
    End Sub

#End Region

End Class
