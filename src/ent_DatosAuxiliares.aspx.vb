' Lets a user split each received line of a reception into per-invoice rows of
' DesgloseIngresoFactura, edit their quantities, amounts and QR codes, and then close the
' reception and release the dock (andén). On the first load the page checks permissions, reads its
' context from the query string, rebuilds the split rows and binds them to DGDatos. cmdModificar
' saves grid edits through modificar. cmdLiberaAnden chains validaFacturas, validaGrid, modificar
' and ComparaRecepcion, updates document states, notifies customers and hands off to
' ExcepcionesAcuseRecibo, which exports, archives, releases and then deletes the split rows.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration.ConfigurationSettings
#End Region

''' <summary>
''' The page keeps its working context in controls rather than fields. txtIDRecepcion,
''' txtIDCompania, txtIDBodega, txtIDAnden, txtAplicaModuloPatios and lblUsuario are filled on the
''' first load and carried across postbacks by the controls' own state. Almost every method below
''' reads them directly instead of taking parameters.
''' </summary>
Public Class ent_DatosAuxiliares
    Inherits System.Web.UI.Page
#Region "Declaraciones"
    ''' <summary>
    ''' ValidaVerificacion joins these two values as "1,13" into ConjuntoCls.ListaTipoTarea, so
    ''' changing a number here changes which pallet tasks block the acknowledgement.
    ''' </summary>
    Public Enum TipoTarea
        PorVerificarConjunto = 1
        PreverificacionConjunto = 13
    End Enum
    ''' <summary>
    ''' RevisaEstadoDocumentoIngreso writes Recibido or RecibidoParcial onto the document.
    ''' PorRecibir is not used by name, although cmdLiberaAnden compares the stored state with the
    ''' literal 1.
    ''' </summary>
    Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum
#End Region

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#Region "Procedimientos"
    ''' <summary>
    ''' Doubles each single quote so the value stays inside the '...' literal it is concatenated
    ''' into; for example D'1 becomes D''1. Strings from the grid, controls and query results pass
    ''' through here before they reach SQL, while company IDs are converted with CLng instead.
    ''' </summary>
    Private Function SqlTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Sends each document returned by the SeleccionaXRecepcionTerminadaDoctoIngreso query for the
    ''' reception through the DocumentoIngresoExportacion interface, one document at a time. A
    ''' failure on one document is shown, and the loop then moves on to the next document, so one
    ''' failing document does not stop the others.
    ''' </summary>
    Private Sub Interfaz()
        Dim InterfazCls As New Interfaz_Class
        Dim RecepcionCls As New RecepcionDoctoIngreso_Class
        Dim ds As DataSet
        Dim dr As DataRow
        Dim Cont As Integer

        RecepcionCls.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        ds = RecepcionCls.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcionTerminadaDoctoIngreso)

        For Each dr In ds.Tables(0).Rows
            InterfazCls.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, dr("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
            If InterfazCls.Err Then
                ' The first attempt can be followed by up to five retries, each after a two-second
                ' pause. A document can therefore take six calls and about ten seconds before its
                ' error is shown.
                For Cont = 0 To 4
                    ' Only errors whose text contains one of these busy, deadlock or timeout
                    ' messages are retried. Any other error, including one that appears during a
                    ' retry, ends the retry loop at once with Err still set.
                    If InStr(InterfazCls.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(InterfazCls.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(InterfazCls.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                        System.Threading.Thread.Sleep(2000)
                        InterfazCls.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, dr("IDDocumentoIngreso"), txtIDRecepcion.Text.Trim)
                        If Not InterfazCls.Err Then
                            Exit For
                        End If
                    Else
                        Exit For
                    End If
                Next
                ' Err here reflects the last attempt, so a document that succeeded on a retry
                ' shows no error.
                If InterfazCls.Err Then
                    DisplayError(Me, InterfazCls.ErrorStr)
                End If
            End If
        Next

        InterfazCls = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies each row's bound cell texts into the template TextBoxes of cells 11 to 16, so the
    ''' user starts editing from the stored values. modificar and validaGrid later read these boxes
    ''' back: box 11 as the invoice to assign, box 12 as the quantity, boxes 13 to 15 as Importe,
    ''' IVA and IEPS, and box 16 as Nota1. refreshGrid calls this after each rebind, so any unsaved
    ''' or rejected entry is then replaced by the stored values.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim Cont As Long
        Dim Dato As TextBox
        ' Controls(1) is taken as the TextBox inside each template cell. The conversion happens on
        ' assignment to Dato, so a cell whose second control is not a TextBox throws here.
        For Cont = 0 To DGDatos.Items.Count - 1
            'cantidad Recibida
            Dato = DGDatos.Items(Cont).Cells(11).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(6).Text
            ' The DataGrid renders an empty or null bound value as "&nbsp;", which would otherwise
            ' be copied into the box as text.
            If Dato.Text = "&nbsp;" Then
                Dato.Text = ""
            End If 'fin cantidad Recibida 
            'Contador de Repetición
            Dato = DGDatos.Items(Cont).Cells(12).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(5).Text
            'cantidad Aduana
            Dato = DGDatos.Items(Cont).Cells(13).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(7).Text
            'Fecha de Expiración
            Dato = DGDatos.Items(Cont).Cells(14).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(8).Text
            'Porcentaje Minimo de Vida
            Dato = DGDatos.Items(Cont).Cells(15).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(9).Text
            'Lote Proveedor
            Dato = DGDatos.Items(Cont).Cells(16).Controls(1)
            Dato.Text = DGDatos.Items(Cont).Cells(10).Text
            If Dato.Text = "&nbsp;" Then
                Dato.Text = ""
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the invoice split for the reception from scratch. It first deletes all
    ''' DesgloseIngresoFactura rows of the company and reception. It then inserts one row for each
    ''' returned line with CantidadAduana above zero whose entry type has DesgloseFactura set to
    ''' 'SI'. Page_Load runs this only on a non-postback request, so opening the page again discards
    ''' invoices, amounts and QR codes captured earlier. Any failure, such as a non-numeric company
    ''' ID in CLng, is shown and ends the rebuild part way, leaving the rows already written.
    ''' </summary>
    Private Sub InicializaFacturas()

        Dim DBCls As New DBNew_Class
        Dim dtsTmp As DataSet
        Dim dtsDocumentos As DataSet
        Dim strSQL As String = Nothing

        'Inicializa las facturas
        '***************************************************************************
        Try
            'Depurar las facturas
            strSQL = "DELETE DesgloseIngresoFactura where IDCompania = '" & CStr(CLng(txtIDCompania.Text)) & "' and IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            ' The delete must come first. Without it, each first visit would add another set of
            ' rows for the same lines, and the split totals compared later would grow with each
            ' visit.
            DBCls.EjecutaQuery(strSQL)

            ' Distinct document IDs of the reception; each document is then queried separately for
            ' its lines.
            strSQL = "select distinct IDDocumentoIngreso from RecepcionDetIngreso where idrecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            dtsDocumentos = DBCls.ObtienConsulta(strSQL)
            If dtsDocumentos.Tables(0).Rows.Count > 0 Then
                For Each DR1 As DataRow In dtsDocumentos.Tables(0).Rows
                    strSQL = "SELECT DTI.IDDocumentoIngreso,DTI.IDDetalleIngreso,DTI.CantidadAduana from RecepcionDetIngreso DTI"
                    ' The vbTab pieces supply the whitespace between clauses. Joined without them,
                    ' "DTI" and "INNER" would run together into one token and the statement would
                    ' not parse.
                    strSQL &= vbTab & "INNER JOIN DocumentoIngreso DI on DTI.IDDocumentoIngreso = DI.IDDocumentoIngreso"
                    strSQL &= vbTab & "INNER JOIN ConfiguracionIngreso CI on DI.IDTipoIngreso = CI.IDTipoIngreso "
                    strSQL &= vbTab & "and DI.IDCompania = CI.IDCompania"
                    ' Only lines with CantidadAduana above zero get a split row from this method.
                    strSQL &= " WHERE CI.DesgloseFactura = 'SI' and DI.IDDocumentoIngreso = '" & SqlTexto(DR1("IDDocumentoIngreso").ToString) & "' and DTI.IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text) & "' and DTI.CantidadAduana > 0"

                    dtsTmp = DBCls.ObtienConsulta(strSQL)
                    If dtsTmp.Tables(0).Rows.Count > 0 Then
                        For Each DR2 As DataRow In dtsTmp.Tables(0).Rows
                            ' FacturaOriginal is left out of the column list, so each new row
                            ' starts with a NULL invoice. modificar, validaPartidas and
                            ' actualizaDesgloseFactura all look for that NULL row as the line's
                            ' unassigned quantity.
                            strSQL = "INSERT INTO DesgloseIngresoFactura "
                            strSQL &= "(IDCompania,IDRecepciontransporte,IDDocumentoIngreso,IDDetalleIngreso,CantidadAduana,Fecha,IDUsuario)"
                            strSQL &= "VALUES("
                            strSQL &= "'" & CLng(txtIDCompania.Text) & "',"
                            strSQL &= "'" & SqlTexto(txtIDRecepcion.Text.Trim) & "',"
                            strSQL &= "'" & SqlTexto(DR1.Item("IDDocumentoIngreso").ToString) & "',"
                            strSQL &= "'" & SqlTexto(DR2.Item("IDDetalleIngreso").ToString) & "',"
                            strSQL &= "'" & SqlTexto(DR2.Item("CantidadAduana").ToString) & "',"
                            strSQL &= "'" & Date.Today.ToString("yyyyMMdd") & " " & TimeOfDay.ToString("HH:mm:ss") & "',"
                            strSQL &= "'" & SqlTexto(User.Identity.Name) & "')"

                            DBCls.EjecutaQuery(strSQL)

                        Next
                    End If

                Next

            End If
            'fin del if
            '***************************************************************************

        Catch ex As Exception
            DisplayError(Me, ex.Message)
        Finally
            dtsTmp = Nothing
            DBCls = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads the split rows of the reception, joined to their document, line and product. The rows
    ''' are ordered by document and line, so the rows of one line sit together in DGDatos. When the
    ''' query returns nothing, the grid is not rebound and keeps whatever it showed before.
    ''' </summary>
    Private Sub refreshGrid()

        Dim DBCls As New DBNew_Class
        Dim dtsTmp As DataSet
        Dim strSQL As String = Nothing

        Try
            strSQL = "SELECT DF.IDDocumentoIngreso,DI.IDTipoIngreso,DTI.IDDetalleIngreso,DF.CantidadAduana,DF.FacturaOriginal, "
            strSQL &= " DF.Importe, DF.IVA, DF.IEPS, DF.Nota1, DTI.IDProducto, P.Nombre, DF.CantidadRecibida"
            strSQL &= " FROM DesgloseIngresoFactura DF"
            strSQL &= vbTab & "INNER JOIN Documentoingreso DI on DF.IDDocumentoIngreso = DI.IDDocumentoIngreso "
            strSQL &= vbTab & "           AND DF.IDCompania = DI.IDCompania"
            strSQL &= vbTab & "INNER JOIN DetalleIngreso DTI on DF.IDDocumentoIngreso = DTI.IDDocumentoIngreso "
            strSQL &= vbTab & "           AND DF.IDDetalleIngreso = DTI.IDDetalleIngreso AND DF.IDCompania = DTI.IDCompania"
            strSQL &= vbTab & "INNER JOIN Producto P on DTI.IDProducto = P.IDProducto AND DTI.IDCompania = P.IDCompania"
            strSQL &= " WHERE DF.IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            strSQL &= " ORDER BY DF.IDDocumentoIngreso,DTI.IDDetalleIngreso"
            dtsTmp = DBCls.ObtienConsulta(strSQL)
            If dtsTmp.Tables(0).Rows.Count > 0 Then
                DGDatos.DataSource = dtsTmp
                DGDatos.DataBind()
                ' RecorreGrid must follow DataBind, because the TextBoxes it fills exist only
                ' after DataBind has created the items.
                RecorreGrid()
            End If
        Catch ex As Exception
            DisplayError(Me, ex.Message)
        Finally
            dtsTmp = Nothing
            DBCls = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Releases the dock through LiberaAndenSP for the page's warehouse, user and dock, and shows
    ''' the class's error text on failure. It returns True only when Err is not set after the call.
    ''' </summary>
    Private Function LiberacionAnden() As Boolean
        Dim AndenCls As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim blnEstado As Object = False
        AndenCls.LiberaAndenSP(CLng(CDbl(txtIDBodega.Text)), lblUsuario.Text.Trim, CType(txtIDAnden.Text, Integer))
        If AndenCls.Err Then
            DisplayError(Me, AndenCls.ErrorStr)
        Else
            blnEstado = True
        End If

        AndenCls = Nothing
        Return blnEstado
    End Function

    ''' <summary>
    ''' Follows the same pattern as LiberacionAnden but calls PendLiberarAndenDescargaPorAnden. The
    ''' callers' messages describe this as moving the dock to a pending-release state instead of
    ''' freeing it.
    ''' </summary>
    Private Function PendientePorLiberarAnden() As Boolean
        Dim AndenCls As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim blnEstado As Object = False
        AndenCls.PendLiberarAndenDescargaPorAnden(CLng(CDbl(txtIDBodega.Text)), CInt(txtIDAnden.Text), lblUsuario.Text)
        If AndenCls.Err Then
            DisplayError(Me, AndenCls.ErrorStr)
        Else
            blnEstado = True
        End If

        AndenCls = Nothing
        Return blnEstado
    End Function

    ''' <summary>
    ''' Chooses between releasing the dock and marking it pending when the patios module applies.
    ''' When the grid has rows, only the text of the first row's last cell decides: exactly "NO"
    ''' releases, and anything else marks the dock pending. With an empty grid it tries a release
    ''' first and falls back to pending only if the release failed; in that case the release error
    ''' has already been shown.
    ''' </summary>
    Private Function VerificaAplicaModuloPatios() As Boolean
        Dim blnEstado As Object = False
        If DGDatos.Items.Count > 0 Then
            If DGDatos.Items(0).Cells(DGDatos.Columns.Count - 1).Text = "NO" Then
                blnEstado = LiberacionAnden()
            Else
                blnEstado = PendientePorLiberarAnden()
            End If
        Else
            blnEstado = LiberacionAnden()
            If blnEstado = False Then
                blnEstado = PendientePorLiberarAnden()
            End If
        End If

        Return blnEstado
    End Function

    ''' <summary>
    ''' txtAplicaModuloPatios comes from ConfiguracionBodegaCompania on the first load. Only the
    ''' exact text "NO" releases directly. Any other value, including whatever text is left after a
    ''' failed configuration read, goes to VerificaAplicaModuloPatios.
    ''' </summary>
    Private Function VerificaLiberacionAnden() As Boolean
        Dim blnEstado As Object = False

        If txtAplicaModuloPatios.Text = "NO" Then
            blnEstado = LiberacionAnden()
        Else
            blnEstado = VerificaAplicaModuloPatios()
        End If
        Return blnEstado
    End Function

    ''' <summary>
    ''' Writes a new state for the whole document and also shows its ID in lblIdDocumentoIngreso.
    ''' After a run over several documents, the label therefore holds the last one updated. Returns
    ''' True only when Modifica leaves Err unset.
    ''' </summary>
    Private Function ModificaEstadoDocumentoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDEstadoIngreso As Integer) As Boolean
        Dim DocumentoIngresoCls As New DocumentoIngreso_Class
        Dim blnEstado As Boolean = False

        DocumentoIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        lblIdDocumentoIngreso.Text = _IDDocumentoIngreso
        DocumentoIngresoCls.IDEstadoIngreso = _IDEstadoIngreso
        DocumentoIngresoCls.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)

        If DocumentoIngresoCls.Err Then
            DisplayError(Me, DocumentoIngresoCls.ErrorStr)
        Else
            blnEstado = True
        End If

        DocumentoIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Decides the document's state from line counts on the DetalleIngreso_Class object the caller
    ''' already prepared, which must have IDDocumentoIngreso set. The function has no declared
    ''' return type, so it returns its Boolean as Object.
    ''' </summary>
    Private Function RevisaEstadoDocumentoIngreso(ByVal DetalleIngreso As DetalleIngreso_Class)


        Dim DocumentoIngresoCls As New DocumentoIngreso_Class
        Dim intTotalReg As Integer
        Dim intTotalRegEstadoRec As Integer
        Dim blnEstado As Boolean = False

        ' Total lines of the document. Zero is treated as missing data and reported, which leaves
        ' the result False.
        intTotalReg = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)
        If Not DetalleIngreso.Err Then
            If intTotalReg > 0 Then
                ' Setting IDEstadoIngreso on the caller's object filters the next count, and the
                ' value stays on that object after this function returns.
                DetalleIngreso.IDEstadoIngreso = 3 'estado aceptado
                intTotalRegEstadoRec = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If Not DetalleIngreso.Err Then
                    If intTotalRegEstadoRec > 0 Then
                        ' If every line is in that state, the document becomes Recibido; any
                        ' shortfall, including no lines at all in that state, makes it
                        ' RecibidoParcial. For example, 5 lines with 5 counted gives Recibido,
                        ' while 5 with 3 or with 0 gives RecibidoParcial.
                        If intTotalReg = intTotalRegEstadoRec Then
                            blnEstado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.Recibido)
                        Else
                            blnEstado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        blnEstado = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                    End If
                Else
                    DisplayError(Me, DetalleIngreso.ErrorStr)
                End If
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngreso.IDDocumentoIngreso)
            End If

        Else
            DisplayError(Me, DetalleIngreso.ErrorStr)
        End If

        Return blnEstado
    End Function

    ''' <summary>
    ''' Sets one line's state to the literal 2 and saves it with the EstadoIngreso modification.
    ''' That literal is the same number as EstadoIngreso.RecibidoParcial in this file.
    ''' </summary>
    Private Function ModificaEstadoDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer) As Boolean
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim blnEstado As Boolean = False
        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoCls.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngresoCls.IDEstadoIngreso = 2
        DetalleIngresoCls.Modifica(DetalleIngreso_Class.TipoModificacion.EstadoIngreso)

        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            blnEstado = True
        End If

        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Walks the document's lines and marks a line through ModificaEstadoDetalleIngreso only when
    ''' its CantidadAduana is below its CantidadRecibida, with NULLs counting as 0. The loop stops
    ''' at the first failed update. If every line passes, the document's own state is recalculated
    ''' by RevisaEstadoDocumentoIngreso on the same object. A document with no lines reports missing
    ''' data and returns False.
    ''' </summary>
    Private Function RevisaDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim dtsTmp As DataSet
        Dim dtbTmp As DataTable
        Dim Cont As Integer = 0
        Dim intIDDetalleIngreso As Integer
        Dim dblCantidadRecibida As Double
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        dtsTmp = DetalleIngresoCls.Selecciona()

        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            dtbTmp = dtsTmp.Tables(0)
            If dtbTmp.Rows.Count > 0 Then
                For Each dr As DataRow In dtbTmp.Rows
                    ' Rows are read by the Cont index, which advances once per pass of the For
                    ' Each, so within a pass it points at the same row as dr.
                    intIDDetalleIngreso = CInt(dtbTmp.Rows(Cont).Item("IDDetalleIngreso"))
                    dblCantidadRecibida = IIf(dtbTmp.Rows(Cont).IsNull("CantidadRecibida"), 0, dtbTmp.Rows(Cont).Item("CantidadRecibida"))
                    ' For example, CantidadAduana 8 against CantidadRecibida 10 updates the line.
                    ' 10 against 10, or 12 against 10, leaves the line untouched and counts as
                    ' success.
                    If CDbl(IIf(dtbTmp.Rows(Cont).IsNull("CantidadAduana"), 0, dtbTmp.Rows(Cont).Item("CantidadAduana"))) < dblCantidadRecibida Then
                        blnEstado = ModificaEstadoDetalleIngreso(_IDDocumentoIngreso, intIDDetalleIngreso)
                    Else
                        blnEstado = True
                    End If

                    If blnEstado = False Then
                        Exit For
                    End If
                    Cont += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngresoCls.IDDocumentoIngreso)
            End If
        End If
        'termino DocumentoIngreso
        If blnEstado Then
            blnEstado = RevisaEstadoDocumentoIngreso(DetalleIngresoCls)
        End If

        DetalleIngresoCls = Nothing
        ' dtbTmp is assigned only when the selection succeeded, so both objects are checked for
        ' Nothing before Dispose.
        If Not dtsTmp Is Nothing Then
            dtsTmp.Dispose()
            dtsTmp = Nothing
        End If

        If Not dtbTmp Is Nothing Then
            dtbTmp.Dispose()
            dtbTmp = Nothing
        End If

        Return blnEstado

    End Function

    ''' <summary>
    ''' Runs RevisaDocumentoIngreso for each document linked to the reception and stops at the first
    ''' one that fails. Like RevisaEstadoDocumentoIngreso, it has no declared return type and
    ''' returns its Boolean as Object. An empty document list reports missing data and returns
    ''' False.
    ''' </summary>
    Private Function DocumentoIngreso()
        Dim RecepcionCls As New RecepcionDoctoIngreso_Class
        Dim dtsTmp As DataSet
        Dim dtbTmp As DataTable
        Dim Cont As Integer = 0
        Dim strIDDocumentoIngreso As String
        Dim blnEstado As Boolean = False

        RecepcionCls.IDRecepcionTransporte = txtIDRecepcion.Text.Trim
        dtsTmp = RecepcionCls.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        If RecepcionCls.Err Then
            DisplayError(Me, RecepcionCls.ErrorStr)
        Else
            dtbTmp = dtsTmp.Tables(0)
            If dtbTmp.Rows.Count > 0 Then
                For Each dr As DataRow In dtbTmp.Rows
                    strIDDocumentoIngreso = dtbTmp.Rows(Cont).Item("IDDocumentoIngreso")
                    blnEstado = RevisaDocumentoIngreso(strIDDocumentoIngreso)
                    If blnEstado = False Then
                        Exit For
                    End If
                    Cont += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad RecepcionDoctoIngreso para el IDRecepcion, IDDocumentoIngreso " & RecepcionCls.IDRecepcionTransporte & RecepcionCls.IDDocumentoIngreso)
            End If
        End If

        If Not dtsTmp Is Nothing Then
            dtsTmp.Dispose()
            dtsTmp = Nothing
        End If

        If Not dtbTmp Is Nothing Then
            dtbTmp.Dispose()
            dtbTmp = Nothing
        End If

        Return blnEstado

    End Function

    ''' <summary>
    ''' Closes the reception without the invoice checks that cmdLiberaAnden runs. Document states
    ''' are updated first, and the interface is sent only on success. With txtLibera "SI", it then
    ''' releases the dock or marks it pending, and it redirects with Libera=SI only when that step
    ''' succeeds. Otherwise it sends the interface and redirects with Libera=NO without touching the
    ''' dock.
    ''' </summary>
    Private Sub ControlaAcuseRecibo()
        Dim blnEstado As Boolean
        blnEstado = DocumentoIngreso()
        If blnEstado Then
            If txtLibera.Text = "SI" Then
                Interfaz()
                If VerificaLiberacionAnden() Then
                    If txtAplicaModuloPatios.Text = "NO" Then
                        DisplayMsg(Me, "Acuse de recibo", "Exito en la liberación del andén")
                    Else
                        DisplayMsg(Me, "Acuse de recibo", "Exito en el cambio a estado pendiente por liberar el andén")
                    End If

                    Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=SI")
                End If
            Else
                Interfaz()
                Response.Redirect("/LORSANIX/Entradas/ent_AcuseRecibo.aspx?Libera=NO")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the next number from the SecDoctoIngresoAlternativo sequence for the page's warehouse
    ''' and company and returns it through the ByRef argument.
    ''' </summary>
    Private Function SecuenciaDocumentoAlternativo(ByVal sProyecto As String, ByRef _DocumentoAlternativo As String) As Boolean
        Dim SecuenciaCls As New Secuencia_Class(Secuencia_Class.Entidad.SecDoctoIngresoAlternativo)
        Dim blnEstado As Boolean = False

        SecuenciaCls.IDBodega = CLng(txtIDBodega.Text)
        SecuenciaCls.IDCompania = CLng(txtIDCompania.Text)

        _DocumentoAlternativo = SecuenciaCls.GeneraSecuencia()
        If Not SecuenciaCls.Err Then
            ' Mid with start 10 keeps the text from the tenth character on, so a 15-character
            ' sequence value keeps its last 6 characters. On error, the raw value already written
            ' to the ByRef argument is left as it is.
            _DocumentoAlternativo = Mid(_DocumentoAlternativo, 10)
            blnEstado = True
        Else
            DisplayError(Me, SecuenciaCls.ErrorStr)
        End If

        SecuenciaCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Loads one detail line with SeleccionaProceso, then saves only a new FacturaOriginal through
    ''' the FacturaOriginal modification. A failed load ends the function before anything is
    ''' written.
    ''' </summary>
    Private Function ModificaDatosDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _FacturaOriginal As String) As Boolean
        ' NameValueCollection.GetValues returns Nothing when strProyecto is missing from
        ' appSettings. GetValue(0) then throws before any database work.
        Dim _sProyecto As String = CStr(AppSettings.GetValues("strProyecto").GetValue(0))
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoCls.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngresoCls.SeleccionaProceso()
        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            DetalleIngresoCls.FacturaOriginal = _FacturaOriginal
            'Modificar la tabla de detalleIngreso
            DetalleIngresoCls.Modifica(DetalleIngreso_Class.TipoModificacion.FacturaOriginal)
            If DetalleIngresoCls.Err Then
                DisplayError(Me, DetalleIngresoCls.ErrorStr)
            Else
                blnEstado = True
            End If
        End If


        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Only two projects write data. VELLERA saves without a remision, and LANLATIX generates one
    ''' when _Remision is empty. For any other strProyecto value, blnEstado stays False and nothing
    ''' is saved.
    ''' </summary>
    Private Function ModificaDatosDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _FacturaOriginal As String, ByVal _Importe As Double, ByVal _IVA As Double, ByVal _IEPS As Double, ByVal _RelojChecador As String, ByRef _Remision As String) As Boolean
        ' Same appSettings read as the three-argument overload; here the project name picks the
        ' branch below.
        Dim _sProyecto As String = CStr(AppSettings.GetValues("strProyecto").GetValue(0))
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoCls.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngresoCls.SeleccionaProceso()
        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            If _sProyecto = "VELLERA" Then
                blnEstado = True
            Else
                If _sProyecto = "LANLATIX" Then
                    'generando remision. Campo DocumentoAlternativo
                    If _Remision = Nothing Then
                        ' _Remision is ByRef, so a number generated here flows back to the caller.
                        ' The = Nothing test above is also true for an empty string under Visual
                        ' Basic string comparison.
                        blnEstado = SecuenciaDocumentoAlternativo(_sProyecto, _Remision)
                    Else
                        blnEstado = True
                    End If
                End If
            End If
            If blnEstado Then
                'asignando remision al objeto DetalleIngresoCls
                DetalleIngresoCls.DocumentoAlternativo = _Remision
                ' DocumentoAlternativo is assigned even when _Remision is Nothing. That happens on
                ' the VELLERA branch when the caller had no number yet.
                DetalleIngresoCls.FacturaOriginal = _FacturaOriginal
                DetalleIngresoCls.Importe = _Importe
                DetalleIngresoCls.IVA = _IVA
                DetalleIngresoCls.IEPS = _IEPS
                DetalleIngresoCls.Nota1 = _RelojChecador
                'Modificar la tabla de detalleIngreso
                DetalleIngresoCls.Modifica(DetalleIngreso_Class.TipoModificacion.DatosFacturaOriginal)
                If DetalleIngresoCls.Err Then
                    DisplayError(Me, DetalleIngresoCls.ErrorStr)
                Else
                    blnEstado = True
                End If
            End If
        End If

        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Writes invoice data to the lines of a document that the SeleccionaPorDocumentoRecibido query
    ''' returns. Only lines with CantidadAduana above zero and no DocumentoAlternativo yet are
    ''' written; the rest count as success. After the loop, the document state is recalculated the
    ''' same way as in RevisaDocumentoIngreso.
    ''' </summary>
    Private Function ModificaDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDTipoIngreso As Integer, ByVal _FacturaOriginal As String, ByVal _Importe As Double, ByVal _IVA As Double, ByVal _IEPS As Double, ByVal _RelojChecador As String) As Boolean
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim dtsTmp As DataSet
        Dim dtbTmp As DataTable
        Dim Cont As Integer = 0
        Dim intIDDetalleIngreso As Integer
        Dim strRemision As String
        Dim strDocumentoAlternativo As String = Nothing
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        dtsTmp = DetalleIngresoCls.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaPorDocumentoRecibido)

        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            dtbTmp = dtsTmp.Tables(0)
            If dtbTmp.Rows.Count > 0 Then
                For Each dr As DataRow In dtbTmp.Rows
                    intIDDetalleIngreso = CInt(dtbTmp.Rows(Cont).Item("IDDetalleIngreso"))
                    ' IIf evaluates both arguments; reading the DBNull item does not throw, and
                    ' IsNull picks Nothing for the test below.
                    strRemision = IIf(dtbTmp.Rows(Cont).IsNull("DocumentoAlternativo"), Nothing, dtbTmp.Rows(Cont).Item("DocumentoAlternativo"))
                    'Para que le genere secuencia de DocumentoAlternativo si la cantidad aduana es mayor a 0
                    If CDbl(IIf(dtbTmp.Rows(Cont).IsNull("CantidadAduana"), 0, dtbTmp.Rows(Cont).Item("CantidadAduana"))) > 0 Then
                        If strRemision = Nothing Then
                            ' strDocumentoAlternativo is declared once outside the loop and passed
                            ' ByRef. The first line that needs a remision therefore generates it,
                            ' and the later lines of the document reuse the same value.
                            blnEstado = ModificaDatosDetalleIngreso(_IDDocumentoIngreso, intIDDetalleIngreso, _FacturaOriginal, _Importe, _IVA, _IEPS, _RelojChecador, strDocumentoAlternativo)
                        Else
                            blnEstado = True
                        End If
                    Else
                        blnEstado = True
                    End If
                    If blnEstado = False Then
                        Exit For
                    End If
                    Cont += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngresoCls.IDDocumentoIngreso)
            End If
        End If
        'termino DocumentoIngreso
        If blnEstado Then
            blnEstado = RevisaEstadoDocumentoIngreso(DetalleIngresoCls)
        End If
        If Not dtsTmp Is Nothing Then
            dtsTmp.Dispose()
            dtsTmp = Nothing
        End If

        If Not dtbTmp Is Nothing Then
            dtbTmp.Dispose()
            dtbTmp = Nothing
        End If
        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Looks up split data for the document and invoice with SeleccionaDesglose(0, 0). It copies
    ''' the first row's reception, line and document IDs onto the detail object, and the For Each
    ''' exits after that first row.
    ''' </summary>
    Private Function ModificaDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _FacturaOriginal As String, ByVal _Importe As Double, ByVal _IVA As Double, ByVal _IEPS As Double, ByVal _RelojChecador As String) As Boolean

        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim dtsTmp As DataSet
        Dim dtbTmp As DataTable
        Dim Cont As Integer = 0
        Dim intIDDetalleIngreso As Integer
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoCls.FacturaOriginal = _FacturaOriginal
        dtsTmp = DetalleIngresoCls.SeleccionaDesglose(0, 0)

        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            dtbTmp = dtsTmp.Tables(0)
            If dtbTmp.Rows.Count > 0 Then
                For Each dr As DataRow In dtbTmp.Rows
                    DetalleIngresoCls.IDRecepcionTransporte = dtbTmp.Rows(Cont).Item("IDRecepcionTransporte")
                    intIDDetalleIngreso = CInt(dtbTmp.Rows(Cont).Item("IDDetalleIngreso"))
                    DetalleIngresoCls.IDDocumentoIngreso = dtbTmp.Rows(Cont).Item("IDDocumentoIngreso")
                    Exit For
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngresoCls.IDDocumentoIngreso)
            End If
        End If
        'termino DocumentoIngreso
        If blnEstado Then
            blnEstado = RevisaEstadoDocumentoIngreso(DetalleIngresoCls)
        End If
        If Not dtsTmp Is Nothing Then
            dtsTmp.Dispose()
            dtsTmp = Nothing
        End If

        If Not dtbTmp Is Nothing Then
            dtbTmp.Dispose()
            dtbTmp = Nothing
        End If

        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Replaces the invoice on each line of the document that currently carries _FacturaOriginal
    ''' with _FacturaOriginalAux. It works one line at a time through the three-argument
    ''' ModificaDatosDetalleIngreso and stops at the first failure. When no lines match, it reports
    ''' missing data and returns False.
    ''' </summary>
    Private Function ModificaDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _FacturaOriginal As String, ByVal _FacturaOriginalAux As String) As Boolean
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim dtsTmp As DataSet
        Dim dtbTmp As DataTable
        Dim Cont As Integer = 0
        Dim intIDDetalleIngreso As Integer
        Dim blnEstado As Boolean = False

        DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngresoCls.FacturaOriginal = _FacturaOriginal
        dtsTmp = DetalleIngresoCls.Selecciona(DetalleIngreso_Class.OpcionConsulta.SeleccionaDatosXFacturaOriginal)

        If DetalleIngresoCls.Err Then
            DisplayError(Me, DetalleIngresoCls.ErrorStr)
        Else
            dtbTmp = dtsTmp.Tables(0)
            If dtbTmp.Rows.Count > 0 Then
                For Each dr As DataRow In dtbTmp.Rows
                    intIDDetalleIngreso = CInt(dtbTmp.Rows(Cont).Item("IDDetalleIngreso"))
                    blnEstado = ModificaDatosDetalleIngreso(_IDDocumentoIngreso, intIDDetalleIngreso, _FacturaOriginalAux)
                    If blnEstado = False Then
                        Exit For
                    End If
                    Cont += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngresoCls.IDDocumentoIngreso)
            End If
        End If

        If Not dtsTmp Is Nothing Then
            dtsTmp.Dispose()
            dtsTmp = Nothing
        End If

        If Not dtbTmp Is Nothing Then
            dtbTmp.Dispose()
            dtbTmp = Nothing
        End If

        DetalleIngresoCls = Nothing

        Return blnEstado

    End Function

    ''' <summary>
    ''' Reads the warehouse-company configuration and keeps only AplicaModuloPatios, which
    ''' VerificaLiberacionAnden and ExcepcionesAcuseRecibo later compare with "NO". On error, the
    ''' text box keeps its previous value.
    ''' </summary>
    Private Sub ConfiguracionBodegaCompania()
        Dim ConfiguracionBodegaCompaniaCls As New ConfiguracionBodegaCompania_Class

        ConfiguracionBodegaCompaniaCls.IDBodega = CLng(txtIDBodega.Text)
        ConfiguracionBodegaCompaniaCls.IDCompania = CLng(txtIDCompania.Text)
        ConfiguracionBodegaCompaniaCls.SeleccionaProceso()

        If ConfiguracionBodegaCompaniaCls.Err Then
            DisplayError(Me, ConfiguracionBodegaCompaniaCls.ErrorStr)
        Else
            txtAplicaModuloPatios.Text = ConfiguracionBodegaCompaniaCls.AplicaModuloPatios
        End If

        ConfiguracionBodegaCompaniaCls = Nothing


    End Sub

    ''' <summary>
    ''' Fills the context controls from the query string and session. IDBodega and IDAnden must be
    ''' numeric; otherwise CInt or CLng throws, and nothing here catches it. txtIDBodega and
    ''' txtIDCompania must be set before ConfiguracionBodegaCompania reads them. All of this must
    ''' run before InicializaFacturas and refreshGrid in Page_Load.
    ''' </summary>
    Private Sub Inicializa()
        txtIDBodega.Text = Me.Page.Request.QueryString("IDBodega")
        lblIdDocumentoIngreso.Text = Server.HtmlEncode(Me.Page.Request.QueryString("IDDocumentoIngreso"))
        txtNombreBodega.Text = Bodega_Class.readIndex(CInt(txtIDBodega.Text))

        txtIDCompania.Text = CStr(Session("Cia"))
        txtNombreCompania.Text = CStr(Session("CiaDesc"))
        txtIDAnden.Text = Me.Page.Request.QueryString("IDAnden")
        txtNombreAnden.Text = Anden_Class.readIndex(CLng(txtIDBodega.Text), CInt(txtIDAnden.Text))
        txtIDRecepcion.Text = Me.Page.Request.QueryString("IDRecepcionTransporte")
        ConfiguracionBodegaCompania()
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, before Page_Load does anything else, and
    ''' EliminaCookie is called only on postbacks. A user whose name and session role fail Valida
    ''' for this page section is redirected to the invalid-access page, which ends the request.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim SeguridadCls As New Seguridad_Class

        If Me.Page.IsPostBack Then
            SeguridadCls.EliminaCookie(Me.Page)
        End If

        If Not SeguridadCls.Valida(User.Identity.Name, Session("Rol"), Seguridad_Class.Carpeta.Entradas, _
                                   Seguridad_Class.SubCarpeta.BodegaBalancin, Seguridad_Class.Pagina.ent_Desglose, Seguridad_Class.Apartado.ent_Desglose_btnAcuseRecibo) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        SeguridadCls = Nothing

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' The rest runs only on a non-postback request, in the order the methods depend on: the user
    ''' label, then the context, then the rebuilt split rows, then the grid. Postbacks keep the grid
    ''' and context through control state and rely on the button handlers to refresh.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then

            lblUsuario.Text = User.Identity.Name
            Inicializa()
            InicializaFacturas()
            refreshGrid()
        End If
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Dim itmType As ListItemType
        itmType = e.Item.ItemType
        If itmType = ListItemType.Footer Then
            ' The footer is bound after all items, so Items.Count here is the number of data rows;
            ' for example, 7 rows show "Registros: 7".
            e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End If
    End Sub

    ''' <summary>
    ''' Checks the stored split rows, not the grid. Any row whose FacturaOriginal is DBNull (which
    ''' ToString turns into an empty string), empty, or the text "NULL" fails with a message. Having
    ''' no rows at all also fails. An exception returns False without a message. The function name
    ''' serves as the return variable and starts as True.
    ''' </summary>
    Public Function validaFacturas() As Boolean
        validaFacturas = True
        Dim db As New DBNew_Class
        Dim ds As DataSet
        Dim sSQL As String = Nothing
        Dim dr As DataRow

        Try
            'revisamos si no capturaron una factura vacia        
            sSQL = "select * from DesgloseIngresoFactura where IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            ds = db.ObtienConsulta(sSQL)
            If ds.Tables(0).Rows.Count > 0 Then
                For Each dr In ds.Tables(0).Rows
                    If dr("FacturaOriginal").ToString = "NULL" Or dr("FacturaOriginal").ToString = "" Then
                        validaFacturas = False
                        Exit For
                    End If
                Next
                If validaFacturas = False Then
                    DisplayError(Me, "Debe indicar la(s) factura(s) faltante(s).")
                End If
            Else
                validaFacturas = False
                DisplayError(Me, "No hay datos disponibles.")
            End If
        Catch ex As Exception
            validaFacturas = False
        End Try


    End Function

    ''' <summary>
    ''' Saves the grid's edits row by row, and only rows whose box 11 holds an invoice are
    ''' processed. For each processed row, the entered quantity must be above zero and no larger
    ''' than the line's split total or the received quantity in cell 5. The row is then written, and
    ''' any shortfall is kept on the line's NULL-invoice row. Zero quantities stop the whole loop,
    ''' while over-limit rows and exceptions mark failure and continue. validaPartidas and
    ''' refreshGrid run afterwards whatever the outcome.
    ''' </summary>
    Private Function modificar() As Boolean
        modificar = True

        Dim DBCls As New DBNew_Class

        Dim Cont As Long
        Dim Cuantos As Long

        Dim IDDocumentoIngreso As String
        Dim IDDetalleIngreso As String
        Dim strFactura As String
        Dim dblCantidadAduana As Double
        Dim strLote As String
        Dim dblCantidadRecibida As Double
        Dim Lote As String
        Dim strIDRecepcion As String
        Dim dblSumCtdAduana As Double

        Dim strQuery As String = Nothing

        Dim consignado As Decimal
        consignado = 0
        Dim valPorRec As Decimal
        valPorRec = 0
        'revisamos que no capturaron mas cantidad aduana de lo que en realidad se recibio
        'y revisamos que no detectaron menos de lo que en realidad llego
        Cuantos = DGDatos.Items.Count
        For Cont = 0 To Cuantos - 1

            Try
                'asigna valores
                IDDocumentoIngreso = DGDatos.Items(Cont).Cells(0).Text
                IDDetalleIngreso = DGDatos.Items(Cont).Cells(2).Text
                dblCantidadRecibida = Val(DGDatos.Items(Cont).Cells(5).Text)
                strFactura = DGDatos.Items(Cont).Cells(6).Text
                Lote = DGDatos.Items(Cont).Cells(10).Text 'lote Proveedor
                strIDRecepcion = txtIDRecepcion.Text.Trim

                ' Box 11 becomes the invoice to assign (FacturaOriginalAux), while strFactura from
                ' cell 6 identifies which stored split row is updated.
                strLote = (CType(DGDatos.Items(Cont).Cells(11).Controls(1), TextBox)).Text.Trim

                'capturaron una factura vacia
                If strFactura = "&nbsp;" Then
                    strFactura = ""
                End If

                If strLote = "&nbsp;" Then
                    strLote = ""
                End If

                If strLote <> "" Then
                    dblCantidadAduana = Val((CType(DGDatos.Items(Cont).Cells(12).Controls(1), TextBox)).Text.Trim)
                    ' A zero or negative quantity ends the whole loop, so the rows after it are
                    ' not saved.
                    If dblCantidadAduana <= 0 Then
                        DisplayError(Me, "La cantidad recibida debe ser mayor a 0.")
                        modificar = False
                        Exit For
                    End If
                    valPorRec = CDec(dblCantidadAduana)

                    Dim Importe As Double = Val((CType(DGDatos.Items(Cont).Cells(13).Controls(1), TextBox)).Text.Trim)
                    Dim IVA As Double = Val((CType(DGDatos.Items(Cont).Cells(14).Controls(1), TextBox)).Text.Trim)
                    Dim IEPS As Double = Val((CType(DGDatos.Items(Cont).Cells(15).Controls(1), TextBox)).Text.Trim)
                    Dim Nota1 As String = (CType(DGDatos.Items(Cont).Cells(16).Controls(1), TextBox)).Text.Trim

                    'contamos cuantas facturas maneja en este lote.
                    strQuery = "Select sum(CantidadAduana) from DesgloseIngresoFactura where IDCompania = '" & SqlTexto(txtIDCompania.Text.Trim) & "'"
                    strQuery &= " and IDRecepcionTransporte = '" & SqlTexto(strIDRecepcion) & "' and iddocumentoingreso = '" & SqlTexto(IDDocumentoIngreso) & "'"
                    strQuery &= " and iddetalleingreso = '" & SqlTexto(IDDetalleIngreso) & "'"

                    ' Sum of all split rows of this line, whatever their invoice; the entered
                    ' quantity cannot exceed it.
                    dblSumCtdAduana = DBCls.ObtienePrimerDato(strQuery)
                    '*************************************************************************************************************************************
                    If dblCantidadRecibida > 0 Then
                        If dblCantidadAduana <= dblSumCtdAduana Then
                            If dblCantidadAduana <= dblCantidadRecibida Then
                                ' Partial assignment: the entered quantity goes to the edited row,
                                ' and the difference moves to the NULL-invoice row. Example: a
                                ' line has only a NULL row of 10, the received quantity is 10, and
                                ' the user types invoice A with 6. consignado reads 10, and the
                                ' NULL row is updated to A with 6. No NULL row remains, so a new
                                ' NULL row of 10 - 6 = 4 is inserted.
                                If dblCantidadAduana < dblCantidadRecibida Then
                                    strQuery = "select isnull(CantidadAduana,0) CantidadAduana from DesgloseIngresoFactura "
                                    strQuery &= " where IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
                                    strQuery &= " and IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "' and IDDetalleIngreso = '" & SqlTexto(IDDetalleIngreso) & "'"
                                    ' A blank displayed invoice selects the row whose
                                    ' FacturaOriginal is NULL, since "" = Nothing is True in
                                    ' Visual Basic.
                                    strQuery &= IIf(strFactura = Nothing, " and FacturaOriginal is null", " and FacturaOriginal = '" & SqlTexto(strFactura) & "'")

                                    ' CDec keeps fractional quantities such as 2.5 as they are
                                    ' stored. The remainder below is read the same way with CDbl.
                                    consignado = CDec(DBCls.ObtienePrimerDato(strQuery))

                                    ' This update must come before the NULL-row lookup below. When
                                    ' the edited row was itself the NULL row, it now carries the
                                    ' new invoice and is no longer found as NULL.
                                    actualizaDesgloseFactura(CInt(txtIDCompania.Text.Trim), txtIDRecepcion.Text.Trim, IDDocumentoIngreso, IDDetalleIngreso, dblCantidadAduana, strFactura, strLote, Importe, IVA, IEPS, Nota1)
                                    strQuery = "select count(*) from DesgloseIngresoFactura "
                                    strQuery &= " where FacturaOriginal is null and IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
                                    strQuery &= " and IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "' and IDDetalleIngreso = '" & SqlTexto(IDDetalleIngreso) & "'"
                                    If CInt(DBCls.ObtienePrimerDato(strQuery)) > 0 Then
                                        strQuery = "select isnull(CantidadAduana,0) CantidadAduana from DesgloseIngresoFactura "
                                        strQuery &= " where FacturaOriginal is null and IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
                                        strQuery &= " and IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "' and IDDetalleIngreso = '" & SqlTexto(IDDetalleIngreso) & "'"
                                        dblCantidadAduana = CDbl(DBCls.ObtienePrimerDato(strQuery))
                                        ' The NULL row absorbs what the edited row gave up.
                                        ' Example: the rows are A 6 and NULL 4, and the user
                                        ' changes A to 5. consignado is 6 and valPorRec is 5, so
                                        ' the NULL row becomes 4 + (6 - 5) = 5.
                                        dblCantidadAduana = dblCantidadAduana + (consignado - valPorRec)
                                        actualizaDesgloseFactura(CInt(txtIDCompania.Text.Trim), txtIDRecepcion.Text.Trim, IDDocumentoIngreso, IDDetalleIngreso, dblCantidadAduana, Nothing, Nothing, Importe, IVA, IEPS, Nota1)
                                    Else
                                        ' This remainder is computed from the received quantity in
                                        ' cell 5, not from the split total.
                                        creaDesgloseFactura(CInt(txtIDCompania.Text.Trim), strIDRecepcion, IDDocumentoIngreso, IDDetalleIngreso, dblCantidadRecibida - dblCantidadAduana)
                                    End If

                                Else
                                    ' The entered quantity equals the received quantity, so the
                                    ' row is updated and no remainder row is touched or created.
                                    actualizaDesgloseFactura(CInt(txtIDCompania.Text.Trim), txtIDRecepcion.Text.Trim, IDDocumentoIngreso, IDDetalleIngreso, dblCantidadAduana, strFactura, strLote, Importe, IVA, IEPS, Nota1)
                                End If
                            Else
                                ' The quantity is over a limit. Failure is recorded, but the loop
                                ' goes on, unlike the zero-quantity cases that use Exit For. Both
                                ' over-limit messages quote the cell 5 value.
                                DisplayError(Me, "No se puede recibir mas de " & dblCantidadRecibida)
                                modificar = False
                            End If
                        Else
                            DisplayError(Me, "No se puede recibir mas de " & dblCantidadRecibida)
                            modificar = False
                        End If
                    Else
                        DisplayError(Me, "La cantidad debe ser mayor a 0.")
                        modificar = False
                        Exit For
                    End If

                End If
            Catch exp As Exception
                DisplayError(Me, exp.Message)
                modificar = False
            End Try
        Next

        ' validaPartidas restores a NULL remainder row for any line whose split total fell below
        ' its received total. refreshGrid then reloads the grid, so the text boxes show what was
        ' stored.
        validaPartidas()

        '*************
        refreshGrid()

    End Function

    ''' <summary>
    ''' The QR grid is refreshed only after a fully successful save, so it lists the invoices that
    ''' now exist.
    ''' </summary>
    Private Sub cmdModificar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.ServerClick
        If modificar() Then
            refreshGridQR()
        End If

    End Sub

    ''' <summary>
    ''' Checks the grid before release: each row needs an invoice in box 11 and a quantity above
    ''' zero in box 12. A missing invoice returns False without a message, and cmdLiberaAnden
    ''' reports that as pending records. A bad quantity or an exception shows its own message. Val
    ''' reads leading digits only, so text such as abc becomes 0 and fails.
    ''' </summary>
    Private Function validaGrid() As Boolean
        Dim DBCls As New DBNew_Class
        Dim strLote As TextBox
        Dim vLote As String
        Dim cont As Long

        For cont = 0 To DGDatos.Items.Count - 1
            Try
                strLote = DGDatos.Items(cont).Cells(11).Controls(1)
                vLote = strLote.Text.Trim
                If vLote = "&nbsp;" Then
                    vLote = Nothing
                End If

                If vLote = Nothing Then
                    Return False
                End If

                strLote = DGDatos.Items(cont).Cells(12).Controls(1)
                If CDec(Val(strLote.Text.Trim)) <= 0 Then
                    DisplayError(Me, "La cantidad recibida debe ser mayor a 0.")
                    Return False
                End If
            Catch ex As Exception
                DisplayError(Me, ex.Message)
                Return False
            Finally
                strLote = Nothing
            End Try
        Next

        Return True
    End Function

    ''' <summary>
    ''' Re-creates a missing remainder for each line of the reception's split. If no row of the line
    ''' has a NULL invoice and the split total is below the line's total in RecepcionDetIngreso, a
    ''' NULL-invoice row is inserted for the difference. Example: split rows A 5 and B 3 against 10
    ''' received give a new NULL row of 2. Lines that already have a NULL row are left alone. Any
    ''' error is swallowed, so callers cannot tell whether it ran.
    ''' </summary>
    Private Sub validaPartidas()
        Dim DBCls As New DBNew_Class
        Dim dts As DataSet
        Dim query As String = Nothing
        Dim vCantidadAduana As Double = 0
        Dim vCantidadRecibida As Decimal = 0

        Try
            'Revisando que haya factura por cada partida
            query = "SELECT IDRecepciontransporte,IDDocumentoIngreso,IDDetalleIngreso,ISNULL(SUM(CantidadAduana),0) CantidadAduana "
            query &= " FROM DesgloseIngresoFactura WHERE IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            query &= " GROUP BY IDRecepciontransporte,IDDocumentoIngreso,IDDetalleIngreso"
            dts = DBCls.ObtienConsulta(query)

            If dts.Tables(0).Rows.Count > 0 Then
                For Each dtr As DataRow In dts.Tables(0).Rows
                    query = "SELECT COUNT(*) FROM DesgloseIngresoFactura"
                    query &= " WHERE IDDocumentoIngreso = '" & SqlTexto(dtr("IDDocumentoIngreso").ToString) & "' AND IDDetalleIngreso = '" & SqlTexto(dtr("IDDetalleIngreso").ToString) & "'"
                    query &= " AND IDRecepciontransporte = '" & SqlTexto(dtr("IDRecepciontransporte").ToString) & "' AND FacturaOriginal IS NULL"
                    If CInt(DBCls.ObtienePrimerDato(query)) = 0 Then
                        query = "SELECT ISNULL(SUM(CantidadAduana),0) CantidadAduana FROM RecepcionDetIngreso "
                        query &= " WHERE IDRecepcionTransporte = '" & SqlTexto(dtr("IDRecepcionTransporte").ToString) & "'"
                        query &= " AND IDDocumentoIngreso = '" & SqlTexto(dtr("IDDocumentoIngreso").ToString) & "' AND IDDetalleIngreso = '" & SqlTexto(dtr("IDDetalleIngreso").ToString) & " '"
                        vCantidadAduana = DBCls.ObtienePrimerDato(query)
                        'Valida que la suma de las cantidades de las partidas nos cuadren con la suma de la cantidad de las facturas
                        If CDbl(dtr("CantidadAduana").ToString) < vCantidadAduana Then
                            vCantidadRecibida = vCantidadAduana - CDbl(dtr("CantidadAduana").ToString)
                            creaDesgloseFactura(CInt(txtIDCompania.Text.Trim), dtr("IDRecepcionTransporte").ToString, dtr("IDDocumentoIngreso").ToString, dtr("IDDetalleIngreso").ToString, vCantidadRecibida)
                        End If
                    End If

                Next
            End If
            'termino

        Catch ex As Exception

        Finally
            DBCls = Nothing
            dts = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when validaGrid passes and the reception's split total equals its total in
    ''' RecepcionDetIngreso, with both totals limited to entry types whose DesgloseFactura is 'SI'.
    ''' For example, 10 split against 10 received passes, and 10 against 12 fails. The comparison is
    ''' exact on Double values. Exceptions are shown through DisplayMsg and return False.
    ''' </summary>
    Private Function ComparaRecepcion() As Boolean
        Dim blnEstado As Boolean = False
        Dim strQuery As String = Nothing
        Dim dblCantidadAduana As Double = 0
        Dim dblCantidadRecibida As Double = 0
        Dim DBCls As New DBNew_Class

        Try
            ' Revisando que haya factura por cada partida.
            If validaGrid() Then
                'Revisando que la cantidad aduana corresponda a la cantidada recibida
                strQuery = "select isnull(sum(DF.CantidadAduana),0) CantidadAduana from DesgloseIngresoFactura DF"
                strQuery &= vbTab & "inner join DocumentoIngreso DI on DI.IDDocumentoIngreso = DF.IDDocumentoIngreso"
                strQuery &= vbTab & "inner join ConfiguracionIngreso CI on DI.IDTipoIngreso = CI.IDTipoIngreso"
                strQuery &= " where DF.IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "' and CI.DesgloseFactura = 'SI'"
                dblCantidadAduana = DBCls.ObtienePrimerDato(strQuery)

                strQuery = "select isnull(sum(DF.CantidadAduana),0) CantidadAduana from RecepcionDetIngreso DF"
                strQuery &= vbTab & "inner join DocumentoIngreso DI on DI.IDDocumentoIngreso = DF.IDDocumentoIngreso"
                strQuery &= vbTab & "inner join ConfiguracionIngreso CI on DI.IDTipoIngreso = CI.IDTipoIngreso"
                strQuery &= " where DF.IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "' and CI.DesgloseFactura = 'SI'"
                dblCantidadRecibida = DBCls.ObtienePrimerDato(strQuery)

                If dblCantidadAduana = dblCantidadRecibida Then
                    blnEstado = True
                Else
                    blnEstado = False
                End If
            Else
                blnEstado = False
            End If
        Catch ex As Exception
            blnEstado = False
            DisplayMsg(Me, "Error...", ex.Message)
        Finally
            DBCls = Nothing
        End Try

        Return blnEstado
    End Function

    ''' <summary>
    ''' Inserts one split row for a line with the given quantity and no FacturaOriginal, which makes
    ''' it the line's NULL remainder row. Both callers first check that no such row exists.
    ''' </summary>
    Private Sub creaDesgloseFactura(ByVal IDCompania As Integer, ByVal IDRecepcion As String, ByVal IDDocumentoIngreso As String, ByVal IDDetalleIngreso As String, ByVal CantidadAduana As Double)
        Dim strQuery As String = Nothing
        Dim DBCls As New DBNew_Class

        strQuery = "INSERT INTO DesgloseIngresoFactura "
        strQuery &= "(IDCompania,IDRecepciontransporte,IDDocumentoIngreso,IDDetalleIngreso,CantidadAduana,Fecha,IDUsuario)"
        strQuery &= "VALUES("
        strQuery &= "'" & CStr(IDCompania) & "',"
        strQuery &= "'" & SqlTexto(IDRecepcion) & "',"
        strQuery &= "'" & SqlTexto(IDDocumentoIngreso) & "',"
        strQuery &= "'" & SqlTexto(IDDetalleIngreso) & "',"
        strQuery &= "'" & CStr(CantidadAduana) & "',"
        strQuery &= "'" & Date.Today.ToString("yyyyMMdd") & " " & TimeOfDay.ToString("HH:mm:ss") & "',"
        strQuery &= "'" & SqlTexto(User.Identity.Name) & "')"

        DBCls.EjecutaQuery(strQuery)
        DBCls = Nothing

    End Sub

    ''' <summary>
    ''' Updates the split row of the line picked by _FacturaOriginal, or the NULL-invoice row when
    ''' _FacturaOriginal is empty. A non-empty FacturaOriginalAux becomes the row's new invoice; an
    ''' empty one leaves the invoice as it was. Quantity, amounts, Nota1, timestamp and user are
    ''' always overwritten. modificar calls it with Nothing for both invoices to adjust the NULL
    ''' remainder row.
    ''' </summary>
    Private Sub actualizaDesgloseFactura(ByVal IDCompania As Integer, ByVal IDRecepcion As String, ByVal IDDocumentoIngreso As String, ByVal IDDetalleIngreso As String, ByVal CantidadAduana As Double, ByVal _FacturaOriginal As String, ByVal FacturaOriginalAux As String, ByVal Importe As Double, ByVal IVA As Double, ByVal IEPS As Double, ByVal Nota1 As String)
        Dim strQuery As String = Nothing
        Dim DBCls As New DBNew_Class

        strQuery = "UPDATE DesgloseIngresoFactura SET "
        strQuery &= "CantidadAduana = '" & CantidadAduana & "',"
        ' When FacturaOriginalAux is empty this clause is left out. Its trailing comma is what
        ' separates it from Importe, so the SET list stays valid either way.
        strQuery &= IIf(FacturaOriginalAux = Nothing, "", "FacturaOriginal = '" & SqlTexto(FacturaOriginalAux) & "',")
        strQuery &= "Importe = '" & CStr(Importe) & "',"
        strQuery &= "IVA = '" & CStr(IVA) & "',"
        strQuery &= "IEPS = '" & CStr(IEPS) & "',"
        strQuery &= "Nota1 = '" & SqlTexto(Nota1) & "',"
        strQuery &= "Fecha = '" & Date.Today.ToString("yyyyMMdd") & " " & TimeOfDay.ToString("HH:mm:ss") & "',"
        strQuery &= "IDUsuario = '" & SqlTexto(User.Identity.Name) & "'"
        strQuery &= " Where IDCompania = '" & CStr(IDCompania) & "' and IDRecepcionTransporte = '" & SqlTexto(IDRecepcion) & "'"
        strQuery &= " and IDDocumentoIngreso = '" & SqlTexto(IDDocumentoIngreso) & "' and IDDetalleIngreso = '" & SqlTexto(IDDetalleIngreso) & "'"
        strQuery &= IIf(_FacturaOriginal <> Nothing, " and FacturaOriginal = '" & SqlTexto(_FacturaOriginal) & "'", " and FacturaOriginal IS NULL")

        DBCls.EjecutaQuery(strQuery)

        DBCls = Nothing
    End Sub

    ''' <summary>
    ''' Each check stops the chain in this order: stored invoices (validaFacturas), grid entries
    ''' (validaGrid), saving the edits (modificar), then totals (ComparaRecepcion). validaFacturas
    ''' reads the stored rows before modificar saves, so every split row must already carry an
    ''' invoice in the database. After that, each document whose stored state is not 1 must pass
    ''' ValidaVerificacion and gets a notification. The first failing document stops the loop.
    ''' </summary>
    Private Sub cmdLiberaAnden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLiberaAnden.ServerClick
        Dim Cantidad As Long = DGDatos.Items.Count
        Dim statusDoc As Boolean = False
        Dim EstaRechazado As Boolean = False
        Dim IDDocumentoIngreso As String
        Dim dsTmp As DataSet
        Dim sSQL As String = ""
        Dim mandaCorreoInt As Boolean
        Dim ValidaVerifPallets As Boolean

        Dim DBCls As New DBNew_Class

        If validaFacturas() Then
            If validaGrid() Then
                If modificar() Then
                    'revisamos que se recibió todo lo que debia
                    If ComparaRecepcion() Then
                        'revisamos que los documendos de ingreso ya se hayan recibo completas
                        sSQL = "SELECT Distinct DF.IDDocumentoIngreso,DI.IDEstadoIngreso" & vbCrLf & _
                               " FROM DesgloseIngresoFactura DF" & vbCrLf & _
                               vbTab & "INNER JOIN DocumentoIngreso DI on DI.IDDocumentoIngreso = DF.IDDocumentoIngreso and DI.IDCompania = DF.IDCompania" & vbCrLf & _
                               " WHERE DF.IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'" & vbCrLf
                        dsTmp = DBCls.ObtienConsulta(sSQL)
                        If dsTmp.Tables(0).Rows.Count > 0 Then
                            For Each dr As DataRow In dsTmp.Tables(0).Rows
                                statusDoc = True
                                IDDocumentoIngreso = dr("IDDocumentoIngreso").ToString
                                ' The state text is compared with the number 1, which Visual Basic
                                ' does numerically. Documents in state 1 are skipped and do not
                                ' set EstaRechazado.
                                If dr("IDEstadoIngreso").ToString <> 1 Then
                                    EstaRechazado = True

                                    If ValidaVerificacion(IDDocumentoIngreso) Then
                                        ' The notification goes out for each document as soon as
                                        ' it passes, so documents notified before a later failure
                                        ' stay notified.
                                        _MandarNotificacion(IDDocumentoIngreso, CLng(txtIDBodega.Text.Trim)) 'pasas id del documento a mandar aviso
                                        mandaCorreoInt = True
                                    Else
                                        mandaCorreoInt = False
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' statusDoc means at least one document was found, and EstaRechazado means
                        ' at least one was not in state 1. mandaCorreoInt holds the outcome of the
                        ' last ValidaVerificacion call. Only True continues to
                        ' ExcepcionesAcuseRecibo, which receives the ID of the last document in
                        ' the loop.
                        If statusDoc Then

                            If EstaRechazado Then

                                If mandaCorreoInt Then ''para evitar liberar anden un documento a la vez y enviar un correo por cada documento 
                                    'excepciones acuse de recibo
                                    ExcepcionesAcuseRecibo(IDDocumentoIngreso)
                                End If
                            Else
                                DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso recibido parcial o total")
                            End If
                        Else
                            DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso")
                        End If

                    Else
                        DisplayMsg(Me, "Acuse de recibo", "Recepción incorrecta. Valide sus partidas.")
                    End If
                End If
            Else
                DisplayMsg(Me, "Acuse de recibo", "Imposible liberar el anden, existen registros pendientes.")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Finishes the release only when txtLibera is "SI". exportaFacturas copies the split rows out
    ''' and creaHistorico archives them. Only when the archive and the dock step both succeed are
    ''' the rows deleted; deleting earlier would lose the data before it is copied. When the patios
    ''' module does not apply, the interface is also sent and the grid and both buttons are cleared.
    ''' Otherwise only a message is shown.
    ''' </summary>
    Private Sub ExcepcionesAcuseRecibo(ByVal IDDocumentoIngreso As String)
        Dim strQuery As String = ""
        Dim DBCls As New DBNew_Class

        Try
            If txtLibera.Text = "SI" Then
                exportaFacturas()
                If creaHistorico() Then
                    If VerificaLiberacionAnden() Then
                        ' After this delete, the reception has nothing left for refreshGrid or the
                        ' QR grid to show.
                        strQuery = "Delete DesgloseIngresoFactura WHERE IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
                        DBCls.EjecutaQuery(strQuery)
                        DGDatos.DataBind()
                        If txtAplicaModuloPatios.Text = "NO" Then
                            Interfaz()
                            DisplayMsg(Me, "Acuse de recibo", "Exito en la liberacion del anden")
                            DGDatos.DataSource = Nothing
                            DGDatos.DataBind()
                            cmdLiberaAnden.Visible = False
                            cmdModificar.Visible = False
                        Else
                            DisplayMsg(Me, "Acuse de recibo", "Exito en el cambio a estado pendiente por liberar el andén")
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            DisplayMsg(Me, "Acuse de recibo", ex.Message)
        Finally
            DBCls = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies every split row of the reception into HistDesgloseIngresoFactura inside one
    ''' server-side transaction. INSERT ... SELECT * relies on both tables having the same columns
    ''' in the same order. The function name is the return variable.
    ''' </summary>
    Private Function creaHistorico() As Boolean
        Dim DBCls As New DBNew_Class
        Dim strQuery As String = Nothing
        Dim dts As DataSet
        Dim resp As String

        Try
            ' The TRY/CATCH lives in the SQL batch itself, so a failed INSERT comes back as a
            ' result row rather than as an exception here. The batch returns a single Mensaje
            ' column: 'EXITO' after COMMIT, or the server's error text after ROLLBACK. Success is
            ' only the exact text EXITO in the first row.
            strQuery = "BEGIN TRANSACTION BEGIN TRY " & vbCrLf
            strQuery &= "INSERT INTO HistDesgloseIngresoFactura" & vbCrLf
            strQuery &= "SELECT * FROM DesgloseIngresoFactura where IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'" & vbCrLf
            strQuery &= "SELECT 'EXITO' As Mensaje" & vbCrLf
            strQuery &= "COMMIT" & vbCrLf
            strQuery &= "END TRY" & vbCrLf
            strQuery &= "BEGIN CATCH" & vbCrLf
            strQuery &= "SELECT ERROR_MESSAGE() As Mensaje;" & vbCrLf
            strQuery &= "ROLLBACK TRANSACTION" & vbCrLf
            strQuery &= "END CATCH" & vbCrLf

            dts = DBCls.ObtienConsulta(strQuery)
            If dts.Tables(0).Rows.Count > 0 Then
                resp = dts.Tables(0).Rows(0).Item("Mensaje").ToString
                If resp = "EXITO" Then
                    creaHistorico = True
                Else
                    creaHistorico = False
                    DisplayError(Me, resp)
                End If
            Else
                creaHistorico = False
                DisplayError(Me, DBCls.errorClase)
            End If

        Catch ex As Exception
            DisplayError(Me, ex.Message)
            creaHistorico = False
        End Try
    End Function

    ''' <summary>
    ''' Copies each split row of the reception into DesgloseIngresoFacturaExportacion_Class and
    ''' calls Agrega. It reuses one object and sets each property it uses on every pass. Fecha is
    ''' the current time, not the row's stored Fecha. Errors are shown, but as a Sub it gives
    ''' ExcepcionesAcuseRecibo no result to act on.
    ''' </summary>
    Private Sub exportaFacturas()
        Dim DBCls As New DBNew_Class
        Dim FacturasExpCls As New DesgloseIngresoFacturaExportacion_Class
        Dim dts As DataSet
        Dim strQuery As String = Nothing

        Try

            strQuery = "Select * from DesgloseIngresoFactura where IDRecepcionTransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'"
            dts = DBCls.ObtienConsulta(strQuery)

            If dts.Tables(0).Rows.Count > 0 Then
                For Each dtr As DataRow In dts.Tables(0).Rows
                    With FacturasExpCls
                        .IDCompania = dtr("IDCompania").ToString
                        .IDRecepcionTransporte = dtr("IDRecepcionTransporte").ToString
                        .IDDocumentoIngreso = dtr("IDDocumentoIngreso").ToString
                        .IDDetalleIngreso = dtr("IDDetalleIngreso").ToString
                        .FacturaOriginal = dtr("FacturaOriginal").ToString
                        .CantidadAduana = dtr("CantidadAduana").ToString
                        .CantidadRecibida = dtr("CantidadRecibida").ToString
                        .Documentoalternativo = dtr("DocumentoAlternativo").ToString
                        .Importe = dtr("Importe").ToString
                        .IVA = dtr("IVA").ToString
                        .IEPS = dtr("IEPS").ToString
                        .Nota1 = dtr("Nota1").ToString
                        .Fecha = Date.Today.ToString("yyyyMMdd") & " " & TimeOfDay.ToString("HH:mm:ss")
                        .IDUsuario = dtr("IDUsuario").ToString
                        .QR = dtr("QR").ToString
                        .Agrega()
                    End With
                Next
            End If


        Catch ex As Exception
            DisplayError(Me, ex.Message)
        Finally
            DBCls = Nothing
            FacturasExpCls = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Emails the document's origin a bilingual acknowledgement with a PDF. This happens only when
    ''' the entry type's configuration for this warehouse and the session company has EnviarAlerta
    ''' 'SI' and the origin has an address. Each lookup must succeed before the next: document,
    ''' entry-type configuration, then origin. The HTML body holds a Spanish part, a product table
    ''' and total shared by both parts, and an English part after a rule. A failure along the way
    ''' simply ends without sending.
    ''' </summary>
    Private Sub _MandarNotificacion(ByVal _IDDocumentoIngreso As String, ByVal _IDBodega As Long, Optional ByVal _IDRecepcionTransporte As String = Nothing)
        Dim configIngresoCls As New ConfiguracionIngreso_Class
        Dim DocumentoIngresoCls As New DocumentoIngreso_Class
        Dim DetalleIngresoCls As New DetalleIngreso_Class
        Dim RecepcionCls As New RecepcionDoctoIngreso_Class
        Dim ReportePDFCls As New ReportePDF_Class
        Dim dtb As DataTable
        Dim OrigenCls As New Origen_Class
        Dim Encabezado As String = Nothing
        Dim Encabezado_ing As String = Nothing
        Dim TablaHTML As String = Nothing
        Dim contador As Integer
        Dim Total As Double = 0
        Dim Adjunto As String = "AcuseRecibo_"

        'Leemos el tipo de documento de ingreso para ver si mandamos o no alerta y quien la envia
        DocumentoIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngresoCls.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not DocumentoIngresoCls.Err Then
            configIngresoCls.IDBodega = _IDBodega
            configIngresoCls.IDCompania = CLng(Session("Cia"))
            configIngresoCls.IDTipoIngreso = DocumentoIngresoCls.IDTipoIngreso
            configIngresoCls.SeleccionaProceso()
            If Not configIngresoCls.Err Then
                If configIngresoCls.EnviarAlerta = "SI" Then
                    OrigenCls.IDOrigen = DocumentoIngresoCls.IDOrigen
                    OrigenCls.SeleccionaProceso()
                    If Not OrigenCls.Err Then
                        If OrigenCls.CorreoElectronico <> Nothing Then

                            If _IDRecepcionTransporte = Nothing Then
                                'Obtenemos el ID de recepcion del transporte
                                RecepcionCls.IDDocumentoIngreso = _IDDocumentoIngreso
                                dtb = RecepcionCls.SeleccionaBuscaDocIngreso.Tables(0)
                                ' When no reception ID was passed, the first row found for the
                                ' document supplies it, and DBNull becomes an empty string.
                                _IDRecepcionTransporte = IIf(IsDBNull(dtb.Rows(0).Item("IDRecepcionTransporte")), "", dtb.Rows(0).Item("IDRecepcionTransporte"))
                            End If

                            Encabezado = "<h1>" & OrigenCls.Nombre & ",</h1><br>" & _
                                         "Estimado cliente.<br>" & _
                                         "Le informamos que hemos recibido el documento de ingreso <b>" & _IDDocumentoIngreso & "</b> que dice contener los siguientes productos:<br>" & _
                                         "No. De recepción: <b>" & _IDRecepcionTransporte & "</b><br>" & _
                                         "Documento de referencia: <b>" & DocumentoIngresoCls.DocumentoReferencia & "</b><br>" & _
                                         "Otro documento: <b>" & DocumentoIngresoCls.DocumentoAlternativo & "</b><br><br>"

                            Encabezado_ing = "Dear customer.<br>" & _
                                         "We inform you that the product verification referenced to the Entry Document was made <b>" & _IDDocumentoIngreso & "</b> with the following features and quality state in which its merchandise was received<br>" & _
                                         "Reception number: <b>" & _IDRecepcionTransporte & "</b><br>" & _
                                         "Reference document: <b>" & DocumentoIngresoCls.DocumentoReferencia & "</b><br>" & _
                                         "Another document: <b>" & DocumentoIngresoCls.DocumentoAlternativo & "</b><br><br>"

                            'Generamos el reporte de Acuse
                            ReportePDFCls.AcuseDocumentoIngreso(_IDDocumentoIngreso, _IDBodega, OrigenCls.Nombre, _IDRecepcionTransporte, Session("CiaDesc"), Adjunto)
                            dtb = Nothing
                            DetalleIngresoCls.IDDocumentoIngreso = _IDDocumentoIngreso
                            dtb = DetalleIngresoCls.SeleccionaBusca.Tables(0)
                            If dtb.Rows.Count > 0 Then
                                TablaHTML = "<style>table tr:nth-child(2n) {background: #87CEEB;} table tr:nth-child(2n+1){" & vbTab & "background: #ADD8E6;}" & _
                                            " table.header tr:not(:first-child):hover, table:not(.header) tr:hover { " & vbTab & "background:#E0FFFF; }</style>"
                                TablaHTML &= "<table border='1'><tr><th>Producto</th><th>Nombre</th><th>LoteProveedor</th><th>Cantidad</th><th>Cantidad Aduana</th><th>Estado</th></tr>"
                                For contador = 0 To dtb.Rows.Count - 1
                                    TablaHTML &= "<tr>"
                                    TablaHTML &= "<td>" & dtb.Rows(contador).Item("IDProducto") & "</td>"
                                    TablaHTML &= "<td>" & dtb.Rows(contador).Item("NombreProducto") & "</td>"
                                    TablaHTML &= "<td>" & dtb.Rows(contador).Item("LoteProveedor") & "</td>"
                                    ' The quantity column shows CantidadPedida and falls back to
                                    ' CantidadImportada when it is NULL. The same choice feeds
                                    ' Total, so a row with 5 pedida and a row with NULL pedida and
                                    ' 3 importada give a total of 8.
                                    TablaHTML &= "<td>" & IIf(IsDBNull(dtb.Rows(contador).Item("CantidadPedida")), dtb.Rows(contador).Item("CantidadImportada"), dtb.Rows(contador).Item("CantidadPedida")) & "</td>"
                                    TablaHTML &= "<td>" & IIf(IsDBNull(dtb.Rows(contador).Item("CantidadAduana")), "0", dtb.Rows(contador).Item("CantidadAduana")) & "</td>"
                                    TablaHTML &= "<td>" & dtb.Rows(contador).Item("EstadoCalidad") & "</td>"
                                    TablaHTML &= "</tr>"
                                    Total += CDbl(IIf(IsDBNull(dtb.Rows(contador).Item("CantidadPedida")), dtb.Rows(contador).Item("CantidadImportada"), dtb.Rows(contador).Item("CantidadPedida")))
                                Next
                                TablaHTML &= "</table>"
                            End If

                            Encabezado &= TablaHTML
                            Encabezado_ing &= TablaHTML
                            Encabezado = Encabezado & "Total: " & Total.ToString & "<br><br>"
                            Encabezado_ing = Encabezado_ing & "Total: " & Total.ToString & "<br><br>"
                            Encabezado &= "Recepción de Mercancías vs. Documento de Ingreso.<br>"
                            Encabezado = Encabezado & "Fecha: " & Format(Now(), "General Date") & "<br><br>"
                            Encabezado_ing &= "Goods Reception vs Entry Document.<br>"
                            Encabezado_ing = Encabezado_ing & "Date: " & Format(Now(), "General Date") & "<br><br>"

                            Encabezado &= "<font size='1'>Este correo es informativo, favor de no responder a esta dirección de correo, ya que no se encuentra habilitada para recibir mensajes.</font><br>"
                            Encabezado_ing &= "<font size='1'>This email is informative, please do not respond to this e-mail because it is not allowed to receive messages.</font>"
                            Encabezado = Encabezado & "<br><hr><br>" & Encabezado_ing
                            ' The attachment name is Adjunto, the document ID, an underscore and
                            ' the warehouse ID, followed by .pdf. The delete below builds the same
                            ' name under strRutaArchivoAdjunto, so the PDF is removed after
                            ' sending, and a failed delete is ignored.
                            Common_Class.MandaNotificacion(OrigenCls.CorreoElectronico, "Documento " + _IDDocumentoIngreso + " Recibido. Received and Verified", Encabezado, Adjunto + _IDDocumentoIngreso + "_" + _IDBodega.ToString + ".pdf")
                            Try
                                System.IO.File.Delete(AppSettings.GetValues("strRutaArchivoAdjunto").GetValue(0) & Adjunto & _IDDocumentoIngreso & "_" & _IDBodega.ToString & ".pdf")
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            End If
        End If

        configIngresoCls = Nothing
        DocumentoIngresoCls = Nothing
        DetalleIngresoCls = Nothing
        dtb = Nothing
        RecepcionCls = Nothing
        OrigenCls = Nothing
        Encabezado = Nothing
        Encabezado_ing = Nothing
        TablaHTML = Nothing
        ReportePDFCls = Nothing
    End Sub

    ''' <summary>
    ''' Blocks the document while any of its pallets still has a task of type PorVerificarConjunto
    ''' or PreverificacionConjunto, as counted by ConjuntoCls. With none left, it updates line and
    ''' document states through RevisaDocumentoIngreso and returns that result. A count error or
    ''' pending pallets return False with a message.
    ''' </summary>
    Private Function ValidaVerificacion(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim ConjuntoCls As New Conjunto_Class
        Dim DoblePallets As Double
        Dim realiza As Boolean

        realiza = False

        ''Contamos si hay pallets sin haber preverificar o verificar
        ConjuntoCls.IDDocumentoIngreso = _IDDocumentoIngreso
        ' The list text is "1,13", built from the TipoTarea values.
        ConjuntoCls.ListaTipoTarea = TipoTarea.PorVerificarConjunto & "," & TipoTarea.PreverificacionConjunto
        DoblePallets = ConjuntoCls.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTareaDoctoIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
        If ConjuntoCls.Err Then
            DisplayError(Me, ConjuntoCls.ErrorStr)
        Else
            If DoblePallets > 0 Then
                'Existen pallets no preverificados o verificados
                DisplayError(Me, "Existe(n) pallet(s) del documento " & _IDDocumentoIngreso & " que no se han preverificado o verificado")
            Else
                'Podemos liberar el anden
                realiza = RevisaDocumentoIngreso(_IDDocumentoIngreso)
            End If
        End If

        Return realiza
    End Function

    Private Sub DGDatos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGDatos.SelectedIndexChanged
    End Sub

    Private Sub cmdLiberaAnden_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLiberaAnden.Load
    End Sub

    ''' <summary>
    ''' Saves the QR typed for each invoice listed in DGQR. Cell 0 holds the invoice and the TextBox
    ''' in cell 1 holds the QR, and each split row of the reception with that invoice receives it.
    ''' An exception stops the remaining rows, and rows already updated stay updated.
    ''' </summary>
    Private Sub cmdGuardaQR_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGuardaQR.ServerClick
        Dim oDB As New DBNew_Class
        Dim iCuantosReg As Long = DGQR.Items.Count
        Dim i As Long
        Dim vQR As String
        Dim vFactura As String
        Dim sSQL As String = Nothing

        Try
            For i = 0 To iCuantosReg - 1
                vFactura = DGQR.Items(i).Cells(0).Text
                vQR = (CType(DGQR.Items(i).Cells(1).Controls(1), TextBox)).Text
                If vQR = "&nbsp;" Then
                    vQR = Nothing
                End If

                sSQL = "Update DesgloseIngresoFactura Set QR = '" & SqlTexto(vQR) & "'"
                sSQL &= " Where IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "' And FacturaOriginal = '" & SqlTexto(vFactura) & "'"
                oDB.EjecutaQuery(sSQL)
            Next
            DisplayError(Me, "QR(s) guardados correctamente.")
        Catch ex As Exception
            DisplayError(Me, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the QR grid and its save button and fills the grid. cmdModificar also refreshes it
    ''' after a successful save.
    ''' </summary>
    Private Sub cmdHabilitaQR_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHabilitaQR.ServerClick
        DGQR.Visible = True
        cmdGuardaQR.Visible = True
        refreshGridQR()
    End Sub

    ''' <summary>
    ''' Fills DGQR with the distinct invoices of the reception, but only when at least one split row
    ''' has an invoice; otherwise the grid is left as it was. The joins keep only rows whose
    ''' document, line and product exist.
    ''' </summary>
    Private Sub refreshGridQR()

        Dim DBCls As New DBNew_Class
        Dim dtsTmp As DataSet
        Dim strSQL As String = Nothing

        Try
            If CInt(DBCls.ObtienePrimerDato("Select Count(*) From DesgloseIngresoFactura WHERE IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "' And FacturaOriginal is not null")) > 0 Then
                strSQL = "SELECT Distinct DF.FacturaOriginal as 'Factura'" & vbCrLf
                strSQL &= "FROM DesgloseIngresoFactura DF" & vbCrLf
                strSQL &= "INNER JOIN Documentoingreso DI on DF.IDDocumentoIngreso = DI.IDDocumentoIngreso " & vbCrLf
                strSQL &= vbTab & "           AND DF.IDCompania = DI.IDCompania" & vbCrLf
                strSQL &= vbTab & "INNER JOIN DetalleIngreso DTI on DF.IDDocumentoIngreso = DTI.IDDocumentoIngreso " & vbCrLf
                strSQL &= vbTab & "           AND DF.IDDetalleIngreso = DTI.IDDetalleIngreso AND DF.IDCompania = DTI.IDCompania" & vbCrLf
                strSQL &= vbTab & "INNER JOIN Producto P on DTI.IDProducto = P.IDProducto AND DTI.IDCompania = P.IDCompania" & vbCrLf
                strSQL &= "WHERE DF.IDRecepciontransporte = '" & SqlTexto(txtIDRecepcion.Text.Trim) & "'" & vbCrLf

                dtsTmp = DBCls.ObtienConsulta(strSQL)
                If dtsTmp.Tables(0).Rows.Count > 0 Then
                    DGQR.DataSource = dtsTmp
                    DGQR.DataBind()
                End If
            End If
        Catch ex As Exception
            DisplayError(Me, ex.Message)
        Finally
            dtsTmp = Nothing
            DBCls = Nothing
        End Try
    End Sub

#End Region

End Class
