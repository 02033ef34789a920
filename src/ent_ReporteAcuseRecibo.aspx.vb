' Builds the receipt acknowledgement report for one transport reception and lets the user close
' it. On first load the reception id from the query string fills the header, sets which labels
' show, loads the warehouse/company setting for the yard module, binds the detail grid and applies
' the user's saved column layout. While the grid binds, the footer quantity totals are summed into
' hidden text boxes. Either close button runs one flow: choose a path from the invoice breakdown
' setting, update line and document receipt states, optionally release or queue release of the
' dock, export documents through the interface, send notifications and redirect.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls


Public Class ent_ReporteAcuseRecibo
    Inherits System.Web.UI.Page

#Region " Windows Form Designer generated code "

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

    Protected WithEvents lblTimeStamp As System.Web.UI.WebControls.Label
    Protected WithEvents txtIDBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreBodega As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaID As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtCompaniaDesc As System.Web.UI.WebControls.TextBox
    Protected WithEvents DGDatos As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lblUsuario As System.Web.UI.WebControls.Label
    Protected WithEvents cmdImprimir As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar2 As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtIDAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreAnden As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLibera As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdCerrar As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Holds the warehouse/company yard-module flag loaded at first render, so it is still
    ''' available on the close postback, where it decides how the dock is released.
    ''' </summary>
    Protected WithEvents txtAplicaModuloPatios As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDRecepcion As System.Web.UI.WebControls.TextBox
    Protected WithEvents cmdConfiguracion As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' When the user has no saved layout, txtPosiciones and txtNombreColumnas receive comma-joined
    ''' default column positions and header texts, and txtNombreReporte is the key the layout is
    ''' stored under.
    ''' </summary>
    Protected WithEvents txtNombreColumnas As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPosiciones As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreReporte As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtTotalPeso, txtTotalVolumen and the txtTotalCantidad boxes act as running sums while
    ''' DGDatos binds: they are set to 0 at the header row, added to on each data row and written
    ''' into the footer.
    ''' </summary>
    Protected WithEvents txtTotalPeso As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalVolumen As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreOperador As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblNombreOperador As System.Web.UI.WebControls.Label
    Protected WithEvents lblObservacion As System.Web.UI.WebControls.Label
    Protected WithEvents lblNota1 As System.Web.UI.WebControls.Label
    Protected WithEvents lblNota2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtObservacion As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNota2 As System.Web.UI.WebControls.TextBox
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
    Protected WithEvents txtTotalCantidadImportada As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadPedida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadRecibida As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTotalCantidadAduana As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblTipo As System.Web.UI.WebControls.Label

    'Constantes de columnas a ocultar
    Const PATIOSNoVisible As Integer = 14

