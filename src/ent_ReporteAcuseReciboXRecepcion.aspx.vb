' Shows the receipt acknowledgement report for one transport reception, with the reception id and
' source taken from the query string. Page_Load checks permissions first. If asked, it builds a
' PDF and redirects to it. On the first request it loads the reception header from either the
' current tables or the history tables, hides empty header fields, and binds the detail grid. It
' then applies the user's saved column layout. While the grid binds, the six txtTotal text boxes
' act as shared running state: the header row zeroes them, every data row adds to them, and the
' footer prints them, so they only hold correct values after a full header-items-footer binding
' pass.
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class ent_ReporteAcuseReciboXRecepcion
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
    ''' The only member. Its value is assigned to IDTipoTransaccion in HistTransRecepcionTransporte
    ''' so the history lookup filters by that transaction type.
    ''' </summary>
    Private Enum TipoTransaccion
        RegistraEntrada = 37
    End Enum
#End Region

    ''' <summary>
    ''' Applies the column layout saved for this user and this report name (the URL path set in
    ''' Page_Load) to DGDatos. Both detail loaders call it right after DataBind.
    ''' </summary>
    Private Sub VistaReporte()
        Dim objVistaReporte As New VistaReporte_Class
        Dim dtstVistaReporte As DataSet
        Dim dtrVistaReporte As DataTable
        Dim drFila As DataRow

        Dim nIndex As Integer = 0

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim
        dtstVistaReporte = objVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)

        If Not objVistaReporte.Err Then
            dtrVistaReporte = dtstVistaReporte.Tables(0)
            ' Each saved row carries a column index (Posicion) into DGDatos.Columns and a flag.
            ' For example, Posicion 3 with Visible "NO" hides the fourth column. Only the exact
            ' text "SI" shows a column. A Posicion outside the column range throws.
            If dtrVistaReporte.Rows.Count > 0 Then
                ' drFila is not read. The row is fetched by nIndex instead, which advances once
                ' per pass and so stays on the same row.
                For Each drFila In dtrVistaReporte.Rows
                    objVistaReporte.Posicion = CInt(dtrVistaReporte.Rows(nIndex).Item("Posicion"))
                    objVistaReporte.Visible = CStr(dtrVistaReporte.Rows(nIndex).Item("Visible"))
                    If objVistaReporte.Visible = "SI" Then
                        DGDatos.Columns.Item(objVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns.Item(objVistaReporte.Posicion).Visible = False
                    End If
                    nIndex = nIndex + 1
                Next
            Else
                ' With no saved layout, every column index and trimmed header text is appended
                ' through ConcatenaCadena with a comma separator. The appending starts from
                ' whatever the two text boxes already contain.
                For nIndex = 0 To DGDatos.Columns.Count - 1
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, CStr(nIndex), ",")
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns.Item(nIndex).HeaderText.Trim, ",")
                Next
            End If
        Else
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If
        objVistaReporte = Nothing

        ' The dataset and table are released whether or not the query failed. dtrVistaReporte is
        ' only assigned on success, so the Nothing checks matter.
        If Not (dtstVistaReporte Is Nothing) Then
            dtstVistaReporte.Dispose()
            dtstVistaReporte = Nothing
        End If
        If Not (dtrVistaReporte Is Nothing) Then
            dtrVistaReporte.Dispose()
            dtrVistaReporte = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Detail loader for history receptions, keyed by the reception id. DataBind raises
    ''' ItemDataBound for the header, each row and the footer, which computes the totals before
    ''' VistaReporte adjusts the columns. cmdConfiguracion is enabled only on success, while the
    ''' timestamp is refreshed in both cases.
    ''' </summary>
    Private Sub HistRecepcionDetIngreso()
        Dim objHistRecepcionDetIngreso As New HistRecepcionDetIngreso_Class
        Dim dtstHistRecepcionDetIngreso As DataSet

        objHistRecepcionDetIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dtstHistRecepcionDetIngreso = objHistRecepcionDetIngreso.Selecciona(HistRecepcionDetIngreso_Class.OpcionConsulta.SeleccionaAcuseRecibo)

        If Not objHistRecepcionDetIngreso.Err Then
            cmdConfiguracion.Disabled = False

            'Asigna los datos obtenidos al control DgDatos
            DGDatos.DataSource = dtstHistRecepcionDetIngreso
            DGDatos.DataBind()

            VistaReporte()
        Else
            Common_Class.DisplayError(Me, objHistRecepcionDetIngreso.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString
        objHistRecepcionDetIngreso = Nothing

        If Not (dtstHistRecepcionDetIngreso Is Nothing) Then
            dtstHistRecepcionDetIngreso.Dispose()
            dtstHistRecepcionDetIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of HistRecepcionDetIngreso that reads the current detail data. The two differ
    ''' only in the data class used, so changes to one usually belong in the other.
    ''' </summary>
    Private Sub RecepcionDetIngreso()
        Dim objRecepcionDetIngreso As New RecepcionDetIngreso_Class
        Dim dtstRecepcionDetIngreso As DataSet

        objRecepcionDetIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dtstRecepcionDetIngreso = objRecepcionDetIngreso.Selecciona(RecepcionDetIngreso_Class.OpcionConsulta.SeleccionaAcuseRecibo)

        If Not objRecepcionDetIngreso.Err Then
            cmdConfiguracion.Disabled = False

            'Asigna los datos obtenidos al control DgDatos
            DGDatos.DataSource = dtstRecepcionDetIngreso
            DGDatos.DataBind()

            VistaReporte()
        Else
            Common_Class.DisplayError(Me, objRecepcionDetIngreso.ErrorStr, False)
        End If

        lblTimeStamp.Text = Now.ToString
        objRecepcionDetIngreso = Nothing

        If Not (dtstRecepcionDetIngreso Is Nothing) Then
            dtstRecepcionDetIngreso.Dispose()
            dtstRecepcionDetIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Adds cells 9 to 14 of a data row to the matching running totals, in the same order the
    ''' footer writes them back. A DataGrid renders an empty cell as "&amp;nbsp;", so those cells
    ''' are skipped. Both the running total and the cell value are rounded to nDECIMALES before
    ''' adding. For example, with 2 decimals, a total of 10.5 plus a cell of "2.346" gives 10.5 +
    ''' 2.35 = 12.85. CDbl uses the current culture, and any non-numeric cell text throws.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)
        If e.Item.Cells(9).Text <> "&nbsp;" Then
            txtTotalCantidadImportada.Text = CDbl(Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES))
        End If
        If e.Item.Cells(10).Text <> "&nbsp;" Then
            txtTotalCantidadPedida.Text = CDbl(Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES))
        End If
        If e.Item.Cells(11).Text <> "&nbsp;" Then
            txtTotalCantidadRecibida.Text = CDbl(Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES))
        End If
        If e.Item.Cells(12).Text <> "&nbsp;" Then
            txtTotalCantidadAduana.Text = CDbl(Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES))
        End If
        If e.Item.Cells(13).Text <> "&nbsp;" Then
            txtTotalPeso.Text = CDbl(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES))
        End If
        If e.Item.Cells(14).Text <> "&nbsp;" Then
            txtTotalVolumen.Text = CDbl(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(14).Text), nDECIMALES))
        End If
    End Sub

    ''' <summary>
    ''' In VB, comparing a string with Nothing treats Nothing as the empty string. A label and its
    ''' box are therefore hidden when the text is either Nothing or "", and shown otherwise.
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
    ''' Fills the header from history, selecting the record by reception id and the RegistraEntrada
    ''' transaction type. Only on success does it adjust field visibility and load the history
    ''' detail grid. On error only the message is shown, and the grid stays unbound.
    ''' </summary>
    Private Sub HistTransRecepcionTransporte()
        Dim objHistRecepcionTransporte As New HistTransRecepcionTransporte_Class

        objHistRecepcionTransporte.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objHistRecepcionTransporte.IDTipoTransaccion = TipoTransaccion.RegistraEntrada
        objHistRecepcionTransporte.SeleccionaProceso(HistTransRecepcionTransporte_Class.OpcionConsulta.SeleccionaXTipoTransaccion)

        If Not objHistRecepcionTransporte.Err Then
            txtIDBodega.Text = objHistRecepcionTransporte.IDBodega
            txtNombreBodega.Text = objHistRecepcionTransporte.NombreBodega
            txtCompaniaID.Text = objHistRecepcionTransporte.IDCompania
            txtCompaniaDesc.Text = objHistRecepcionTransporte.NombreCompania
            ' An IDAnden of 0 is shown as an empty box. IIf evaluates both branches and returns
            ' Object, which is then converted to text.
            txtIDAnden.Text = IIf(objHistRecepcionTransporte.IDAnden = 0, Nothing, objHistRecepcionTransporte.IDAnden)
            txtNombreAnden.Text = objHistRecepcionTransporte.NombreAnden
            txtNombreOperador.Text = objHistRecepcionTransporte.NombreOperador
            txtPlacaTractor.Text = objHistRecepcionTransporte.PlacaTractor
            txtPlacaRemolque1.Text = objHistRecepcionTransporte.PlacaRemolque1
            txtPlacaRemolque2.Text = objHistRecepcionTransporte.PlacaRemolque2
            txtNoEcoTractor.Text = objHistRecepcionTransporte.NoEcoTractor
            txtNoEcoRemolque1.Text = objHistRecepcionTransporte.NoEcoRemolque1
            txtNoEcoRemolque2.Text = objHistRecepcionTransporte.NoEcoRemolque2
            txtObservacion.Text = objHistRecepcionTransporte.Observacion
            txtNota1.Text = objHistRecepcionTransporte.Nota1
            txtNota2.Text = objHistRecepcionTransporte.Nota2

            OcultaMuestraCampos()
            HistRecepcionDetIngreso()
        Else
            Common_Class.DisplayError(Me, objHistRecepcionTransporte.ErrorStr, False)
        End If
        objHistRecepcionTransporte = Nothing
    End Sub

    ''' <summary>
    ''' Current-table counterpart of HistTransRecepcionTransporte, selecting by key. The header
    ''' mapping is identical, and on success it continues with RecepcionDetIngreso.
    ''' </summary>
    Private Sub RecepcionTransporte()
        Dim objRecepcionTransporte As New RecepcionTransporte_Class

        objRecepcionTransporte.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)

        If Not objRecepcionTransporte.Err Then
            txtIDBodega.Text = objRecepcionTransporte.IDBodega
            txtNombreBodega.Text = objRecepcionTransporte.NombreBodega
            txtCompaniaID.Text = objRecepcionTransporte.IDCompania
            txtCompaniaDesc.Text = objRecepcionTransporte.NombreCompania
            txtIDAnden.Text = IIf(objRecepcionTransporte.IDAnden = 0, Nothing, objRecepcionTransporte.IDAnden)
            txtNombreAnden.Text = objRecepcionTransporte.NombreAnden
            txtNombreOperador.Text = objRecepcionTransporte.NombreOperador
            txtPlacaTractor.Text = objRecepcionTransporte.PlacaTractor
            txtPlacaRemolque1.Text = objRecepcionTransporte.PlacaRemolque1
            txtPlacaRemolque2.Text = objRecepcionTransporte.PlacaRemolque2
            txtNoEcoTractor.Text = objRecepcionTransporte.NoEcoTractor
            txtNoEcoRemolque1.Text = objRecepcionTransporte.NoEcoRemolque1
            txtNoEcoRemolque2.Text = objRecepcionTransporte.NoEcoRemolque2
            txtObservacion.Text = objRecepcionTransporte.Observacion
            txtNota1.Text = objRecepcionTransporte.Nota1
            txtNota2.Text = objRecepcionTransporte.Nota2

            OcultaMuestraCampos()
            RecepcionDetIngreso()
        Else
            Common_Class.DisplayError(Me, objRecepcionTransporte.ErrorStr, False)
        End If
        objRecepcionTransporte = Nothing
    End Sub

    Private Sub IniciaCamposGrid()
        ' Only the exact, case-sensitive value "Vigente" reads current data. Any other Tipo,
        ' including a missing one, goes to history.
        If txtTipo.Text = "Vigente" Then
            RecepcionTransporte()
        Else
            HistTransRecepcionTransporte()
        End If
    End Sub

    ''' <summary>
    ''' Both query string values are copied into text boxes because every loader reads the reception
    ''' id from txtIDRecepcion rather than from the request.
    ''' </summary>
    Private Sub Inicializa()
        txtIDRecepcion.Text = Page.Request.QueryString.Get("IDRecepcion")
        txtTipo.Text = Page.Request.QueryString.Get("Tipo")

        IniciaCamposGrid()
    End Sub

    ''' <summary>
    ''' On postback the cookie is deleted through Seguridad_Class before validation. Validation
    ''' takes the user name, the role from the session and four fixed numeric arguments. A failed
    ''' check redirects to the invalid-access page. Response.Redirect(url) ends the response, so the
    ''' rest of the page never runs.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        If Page.IsPostBack Then
            objSeguridad.EliminaCookie(Page)
        End If

        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 31, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub GeneraAcuseReciboPDF()
        ' Request("PDF") searches several request collections, but the flag itself is then read
        ' from the query string. CBool accepts text such as "True" or a number, and throws on
        ' other text.
        If Not (IsNothing(Request("PDF"))) Then
            If CBool(Page.Request.QueryString.Get("PDF")) Then
                Dim objPDF As New ReportePDF_Class
                Dim strIDRecepcion As String
                Dim strTipoReporte As String
                Dim strRutaArchivo As String

                strIDRecepcion = Page.Request.QueryString.Get("IDRecepcion")
                strTipoReporte = Page.Request.QueryString.Get("TipoReporte")
                ' The file path is the first strRutaPDF app setting followed by the reception id
                ' with back and forward slashes removed, plus ".pdf". For example, "A/12" becomes
                ' "A12.pdf". The same cleaned name is used in the redirect below, so the redirect
                ' points at the file just written.
                strRutaArchivo = ConfigurationSettings.AppSettings.GetValues("strRutaPDF").GetValue(0) & strIDRecepcion.Replace("\", "").Replace("/", "") & ".pdf"

                ' For the SYVELIN subproject of the company in session, the report type from the
                ' query string is replaced.
                If Common_Class.ObtieneSubProyecto(Session("Cia")) = "SYVELIN" Then
                    strTipoReporte = "SYVELIN"
                End If

                objPDF.AcuseReciboPDF(strIDRecepcion, strRutaArchivo, strTipoReporte)

                ' The redirect ends the response, so Page_Load never reaches the grid loading when
                ' a PDF is produced.
                Response.Redirect("/LORSANIX/PDF/" & strIDRecepcion.Replace("\", "").Replace("/", "") & ".pdf")
            End If
        End If
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked before PDF generation, so an unauthorized request is redirected
        ' before any file is written.
        ValidaPermisos()
        GeneraAcuseReciboPDF()

        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            ' The URL path becomes the report name, which VistaReporte uses as the key for the
            ' saved column layout.
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' The header resets the six totals, data and alternating rows accumulate through CeldaGrid,
    ''' and the footer prints them. The result depends on the grid raising these item types in that
    ''' order within one DataBind.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        'Evalúa el tipo de Item
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: "
                ' At footer time DGDatos.Items holds only the data rows bound so far, which by
                ' then is every row in the grid.
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                ' "Total: " is written only if at least one of the six total cells is visible. The
                ' totals themselves are always written.
                If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible _
                Or e.Item.Cells(13).Visible Or e.Item.Cells(14).Visible Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                e.Item.Cells(9).Text = CDbl(Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES))
                e.Item.Cells(10).Text = CDbl(Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES))
                e.Item.Cells(11).Text = CDbl(Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES))
                e.Item.Cells(12).Text = CDbl(Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES))
                e.Item.Cells(13).Text = CDbl(Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES))
                e.Item.Cells(14).Text = CDbl(Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES))
        End Select
    End Sub

End Class