#Region "Atributos"
    ''' <summary>
    ''' Filled in step by DocumentoIngreso: entry i of each list belongs to the same document, which
    ''' ObtenerIDDocIngParaNotif depends on. A new page instance serves each request, so the lists
    ''' hold only documents collected during the current postback.
    ''' </summary>
    Private arrayIDDocumentoIngreso As New ArrayList
    Private arrayIDRecepcionTransporte As New ArrayList
#End Region

    'Interfaz al QAD solo documentos con estado Recibido
    Private Sub Interfaz()
        ' Exports each document of this reception returned by the "reception finished" query
        ' through InterfazPredeterminada. Failures whose message shows a busy system, a deadlock
        ' or a timeout are retried after a pause. Other failures are left as they are.
        Dim objInterfaz As New Interfaz_Class
        Dim objRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim rowDocumentoIngreso As DataRow
        Dim dsDocumentoIngreso As DataSet
        Dim nContador As Integer = 0

        objRecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        ' The query is keyed only by the reception id from txtIDRecepcion, so that box must
        ' already hold the id from the first render.
        dsDocumentoIngreso = objRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionTerminadaDoctoIngreso)

        For Each rowDocumentoIngreso In dsDocumentoIngreso.Tables(0).Rows
            objInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, rowDocumentoIngreso("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
            If objInterfaz.Err Then
                ' nContador is declared once before the loop, so the five retries form one budget
                ' for the whole loop and not a fresh count per document; once it reaches 5, later
                ' failing documents get no retry.
                While nContador < 5
                    ' Matching is a case-insensitive substring search (CompareMethod.Text), so
                    ' these messages only have to appear somewhere in ErrorStr. Any other error
                    ' leaves the while loop at once without a retry.
                    If InStr(objInterfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(objInterfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(objInterfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                        ' Pauses the request thread for 2000 ms before each retry, so in the worst
                        ' case the close request takes about ten seconds longer.
                        Threading.Thread.Sleep(2000) ' 2 segundos
                        objInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, rowDocumentoIngreso("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
                        If Not objInterfaz.Err Then Exit While
                        nContador += 1
                    Else
                        Exit While
                    End If
                End While
            End If
        Next

        objInterfaz = Nothing
        If Not dsDocumentoIngreso Is Nothing Then
            dsDocumentoIngreso.Dispose()
            dsDocumentoIngreso = Nothing
        End If
    End Sub

    'Ocultar o mostras columnas conforme a VistaReporte
    Private Sub VistaReporte()
        ' Applies the current user's saved column layout for this report to DGDatos. It must run
        ' after DataBind, because it sets the Visible property of the bound grid's columns.
        Dim objVistaReporte As New VistaReporte_Class
        Dim dsVistaReporte As DataSet
        Dim dtVistaReporte As DataTable
        Dim rowVistaReporte As DataRow
        Dim intRowReporte As Integer = 0

        objVistaReporte.IDUsuario = User.Identity.Name.Trim
        objVistaReporte.NombreReporte = txtNombreReporte.Text.Trim

        ' Looks up layout rows by the signed-in user name and the report name that Page_Load set
        ' from the page path.
        dsVistaReporte = objVistaReporte.Selecciona(VistaReporte_Class.TipoConsulta.PorUsuarioReporte)
        If Not objVistaReporte.Err Then
            dtVistaReporte = dsVistaReporte.Tables(0)
            If dtVistaReporte.Rows.Count > 0 Then
                'Existen datos de configuración                                
                For Each rowVistaReporte In dtVistaReporte.Rows
                    ' intRowReporte moves in step with the For Each, so Rows(intRowReporte) is the
                    ' same row as rowVistaReporte; Posicion is used directly as a DGDatos column
                    ' index.
                    objVistaReporte.Posicion = dtVistaReporte.Rows(intRowReporte).Item("Posicion")
                    objVistaReporte.Visible = dtVistaReporte.Rows(intRowReporte).Item("Visible")
                    ' A column shows only when it is marked "SI" and is not column 14; the volume
                    ' column PATIOSNoVisible stays hidden whenever a saved layout exists, whatever
                    ' its setting says. Example: Posicion 3 with "SI" is shown, Posicion 14 with
                    ' "SI" is hidden, and Posicion 5 with "NO" is hidden.
                    If objVistaReporte.Visible = "SI" And objVistaReporte.Posicion <> PATIOSNoVisible Then
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = True
                    Else
                        DGDatos.Columns(objVistaReporte.Posicion).Visible = False
                    End If
                    intRowReporte += 1
                Next
            Else
                'Aún no hay informacion, se toman las por defaul
                For intRowReporte = 0 To DGDatos.Columns.Count - 1
                    'Posiciones Columnas, Ejem. ","1,2,3,4..."
                    txtPosiciones.Text = ConcatenaCadena(txtPosiciones.Text, intRowReporte, ",")

                    'Nombre Columnas, Ejem. ","LINEA,PARTE,DESCRIPCION......"
                    txtNombreColumnas.Text = ConcatenaCadena(txtNombreColumnas.Text, DGDatos.Columns(intRowReporte).HeaderText.Trim, ",")
                Next
            End If
        Else
            ' On a lookup error the grid keeps its declared column visibility, and the default
            ' position and name lists are not built.
            Common_Class.DisplayError(Me, objVistaReporte.ErrorStr, False)
        End If

        objVistaReporte = Nothing
        If Not dsVistaReporte Is Nothing Then
            dsVistaReporte.Dispose()
            dsVistaReporte = Nothing
        End If
        If Not dtVistaReporte Is Nothing Then
            dtVistaReporte.Dispose()
            dtVistaReporte = Nothing
        End If
    End Sub

    'Carga Grid
    Private Sub refreshGrid()
        ' Loads the acknowledgement detail rows of the reception into DGDatos. Binding raises
        ' DGDatos_ItemDataBound for each row, which fills the totals, and only after that are the
        ' saved column settings applied.
        Dim objDIngreso As New RecepcionDetIngreso_Class
        Dim dsDIngreso As DataSet

        objDIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dsDIngreso = objDIngreso.Selecciona(RecepcionDetIngreso_Class.OpcionConsulta.SeleccionaAcuseRecibo)
        If objDIngreso.Err Then
            Common_Class.DisplayError(Me, objDIngreso.ErrorStr, False)
        Else
            ' The configuration button is enabled only after the detail query succeeds, so a
            ' failed load leaves it in its markup state.
            cmdConfiguracion.Disabled = False
            DGDatos.DataSource = dsDIngreso
            DGDatos.DataBind()

            'Recupera los campos a mostrar
            VistaReporte()
        End If
        ' The timestamp is written whether or not the query failed.
        lblTimeStamp.Text = Now.ToString
        objDIngreso = Nothing

        If Not dsDIngreso Is Nothing Then
            dsDIngreso.Dispose()
            dsDIngreso = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Called by DGDatos_ItemDataBound for every Item and AlternatingItem row, so it adds onto
    ''' totals that the header row has already reset to 0. A non-numeric cell other than
    ''' "&amp;nbsp;" makes CDbl throw during binding.
    ''' </summary>
    Private Sub CeldaGrid(ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        ' Cells 9 to 14 hold the imported, ordered, received, customs, weight and volume amounts.
        ' "&nbsp;" is what the grid renders for an empty value, so those cells are skipped. The
        ' running total and the new cell are each rounded before adding. For example, with
        ' nDECIMALES = 2, 10.25 + 3.456 becomes 10.25 + 3.46 = 13.71.
        If e.Item.Cells(9).Text <> "&nbsp;" Then txtTotalCantidadImportada.Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(9).Text), nDECIMALES)
        If e.Item.Cells(10).Text <> "&nbsp;" Then txtTotalCantidadPedida.Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(10).Text), nDECIMALES)
        If e.Item.Cells(11).Text <> "&nbsp;" Then txtTotalCantidadRecibida.Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(11).Text), nDECIMALES)
        If e.Item.Cells(12).Text <> "&nbsp;" Then txtTotalCantidadAduana.Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(12).Text), nDECIMALES)
        If e.Item.Cells(13).Text <> "&nbsp;" Then txtTotalPeso.Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(13).Text), nDECIMALES)
        If e.Item.Cells(PATIOSNoVisible).Text <> "&nbsp;" Then txtTotalVolumen.Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(PATIOSNoVisible).Text), nDECIMALES)
    End Sub

    'Indica liberación del andén sin considerar el módulo de Patios
    Private Function LiberacionAnden() As Boolean
        ' Releases the dock directly through LiberaAndenSP, without going through the yard module.
        ' It returns True only when the call sets no Err, and it shows the error text otherwise.
        Dim objAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim blnLibera As Object = False

        ' The warehouse id goes through CDbl before CLng, so text such as "7" or "7.0" both become
        ' 7, while an empty box throws an InvalidCastException.
        objAndenPatio.LiberaAndenSP(CLng(CDbl(txtIDBodega.Text)), lblUsuario.Text.Trim, txtIDAnden.Text)
        If objAndenPatio.Err Then
            Common_Class.DisplayError(Me, objAndenPatio.ErrorStr, False)
        Else
            blnLibera = True
        End If

        objAndenPatio = Nothing

        Return blnLibera
    End Function

    'Pasa al estado pendiente por liberar el andén
    Private Function PendientePorLiberarAnden() As Boolean
        ' Moves the dock to the pending-release state with PendLiberarAndenDescargaPorAnden
        ' instead of releasing it. It returns True only when that call sets no Err.
        Dim objAndenPatio As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim blnLibera As Object = False

        objAndenPatio.PendLiberarAndenDescargaPorAnden(CLng(CDbl(txtIDBodega.Text)), txtIDAnden.Text, lblUsuario.Text)
        If objAndenPatio.Err Then
            Common_Class.DisplayError(Me, objAndenPatio.ErrorStr, False)
        Else
            blnLibera = True
        End If

        objAndenPatio = Nothing

        Return blnLibera
    End Function

    'Valida si aplica el módulo de patios para liberar el andén
    Private Function VerificaAplicaModuloPatios() As Boolean
        Dim blnLibera As Object = False
        ' With rows present, the last grid column of the first row decides: "NO" releases
        ' directly, and any other text moves the dock to pending release. On the close postback
        ' these rows come from view state, since the grid is bound only on the first render.
        If DGDatos.Items.Count > 0 Then
            If DGDatos.Items(0).Cells(DGDatos.Columns.Count - 1).Text = "NO" Then
                blnLibera = LiberacionAnden()
            Else
                blnLibera = PendientePorLiberarAnden()
            End If
        Else
            ' With an empty grid there is no flag to read, so a direct release is tried first and
            ' pending release is the fallback. If the first attempt fails, its error has already
            ' been shown before the second attempt runs.
            blnLibera = LiberacionAnden()
            If blnLibera = False Then
                blnLibera = PendientePorLiberarAnden()
            End If
        End If

        Return blnLibera
    End Function

    'Borra el registro de liberación de andén
    Private Function VerificaLiberacionAnden() As Boolean
        Dim blnLibera As Object = False
        ' The warehouse/company flag from ConfiguracionBodegaCompania takes priority: "NO" always
        ' releases directly. Any other value defers to the per-row flag in the grid.
        If txtAplicaModuloPatios.Text = "NO" Then
            blnLibera = LiberacionAnden()
        Else
            blnLibera = VerificaAplicaModuloPatios()
        End If

        Return blnLibera
    End Function

    'Modifica el estado de Ingreso por documento
    Private Function ModificaEstadoDocumentoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDEstadoIngreso As Integer) As Boolean
        ' Writes a new receipt state for a whole document through Modifica with the EstadoIngreso
        ' modification type. It returns False and shows the error when Err is set.
        Dim objDocumentoIngreso As New DocumentoIngreso_Class
        Dim blnModificado As Boolean = False

        objDocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        objDocumentoIngreso.IDEstadoIngreso = _IDEstadoIngreso

        objDocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)
        If objDocumentoIngreso.Err Then
            Common_Class.DisplayError(Me, objDocumentoIngreso.ErrorStr, False)
        Else
            blnModificado = True
        End If

        objDocumentoIngreso = Nothing

        Return blnModificado
    End Function

    'Revisa si Ingreso por documento se recibio parcial o completo
    Private Function RevisaEstadoDocumentoIngreso(ByVal DetalleIngreso As DetalleIngreso_Class)
        ' Sets the document state from its line states. It first counts the document's lines, then
        ' counts those in state 3, using the IDDocumentoIngreso already set on the
        ' DetalleIngreso_Class passed in. It returns False when either count fails or when the
        ' document has no lines.
        Dim objDocumentoIngreso As New DocumentoIngreso_Class
        Dim nCuenta As Integer
        Dim nCuentaRecibido As Integer
        Dim blnModificado As Boolean = False

        'Los documentos recibidos, recibido parcialmente o los documentos pendientes por recibir 
        nCuenta = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)

        If Not DetalleIngreso.Err Then
            If nCuenta > 0 Then
                ' This changes the state filter on the caller's object itself, so the second
                ' CuentaPorCondicion counts only lines in state 3; later code that reuses the
                ' object sees the new value.
                DetalleIngreso.IDEstadoIngreso = 3 'Estado Recibido 

                'Muestra documentos recibidos o recibido parcialmente
                nCuentaRecibido = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                ' 3 and 2 match EstadoIngreso.Recibido and EstadoIngreso.RecibidoParcial. Example:
                ' 5 lines with 5 received gives state 3; 5 lines with 3 received gives 2; 5 lines
                ' with 0 received also gives 2.
                If Not DetalleIngreso.Err Then
                    If nCuentaRecibido > 0 Then
                        'Revisa sí todos los folios están recibidos por completo
                        If nCuenta = nCuentaRecibido Then
                            blnModificado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, 3)
                        Else
                            blnModificado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, 2)
                        End If
                    Else
                        blnModificado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, 2)
                    End If

                Else
                    Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
                End If

            Else
                ' No lines for the document counts as a failure, so RevisaDocumentoIngreso returns
                ' False and DocumentoIngreso stops at this document.
                Common_Class.DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngreso.IDDocumentoIngreso, False)
            End If
        Else
            Common_Class.DisplayError(Me, DetalleIngreso.ErrorStr, False)
        End If

        Return blnModificado
    End Function

    'Modifica el estado de Ingreso por documento
    Private Function ModificaEstadoDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer) As Boolean
        ' Marks one line of a document as partially received, using the key pair document id plus
        ' line id.
        Dim objDetalleIngreso As New DetalleIngreso_Class
        Dim blnModificado As Boolean = False

        objDetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        objDetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        ' The literal 2 matches EstadoIngreso.RecibidoParcial; this method never writes any other
        ' line state.
        objDetalleIngreso.IDEstadoIngreso = 2 'Estado Recibido Parcial

        objDetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.EstadoIngreso)
        If objDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, objDetalleIngreso.ErrorStr, False)
        Else
            blnModificado = True
        End If

        objDetalleIngreso = Nothing
        Return blnModificado
    End Function

    'Documentos de ingreso parcial        
    Private Function RevisaDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        ' For each line of one document it compares the customs quantity with the received
        ' quantity and marks lines as partial where customs is lower. Then, only if every line
        ' succeeded, it recomputes the document state with the same DetalleIngreso_Class instance.
        Dim objDetalleIngreso As New DetalleIngreso_Class
        Dim dsDocumentoIngreso As DataSet
        Dim dtDocumentoIngreso As DataTable
        Dim rowDocumentoIngreso As DataRow
        Dim nRow As Integer = 0
        Dim intIDDetalleIngreso As Integer
        Dim dblQty As Double
        Dim blnOK As Boolean = False

        ' Selecciona is called with only IDDocumentoIngreso set, and the same object later carries
        ' that id into RevisaEstadoDocumentoIngreso.
        objDetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        dsDocumentoIngreso = objDetalleIngreso.Selecciona()

        If objDetalleIngreso.Err Then
            Common_Class.DisplayError(Me, objDetalleIngreso.ErrorStr, False)
        Else
            dtDocumentoIngreso = dsDocumentoIngreso.Tables(0)

            If dtDocumentoIngreso.Rows.Count > 0 Then
                For Each rowDocumentoIngreso In dtDocumentoIngreso.Rows
                    intIDDetalleIngreso = CInt(dtDocumentoIngreso.Rows(nRow).Item("IDDetalleIngreso"))
                    ' A null received quantity counts as 0; IIf evaluates both branches, but
                    ' reading a null column through Item gives DBNull without an error, and only
                    ' the chosen value is used.
                    dblQty = IIf(dtDocumentoIngreso.Rows(nRow).IsNull("CantidadRecibida"), 0, dtDocumentoIngreso.Rows(nRow).Item("CantidadRecibida"))
                    ' Example: received 10 and customs 8 means 8 < 10, so the line becomes
                    ' partial; received 10 and customs 10, or customs above received, leaves the
                    ' line unchanged and counts as success. A null customs quantity counts as 0,
                    ' so any positive received quantity marks the line partial.
                    If CDbl(IIf(dtDocumentoIngreso.Rows(nRow).IsNull("CantidadAduana"), 0, dtDocumentoIngreso.Rows(nRow).Item("CantidadAduana"))) < dblQty Then
                        'Cambia estado del DetalleIngreso: Pendiente Por Recibir ó Recibido Parcial
                        blnOK = ModificaEstadoDetalleIngreso(_IDDocumentoIngreso, intIDDetalleIngreso)
                    Else
                        blnOK = True
                    End If

                    ' The first failed update stops the loop. Lines updated before it keep their
                    ' new state, and the document state is not recomputed because blnOK is False.
                    If blnOK = False Then Exit For
                    nRow += 1
                Next
            Else
                ' A document with no lines leaves blnOK False, so the document state is not
                ' touched and the caller stops.
                Common_Class.DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & objDetalleIngreso.IDDocumentoIngreso, False)
            End If
        End If

        'Cambia el estado al documento ingreso
        If blnOK = True Then blnOK = RevisaEstadoDocumentoIngreso(objDetalleIngreso)

        objDetalleIngreso = Nothing
        If Not dsDocumentoIngreso Is Nothing Then
            dsDocumentoIngreso.Dispose()
            dsDocumentoIngreso = Nothing
        End If
        If Not dtDocumentoIngreso Is Nothing Then
            dtDocumentoIngreso.Dispose()
            dtDocumentoIngreso = Nothing
        End If


        Return blnOK
    End Function

    'Obtención de documentos con ingreso parcial
    Private Function DocumentoIngreso()
        ' Walks every document linked to the reception and runs RevisaDocumentoIngreso on each.
        ' For each success it records the document id and its transport reception id for later
        ' notification. It returns the result of the last document checked, so True means every
        ' document succeeded.
        Dim objRecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim dsRecepcionDoctoIngreso As DataSet
        Dim dtRecepcionDoctoIngreso As DataTable
        Dim dtDocumentoIngreso As DataTable
        Dim rowRecepcionDoctoIngreso As DataRow
        Dim nRow As Integer = 0
        Dim strIDDocumentoIngreso As String
        Dim blnOK As Boolean = False

        ' SeleccionaXRecepcion is keyed by the reception id alone, so every document of the
        ' reception is processed.
        objRecepcionDoctoIngreso.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dsRecepcionDoctoIngreso = objRecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        If objRecepcionDoctoIngreso.Err Then
            Common_Class.DisplayError(Me, objRecepcionDoctoIngreso.ErrorStr, False)
        Else
            dtRecepcionDoctoIngreso = dsRecepcionDoctoIngreso.Tables(0)

            If dtRecepcionDoctoIngreso.Rows.Count > 0 Then
                For Each rowRecepcionDoctoIngreso In dtRecepcionDoctoIngreso.Rows
                    'Revisa el estado de cada Documento Ingreso
                    strIDDocumentoIngreso = dtRecepcionDoctoIngreso.Rows(nRow).Item("IDDocumentoIngreso")
                    ' On the first failing document the loop exits. Earlier documents have already
                    ' had their states written and their ids recorded, and nothing is undone.
                    blnOK = RevisaDocumentoIngreso(strIDDocumentoIngreso)
                    If Not blnOK Then Exit For

                    nRow += 1
                    ' The id is added only after its document checked out, and the matching
                    ' reception id is added right after, so the two lists always grow together.
                    arrayIDDocumentoIngreso.Add(strIDDocumentoIngreso)
                    objRecepcionDoctoIngreso.IDDocumentoIngreso = strIDDocumentoIngreso
                    dsRecepcionDoctoIngreso = objRecepcionDoctoIngreso.SeleccionaBuscaDocIngreso()
                    dtDocumentoIngreso = dsRecepcionDoctoIngreso.Tables(0)
                    ' Takes the first row of SeleccionaBuscaDocIngreso; an empty result would
                    ' throw here. The dataset variable is replaced on each pass, but the loop
                    ' still enumerates the table captured before the loop, so the iteration is
                    ' unaffected.
                    arrayIDRecepcionTransporte.Add(dtDocumentoIngreso.Rows(0).Item("IDRecepcionTransporte"))
                    dtDocumentoIngreso = Nothing

                Next
            Else
                Common_Class.DisplayError(Me, "Falta información en la entidad RecepcionDoctoIngreso para el IDRecepcion, IDDocumentoIngreso " & objRecepcionDoctoIngreso.IDRecepcionTransporte & objRecepcionDoctoIngreso.IDDocumentoIngreso, False)
            End If
        End If

        If Not dsRecepcionDoctoIngreso Is Nothing Then
            dsRecepcionDoctoIngreso.Dispose()
            dsRecepcionDoctoIngreso = Nothing
        End If
        If Not dtRecepcionDoctoIngreso Is Nothing Then
            dtRecepcionDoctoIngreso.Dispose()
            dtRecepcionDoctoIngreso = Nothing
        End If

        Return blnOK
    End Function

    'Se consulta la bandera de DesgloseFactura
    Private Function validaDesgloseFactura() As String
        'Si se tiene activo el desglose de factura no se genera la interfaz QAD ó se libera el andén
        Dim resultadoDesgloseFactura As String = "NO"
        ' Returns "SI" when at least one document of this reception has a document type whose
        ' ingress configuration for this warehouse and company has DesgloseFactura = "SI" and that
        ' still has detail rows in the reception. Otherwise it returns "NO".
        Dim docIngreso As String
        Dim tipoIngreso As Integer

        Dim DBNew As New DBNew_Class
        Dim dsRecibo As DataSet
        Dim SQLSelect As String = Nothing

        Try
            'Primero obtenemos el tipo de ingreso y doc ingreso para poder consultar la configuracion de ingreso
            SQLSelect = "SELECT DISTINCT R.IDDocumentoIngreso,D.IDTipoIngreso FROM"
            SQLSelect += " RecepcionDetIngreso R"
            SQLSelect += "	 INNER JOIN DocumentoIngreso D on R.IDDocumentoIngreso = D.IDDocumentoIngreso"
            ' Single quotes in the reception id are doubled before being concatenated into the SQL
            ' text; the same is done for every user-supplied value in the queries below.
            SQLSelect += " WHERE R.IDRecepcionTransporte = '" & Replace(txtIDRecepcion.Text.Trim, "'", "''") & "'"
            dsRecibo = DBNew.ObtienConsulta(SQLSelect)

            If dsRecibo.Tables(0).Rows.Count > 0 Then

                'Debido a que puede tener varios DocIngreso con diferentes tipos de ingreso
                For Each Rvw As DataRow In dsRecibo.Tables(0).Rows
                    docIngreso = Rvw.Item("IDDocumentoIngreso").ToString
                    ' The type id is stored as an Integer, so it goes into the next query as
                    ' digits without escaping.
                    tipoIngreso = Rvw.Item("IDTipoIngreso").ToString

                    'Se consulta que permita desglose factura
                    If DBNew.ObtienePrimerDato("select DesgloseFactura from ConfiguracionIngreso where IDBodega = '" & Replace(txtIDBodega.Text.Trim, "'", "''") & "' and IDCompania = '" & Replace(txtCompaniaID.Text.Trim, "'", "''") & "' and IDTipoIngreso = '" & tipoIngreso & "'") = "SI" Then
                        'El documento de transporte debe permitir descargas parciales
                        If CInt(DBNew.ObtienePrimerDato("select count(*) from RecepcionDetIngreso where IDRecepcionTransporte = '" & Replace(txtIDRecepcion.Text.Trim, "'", "''") & "' and IDDocumentoIngreso = '" & Replace(docIngreso, "'", "''") & "'")) > 0 Then
                            resultadoDesgloseFactura = "SI"
                        End If
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any exception, including a failed query or a missing column, gives "NO", which sends
            ' the close flow down the normal receipt path instead of the breakdown page.
            resultadoDesgloseFactura = "NO"
        End Try

        Return resultadoDesgloseFactura
    End Function

    ''' <summary>
    ''' Runs when either close button is pressed. If invoice breakdown applies, it only redirects to
    ''' the auxiliary data page. Otherwise it updates document states first; if that fails it stops,
    ''' leaving the shown errors. If it succeeds, it exports and redirects, optionally releasing the
    ''' dock on the way.
    ''' </summary>
    Private Sub ExcepcionesAcuseRecibo()
        'Obtiene la bandera del proyecto
        Dim strProyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Select Case validaDesgloseFactura()
            Case "NO"
                ' Every update of line and document states finishes before any dock change or
                ' export, so a failure here means no dock release, no interface call and no
                ' redirect.
                If DocumentoIngreso() Then
                    ' In this branch the dock is released before the export. If the release fails,
                    ' Interfaz, the notifications and the redirect are all skipped, and the page
                    ' stays with the error shown.
                    If txtLibera.Text = "SI" Then
                        'Libera anden
                        If VerificaLiberacionAnden() Then
                            Interfaz()
                            Call ObtenerIDDocIngParaNotif()
                            If txtAplicaModuloPatios.Text = "NO" Then
                                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en la liberación del andén", False)
                            Else
                                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en el cambio a estado pendiente por liberar el andén", False)
                            End If
                            ' Response.Redirect ends the current response, so it is the last step
                            ' of this path.
                            Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=SI")
                        End If
                    Else
                        Interfaz()
                        Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=NO")
                    End If
                End If
            ' The breakdown case sends warehouse, reception and dock ids to the auxiliary data
            ' page and leaves states, dock and export untouched.
            Case "SI"
                'Si se tiene activo el desglose de factura no se genera la interfaz QAD ó se libera el andén
                Response.Redirect("/LORSANIX/Entradas/ent_DatosAuxiliares.aspx?IDBodega=" & txtIDBodega.Text.ToString & "&IDRecepcionTransporte=" & txtIDRecepcion.Text & "&IDAnden=" & txtIDAnden.Text.ToString)
            Case Else
                ' Same steps as the "NO" case except that Interfaz runs before the dock release,
                ' so documents are exported even when the release fails.
                If DocumentoIngreso() Then
                    If txtLibera.Text = "SI" Then
                        Interfaz()
                        'Libera anden
                        If VerificaLiberacionAnden() Then
                            Call ObtenerIDDocIngParaNotif()
                            If txtAplicaModuloPatios.Text = "NO" Then
                                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en la liberación del andén", False)
                            Else
                                Common_Class.DisplayMsg(Me, "Acuse de recibo", "Exito en el cambio a estado pendiente por liberar el andén", False)
                            End If
                            Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=SI")
                        End If
                    Else
                        Interfaz()
                        Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=NO")
                    End If
                End If
        End Select

    End Sub

    'Crea las notificaciones para liberacion anden con descarga total
    Private Sub ObtenerIDDocIngParaNotif()
        ' Sends one notification per document recorded by DocumentoIngreso, pairing entry i of
        ' each list with the current warehouse id.
        Dim objIDDocIng As New ent_AcuseRecibo
        Dim intContador As Integer = 0

        ' With no recorded documents, Count - 1 is -1 and the loop does not run.
        For intContador = 0 To arrayIDDocumentoIngreso.Count - 1
            objIDDocIng.MandarNotificacion(arrayIDDocumentoIngreso(intContador), txtIDBodega.Text.Trim, arrayIDRecepcionTransporte(intContador))
        Next

        objIDDocIng = Nothing
        ' Both lists are set to Nothing afterwards, so any later use of them in the same request
        ' would need them to be recreated first.
        arrayIDDocumentoIngreso = Nothing
        arrayIDRecepcionTransporte = Nothing

    End Sub

    ''' <summary>
    ''' Needs txtIDBodega and txtCompaniaID already filled by IniciaCamposGrid. On success it saves
    ''' the yard-module flag into txtAplicaModuloPatios and only then loads the grid; on failure the
    ''' grid is never bound.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim objConfiguracionBodegaCompania As New ConfiguracionBodegaCompania_Class

        objConfiguracionBodegaCompania.IDBodega = txtIDBodega.Text
        objConfiguracionBodegaCompania.IDCompania = txtCompaniaID.Text
        objConfiguracionBodegaCompania.SeleccionaProceso()
        If objConfiguracionBodegaCompania.Err Then
            Common_Class.DisplayError(Me, objConfiguracionBodegaCompania.ErrorStr, False)
        Else
            txtAplicaModuloPatios.Text = objConfiguracionBodegaCompania.AplicaModuloPatios
            refreshGrid()
        End If

        objConfiguracionBodegaCompania = Nothing
    End Sub

    Private Sub OcultaMuestraCampos()
        ' In Visual Basic, comparing a String with Nothing treats Nothing as "", so both an empty
        ' and a missing value hide the label/box pair. Example: "" hides the pair, and "ABC123"
        ' shows it.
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

    'Inicializa los campos del encabezado del grid
    Private Sub IniciaCamposGrid()
        ' Fills the header boxes from the reception found by its key, then sets label visibility
        ' and loads the configuration and the grid. A lookup error stops the chain, so the rest of
        ' the page stays empty.
        Dim objRecepcionTransporte As New RecepcionTransporte_Class
        Dim dsRecepcionTransporte As DataSet

        objRecepcionTransporte.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        objRecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If objRecepcionTransporte.Err Then
            Common_Class.DisplayError(Me, objRecepcionTransporte.ErrorStr, False)
        Else
            txtIDBodega.Text = objRecepcionTransporte.IDBodega
            txtNombreBodega.Text = objRecepcionTransporte.NombreBodega
            txtCompaniaID.Text = objRecepcionTransporte.IDCompania
            txtCompaniaDesc.Text = objRecepcionTransporte.NombreCompania
            txtIDAnden.Text = objRecepcionTransporte.IDAnden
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
            ' Must run after the assignments above, since visibility is decided from the text just
            ' loaded.
            Call OcultaMuestraCampos()
            Call ConfiguracionBodegaCompania()
        End If

        objRecepcionTransporte = Nothing
    End Sub

    Private Sub Inicializa()
        ' Without an IDRecepcion query parameter the id box ends up empty, and every later query
        ' uses an empty reception id.
        txtIDRecepcion.Text = Page.Request.QueryString.Get("IDRecepcion")
        IniciaCamposGrid()
    End Sub

    'Valida permiso de acceso a la aplicación por usuario
    Private Sub ValidaPermisos()
        ' Runs on every request, including postbacks, before any other page work; a failed check
        ' redirects away, and Response.Redirect ends the response there.
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks EliminaCookie runs before Valida is called.
        If Page.IsPostBack Then objSeguridad.EliminaCookie(Page)
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 19, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If
        objSeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Page.IsPostBack Then
            lblUsuario.Text = User.Identity.Name
            ' The page path serves as the report name under which each user's column configuration
            ' is stored, for example "/LORSANIX/Entradas/ent_ReporteAcuseRecibo.aspx".
            txtNombreReporte.Text = Page.Request.Url.AbsolutePath.ToString
            ' Inicializa starts the whole first-render chain: header fields, label visibility,
            ' configuration, grid binding, totals and column layout.
            Inicializa()
        End If
    End Sub

    ''' <summary>
    ''' DataGrid binds the header first, then each data row, then the footer, and this order is what
    ''' lets the header reset the totals, CeldaGrid add to them and the footer print them.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtTotalCantidadImportada.Text = 0
                txtTotalCantidadPedida.Text = 0
                txtTotalCantidadRecibida.Text = 0
                txtTotalCantidadAduana.Text = 0
                txtTotalPeso.Text = 0
                txtTotalVolumen.Text = 0
            Case ListItemType.Item
                Call CeldaGrid(e)
            Case ListItemType.AlternatingItem
                Call CeldaGrid(e)
            Case ListItemType.Footer
                ' Items.Count at footer time includes every bound data row, but not the header or
                ' the footer.
                e.Item.Cells(0).Text = "Registros: "
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                If e.Item.Cells(9).Visible Or e.Item.Cells(10).Visible Or e.Item.Cells(11).Visible Or e.Item.Cells(12).Visible Or e.Item.Cells(13).Visible Or e.Item.Cells(PATIOSNoVisible).Visible Then
                    e.Item.Cells(2).Text = "Total: "
                End If
                ' Totals are read back from the text boxes and rounded again to nDECIMALES places
                ' for display; cell 14 shows the volume total.
                e.Item.Cells(9).Text = Math.Round(CDbl(txtTotalCantidadImportada.Text), nDECIMALES)
                e.Item.Cells(10).Text = Math.Round(CDbl(txtTotalCantidadPedida.Text), nDECIMALES)
                e.Item.Cells(11).Text = Math.Round(CDbl(txtTotalCantidadRecibida.Text), nDECIMALES)
                e.Item.Cells(12).Text = Math.Round(CDbl(txtTotalCantidadAduana.Text), nDECIMALES)
                e.Item.Cells(13).Text = Math.Round(CDbl(txtTotalPeso.Text), nDECIMALES)
                e.Item.Cells(PATIOSNoVisible).Text = Math.Round(CDbl(txtTotalVolumen.Text), nDECIMALES)
        End Select
    End Sub

    ''' <summary>
    ''' Both close buttons share this handler, so they behave the same way.
    ''' </summary>
    Private Sub cmdCerrar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCerrar.ServerClick, cmdCerrar2.ServerClick
        Call ExcepcionesAcuseRecibo()
    End Sub

#Region "Enumeraciones"

    ''' <summary>
    ''' Values 2 and 3 match the literal state codes written by ModificaEstadoDetalleIngreso and
    ''' RevisaEstadoDocumentoIngreso.
    ''' </summary>
    Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum

#End Region

End Class
