' Runs the pallet verification screen for one receiving document. It lists pallets still waiting
' for verification and those already verified, and verifies a scanned pallet, then assigns and
' confirms its location when the configuration allows it. ObtieneConfiguracion loads the pallet,
' its document and the receiving configuration into the Conjunto, ConfiguracionIngreso and
' DatosVerificacion fields, and reuses them while both objects are set. The accept button
' registers a new pallet as an extra detail line, receives it and then verifies it. A confirmed
' bulk cancel verifies each pending pallet with quantity zero. The dock button checks that nothing
' is pending, updates states, runs the export interface and frees the dock.
Imports System.Web
Imports System.Data
Imports System.Threading.Thread
Imports System.Environment
Imports Microsoft.VisualBasic.CallType

Public Class ent_VerificaConjunto
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Receiving states shared by documents and detail lines. PorRecibir and RecibidoParcial are
    ''' the numeric 1 and 2 that RecepcionDetalleIngreso filters on in its SQL.
    ''' </summary>
    Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum
    ''' <summary>
    ''' Task types of a pallet. ValidaVerificacion joins both values to count pallets still pending.
    ''' Grid, CancelaPallet and ValidaConjunto use the literal 1, which is the value of
    ''' PorVerificarConjunto.
    ''' </summary>
    Enum TipoTarea
        PorVerificarConjunto = 1
        PreverificacionConjunto = 13
    End Enum

    ''' <summary>
    ''' Working copy of the pallet being verified. ObtieneConfiguracion fills the warehouse,
    ''' company, product, document, quantity, lots, quality state and boxes per pallet from the
    ''' pallet record, and takes the role from the session. VerificaPallet and CancelaPallet pass
    ''' these members on to VerificaIngreso.
    ''' </summary>
    Private Structure EstructuraDatosVerificacion
        Dim TipoProceso As String, IDConjunto As String, IDBodega As Long, IDCompania As Long, IDTipoIngreso As Integer, IDProducto As String, IDDocumentoIngreso As String, IDRol As Integer
        Dim IDEstadoCalidad As String, Cantidad As Double, LoteInterno As String, LoteProveedor As String, LoteFabricante As String, FechaCaducidad As String, UnidadesPorCaja As Double, CajasPorConjunto As Integer
        Dim VerificaCantidad As String
    End Structure
    ''' <summary>
    ''' Holds data for the current request only, since each request gets a new page instance.
    ''' ValidaConjunto sets IDConjunto before ObtieneConfiguracion reads it.
    ''' </summary>
    Private DatosVerificacion As EstructuraDatosVerificacion
    ''' <summary>
    ''' Together with Conjunto this acts as a cache: ObtieneConfiguracion reloads both only when
    ''' either is Nothing. Code that moves on to another pallet must clear them first, as
    ''' CancelaPallet does.
    ''' </summary>
    Private ConfiguracionIngreso As ConfiguracionIngreso_Class
    Private Conjunto As Conjunto_Class
    ''' <summary>
    ''' Set by Interfaz when a document still fails after its retries, and read by
    ''' ExcepcionesAcuseRecibo to withhold the success message.
    ''' </summary>
    Private ErrorInterfaz As Boolean

    ''' <summary>
    ''' Verifies the pallet typed in txtIDConjunto; an empty field does nothing. ValidaConjunto
    ''' already calls ObtieneConfiguracion, so the second call here returns True from the cached
    ''' fields without reading again. Validation and configuration errors are shown by the called
    ''' functions.
    ''' </summary>
    Private Sub VerificaPallet()
        Dim Ingreso As New VerificaIngreso_Class
        Dim Ubica As New Ubica_Class
        Dim UbicaConfirma As New ConfirmaUbica_Class
        If txtIDConjunto.Text <> Nothing Then
            If ValidaConjunto() Then
                If ObtieneConfiguracion() Then
                    ' The quantity passed is the pallet's own stored quantity, unlike
                    ' CancelaPallet, which passes 0.
                    Ingreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.Cantidad, DatosVerificacion.IDRol, "NO", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, DatosVerificacion.LoteFabricante, DatosVerificacion.LoteProveedor, DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)
                    If Not Ingreso.Err Then
                        'inicio las variables de la tarea ARRASTRE  
                        If ConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                            ' Location is assigned only when the configuration says SI, and
                            ' confirmation then needs its own SI. The refresh and field reset
                            ' below run only when both steps ran and succeeded. In every other
                            ' case the pallet ID stays in the field and the grids keep their
                            ' earlier content.
                            Ubica.AsignaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol)
                            If Not Ubica.Err Then
                                If ConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                                    UbicaConfirma.ConfirmaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol, 0)
                                    If Not UbicaConfirma.Err Then
                                        ' Rebinding both grids moves the verified pallet from the
                                        ' pending list to the verified list. Clearing and focusing
                                        ' the field readies the next scan.
                                        AplicaFiltro()
                                        txtIDConjunto.Text = Nothing
                                        txtIDConjunto.Focus()
                                    Else
                                        DisplayError(Me, UbicaConfirma.ErrorStr)
                                    End If
                                End If
                            Else
                                DisplayError(Me, Ubica.ErrorStr)
                            End If
                        End If
                    Else
                        DisplayError(Me, Ingreso.ErrorStr)
                    End If
                End If
            End If
        End If
        Ingreso = Nothing : Ubica = Nothing : UbicaConfirma = Nothing
    End Sub

    ''' <summary>
    ''' Verifies every pallet of the document that is pending verification (task type 1) with
    ''' quantity 0, which is the zero adjustment ConfirmarAjuste asks about. It stops at the first
    ''' pallet that fails, and earlier pallets stay verified. Bandera ends True only when the loop
    ''' finished every row, so the success message appears only then.
    ''' </summary>
    Private Sub CancelaPallet()
        Dim Ingreso As VerificaIngreso_Class
        ' This local shadows the Conjunto field, which is why the loop below writes Me.Conjunto to
        ' reach the cached one.
        Dim Conjunto As New Conjunto_Class
        Dim Bandera As Boolean = False
        Dim DtsDatos As DataSet
        Dim LonTabla As Integer
        Dim J As Integer

        Conjunto.IDBodega = CLng(txtIDBodega.Text)
        Conjunto.IDCompania = CLng(txtIDCompania.Text)

        If txtDocumentoIngreso.Text <> Nothing Then
            Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
            Conjunto.IDTipoTarea = 1

            ' Same query Grid uses for the pending grid, so the pallets adjusted here are the rows
            ' the user sees there.
            DtsDatos = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
            If Not Conjunto.Err Then
                If DtsDatos.Tables(0).Rows.Count > 0 Then
                    LonTabla = DtsDatos.Tables(0).Rows.Count - 1
                    For J = 0 To LonTabla

                        Ingreso = New VerificaIngreso_Class
                        ' Each pallet ID is put into the text box because ValidaConjunto reads it
                        ' from there. Page_Load clears the box afterwards.
                        txtIDConjunto.Text = DtsDatos.Tables(0).Rows(J).Item("IDConjunto")
                        ' Clearing both cached objects forces ObtieneConfiguracion to reload for
                        ' this pallet. Without it, every pallet would be verified with the first
                        ' pallet's product, document and configuration.
                        Me.Conjunto = Nothing : ConfiguracionIngreso = Nothing

                        If ValidaConjunto() Then
                            If ObtieneConfiguracion() Then
                                ' Quantity 0 is what makes this an adjustment to zero rather than
                                ' a normal verification.
                                Ingreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, 0, DatosVerificacion.IDRol, "NO", Me.Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, DatosVerificacion.LoteFabricante, DatosVerificacion.LoteProveedor, DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)
                                If Not Ingreso.Err Then
                                    Bandera = True
                                Else
                                    Bandera = False
                                    DisplayError(Me, Ingreso.ErrorStr)
                                    Exit For
                                End If
                            Else
                                Bandera = False
                                Exit For
                            End If
                        Else
                            Bandera = False
                            Exit For
                        End If
                        Ingreso = Nothing
                    Next
                Else
                    DisplayError(Me, "No existen Pallet pendientes de verificar")
                End If
            Else
                DisplayError(Me, Conjunto.ErrorStr)
            End If
        Else
            DisplayError(Me, "Debe indicar el Documento Ingreso")
        End If

        ' Example: three pending pallets that all succeed leave Bandera True and show the message.
        ' If the second fails, the loop exits with Bandera False and shows that error, while the
        ' first pallet remains verified.
        If Bandera Then
            DisplayMsg(Me, "Verificacion de Pallet", "Exito, se cancelaron los Pallet pendientes de verificar")
        End If

        Conjunto = Nothing
        DtsDatos = Nothing
        Ingreso = Nothing
    End Sub

    Private Sub ConfirmarAjuste()
        ' Only shows a confirmation dialog. The adjustment itself runs in Page_Load on a postback
        ' where txtConfirma reads SI.
        confirmWindow(Me, "Verificacion de Pallet", "Aceptar", "Cancelar", "¿Desea ajustar a cero los pallet pendientes de verificar?")
    End Sub

    'Liberacion de anden
    Private Function LiberacionAnden() As Boolean
        ' Frees the dock where the document's transport was received, reading the dock ID through
        ' the reception link. A non-numeric result, such as when no row matches, shows an error
        ' and returns False without calling the release.
        Dim Anden As New AndenPatio_Class(AndenPatioComun_Class.TipoConstructor.Recepcion)
        Dim DB As New DBNew_Class
        Dim Retorno As Boolean = False
        Dim IDAnden As String

        ' Single quotes in the document ID are doubled so the value stays one SQL string literal.
        IDAnden = DB.ObtienePrimerDato("SELECT IDAnden FROM RecepcionTransporte RT INNER JOIN RecepcionDoctoIngreso RDI ON RT.IDRecepcionTransporte=RDI.IDRecepcionTransporte WHERE RDI.IDDocumentoIngreso='" & Replace(txtDocumentoIngreso.Text, "'", "''") & "'")
        If IsNumeric(IDAnden) Then
            ' The warehouse text is passed to LiberaAndenSP as it stands, so it is checked to be
            ' numeric first.
            If IsNumeric(txtIDBodega.Text) Then
                Anden.LiberaAndenSP(txtIDBodega.Text, User.Identity.Name, IDAnden)
                If Anden.Err Then
                    DisplayError(Me, Anden.ErrorStr)
                Else
                    Retorno = True
                End If
            Else
                DisplayError(Me, "Debe de introducir una Bodega valida")
            End If
        Else
            DisplayError(Me, "No se encontro el Anden del documento")
        End If

        Anden = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Closes the receiving document: it runs the export interface, then frees the dock.
    ''' LiberacionAnden is evaluated first in the AndAlso, so the dock is freed even when the
    ''' interface failed. The success message and the emptying of both grids need both steps to
    ''' succeed.
    ''' </summary>
    Private Sub ExcepcionesAcuseRecibo(ByVal IDDocumentoIngreso As String)
        '   Ejecuto INTERFAZ
        Interfaz()
        '   Libero ANDEN
        If LiberacionAnden() AndAlso Not ErrorInterfaz Then
            DisplayMsg(Me, "Acuse de recibo", "Exito en el cierre del documento")
            DGDatos.DataSource = Nothing
            DGDatos.DataBind()
            DGDatos1.DataSource = Nothing
            DGDatos1.DataBind()
        End If
    End Sub

    ' Interface
    Private Sub Interfaz()
        ' Sends every document of the same transport reception through the export interface, not
        ' only the typed one: it finds the reception first and then selects all its documents. A
        ' failure whose text contains one of three messages (busy, deadlock, timeout, matched
        ' case-insensitively) is retried after a pause. Any other failure stops at once.
        Dim _Interfaz As New Interfaz_Class
        Dim RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim DB As New DBNew_Class
        Dim IDRecepcionTransporte As String
        Dim DataSetRecepcion As DataSet
        Dim Row As DataRow
        ' Declared outside the row loop and never reset, so the five retries form one budget for
        ' the whole reception. If the first document uses four, a later document gets at most one.
        Dim Contador As Integer = 0

        ' The reception ID comes from the typed document. The loop below then takes each document
        ' of that reception in turn.
        IDRecepcionTransporte = DB.ObtienePrimerDato("SELECT IDRecepcionTransporte FROM RecepcionDoctoIngreso WHERE IDDocumentoIngreso='" & Replace(txtDocumentoIngreso.Text, "'", "''") & "'")
        RecepcionDoctoIngreso.IDRecepcionTransporte = IDRecepcionTransporte

        DataSetRecepcion = RecepcionDoctoIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXRecepcion)

        For Each Row In DataSetRecepcion.Tables(0).Rows
            _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, Row.Item("IDDocumentoIngreso"), IDRecepcionTransporte)
            If _Interfaz.Err Then
                ' In the worst case, five retries of 2000 ms each hold the request for about ten
                ' seconds, because Sleep blocks the thread serving it.
                While Contador < 5
                    If InStr(_Interfaz.ErrorStr, "El sistema se encuentra ocupado. Intente nuevamente.", CompareMethod.Text) > 0 Or InStr(_Interfaz.ErrorStr, "was deadlocked on lock resources", CompareMethod.Text) > 0 Or InStr(_Interfaz.ErrorStr, "The timeout period elapsed", CompareMethod.Text) > 0 Then
                        Sleep(2000)
                        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoIngresoExportacion, Row.Item("IDDocumentoIngreso"), IDRecepcionTransporte)
                        If Not _Interfaz.Err Then
                            Exit While
                        End If
                    Else
                        Exit While
                    End If
                    Contador += 1
                End While
                ' Checked again because the retry loop can end on an exhausted budget or on a
                ' non-transient message. Either way the remaining documents are skipped, and
                ' ErrorInterfaz blocks the success message.
                If _Interfaz.Err Then
                    DisplayError(Me, _Interfaz.ErrorStr)
                    ErrorInterfaz = True
                    Exit For
                End If
            End If
        Next

        _Interfaz = Nothing
        If Not DataSetRecepcion Is Nothing Then
            DataSetRecepcion.Dispose()
            DataSetRecepcion = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A document can be closed only when none of its pallets still has task type 1 or 13, counted
    ''' with the pallet option. With a count of zero it returns whatever RevisaDocumentoIngreso
    ''' returns. A count error or a positive count shows a message and returns False.
    ''' </summary>
    Private Function ValidaVerificacion(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim CantidadadTarea As Double, Retorno As Boolean = False

        Conjunto.IDDocumentoIngreso = _IDDocumentoIngreso
        ' Concatenating the two enum values gives the list "1,13".
        Conjunto.ListaTipoTarea = TipoTarea.PorVerificarConjunto & "," & TipoTarea.PreverificacionConjunto
        CantidadadTarea = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaTipoTareaDoctoIngreso, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Conjunto.Err Then
            DisplayError(Me, Conjunto.ErrorStr)
        ElseIf CantidadadTarea > 0 Then
            DisplayError(Me, "Existe(n) pallet(s) del documento " & _IDDocumentoIngreso & " que no se han preverificado o verificado")
        Else
            Retorno = RevisaDocumentoIngreso(_IDDocumentoIngreso)
        End If
        Return Retorno
    End Function

    ''' <summary>
    ''' Marks as partially received every detail line whose customs quantity is below its received
    ''' quantity, stopping at the first failed update. It then lets RevisaEstadoDocumentoIngreso set
    ''' the document state. A read error, no lines or a failed update return False.
    ''' </summary>
    Private Function RevisaDocumentoIngreso(ByVal _IDDocumentoIngreso As String) As Boolean
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim DtsDatos As DataSet
        Dim DtbDatos As DataTable = Nothing
        Dim DtrDatos As DataRow
        Dim Renglon As Integer = 0
        Dim IDDetalleIngreso As Integer
        Dim CantidadPedida As Double
        Dim Retorno As Boolean = False

        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DtsDatos = DetalleIngreso.Selecciona()
        If DetalleIngreso.Err Then
            DisplayError(Me, DetalleIngreso.ErrorStr)
        Else
            DtbDatos = DtsDatos.Tables(0)
            ' An empty detail table counts as missing data, so the document state is not touched.
            If DtbDatos.Rows.Count > 0 Then
                For Each DtrDatos In DtbDatos.Rows
                    ' Rows are read through the Renglon index, which advances in step with the For
                    ' Each, so it always points at the current row.
                    IDDetalleIngreso = DtbDatos.Rows(Renglon).Item("IDDetalleIngreso")
                    ' Despite its name, CantidadPedida holds the received quantity here, with null
                    ' read as 0.
                    CantidadPedida = IIf(DtbDatos.Rows(Renglon).IsNull("CantidadRecibida"), 0, DtbDatos.Rows(Renglon).Item("CantidadRecibida"))
                    ' Example: customs 8 and received 10 sets the line to RecibidoParcial. Customs
                    ' 10 and received 10, or customs null and nothing received, leave the line
                    ' unchanged and count as success.
                    If CDbl(IIf(DtbDatos.Rows(Renglon).IsNull("CantidadAduana"), 0, DtbDatos.Rows(Renglon).Item("CantidadAduana"))) < CantidadPedida Then
                        Retorno = ModificaEstadoDetalleIngreso(_IDDocumentoIngreso, IDDetalleIngreso)
                    Else
                        Retorno = True
                    End If
                    If Not Retorno Then
                        Exit For
                    End If
                    Renglon += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngreso.IDDocumentoIngreso)
            End If
        End If

        ' The same DetalleIngreso object is passed on, so its IDDocumentoIngreso scopes the counts
        ' taken there.
        If Retorno Then
            Retorno = RevisaEstadoDocumentoIngreso(DetalleIngreso)
        End If

        DetalleIngreso = Nothing
        If Not DtsDatos Is Nothing Then
            DtsDatos.Dispose()
            DtsDatos = Nothing
        End If
        If Not DtbDatos Is Nothing Then
            DtbDatos.Dispose()
            DtbDatos = Nothing
        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Derives the document state from its lines: Recibido when every line is Recibido,
    ''' RecibidoParcial otherwise. Example: 5 lines with 5 received gives Recibido; 5 lines with 3
    ''' or none received gives RecibidoParcial. A document with no lines shows an error and returns
    ''' False.
    ''' </summary>
    Private Function RevisaEstadoDocumentoIngreso(ByVal DetalleIngreso As DetalleIngreso_Class) As Boolean
        Dim DocumentoIngreso As New DocumentoIngreso_Class()
        Dim CantidadEstados As Integer
        Dim CantidadEstadosNE As Integer
        Dim Retorno As Boolean = False

        CantidadEstados = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)
        If DetalleIngreso.Err Then
            DisplayError(Me, DetalleIngreso.ErrorStr)
        Else
            If CantidadEstados > 0 Then
                ' Set before the second count, which uses the per-state option, so that count is
                ' the number of lines already in state Recibido.
                DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
                CantidadEstadosNE = DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If DetalleIngreso.Err Then
                    DisplayError(Me, DetalleIngreso.ErrorStr)
                Else
                    If CantidadEstadosNE > 0 Then
                        If CantidadEstados = CantidadEstadosNE Then
                            Retorno = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.Recibido)
                        Else
                            Retorno = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        Retorno = ModificaEstadoDocumentoIngreso(DetalleIngreso.IDDocumentoIngreso, EstadoIngreso.RecibidoParcial)
                    End If
                End If
            Else
                DisplayError(Me, "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & DetalleIngreso.IDDocumentoIngreso)
            End If
        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Writes a new state for the document through the state-only update option. Returns True on
    ''' success and shows the error otherwise.
    ''' </summary>
    Private Function ModificaEstadoDocumentoIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDEstadoIngreso As Integer) As Boolean
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim Retorno As Boolean = False

        DocumentoIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DocumentoIngreso.IDEstadoIngreso = _IDEstadoIngreso

        DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)
        If DocumentoIngreso.Err Then
            DisplayError(Me, DocumentoIngreso.ErrorStr)
        Else
            Retorno = True
        End If

        DocumentoIngreso = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Sets one detail line to RecibidoParcial. Called only from RevisaDocumentoIngreso, for lines
    ''' whose customs quantity is below the received one.
    ''' </summary>
    Private Function ModificaEstadoDetalleIngreso(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer) As Boolean
        Dim DetalleIngreso As New DetalleIngreso_Class()
        Dim Retorno As Boolean = False

        DetalleIngreso.IDDocumentoIngreso = _IDDocumentoIngreso
        DetalleIngreso.IDDetalleIngreso = _IDDetalleIngreso
        DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial

        DetalleIngreso.Modifica(DetalleIngreso_Class.TipoModificacion.EstadoIngreso)
        If DetalleIngreso.Err Then
            DisplayError(Me, DetalleIngreso.ErrorStr)
        Else
            Retorno = True
        End If

        DetalleIngreso = Nothing

        Return Retorno
    End Function

    ''' <summary>
    ''' Checks that the scanned pallet can be loaded and is waiting for verification, which
    ''' ConjuntoTarea reports as task type 1. A read error and another task type give the same
    ''' message. On success, DatosVerificacion.IDConjunto holds the trimmed ID and the configuration
    ''' is loaded.
    ''' </summary>
    Private Function ValidaConjunto() As Boolean
        Dim Verifica As New VerificaIngreso_Class
        Dim Variables As New VariablesRF_Class
        Dim ConjuntoAduana As New ConjuntoAduana_Class
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim Retorno As Boolean = False
        Dim IDTipoTareaAduana, TareaValidacion As Integer, Izquierda As String

        ' For one sub-project, long scanned codes are cut down. Any length above 12 other than 15
        ' keeps the last 9 characters, trimmed and padded on the right with zeros to 12. Example:
        ' a 14-character code ending in 123456789 becomes 123456789000. Codes of 12 or fewer
        ' characters, or exactly 15, stay unchanged.
        If Common_Class.ObtieneSubProyecto(Session("cia")) = "smartbox" Then
            If Len(txtIDConjunto.Text) > 12 And Len(txtIDConjunto.Text) <> 15 Then
                Izquierda = Right(txtIDConjunto.Text, 9).ToString.Trim.PadRight(12, CChar("0"))
                txtIDConjunto.Text = Izquierda
            End If
        End If

        ' Comparing with Nothing is true for an empty string in VB, so a blank or all-space entry
        ' reaches the error below.
        If Trim(txtIDConjunto.Text) <> Nothing Then
            DatosVerificacion.IDConjunto = Trim(txtIDConjunto.Text)
            ' Loading the configuration here means any pallet, document or configuration read
            ' error stops validation, with that error already shown.
            If ObtieneConfiguracion() Then
                ConjuntoTarea.IDConjunto = Trim(txtIDConjunto.Text)
                ConjuntoTarea.SeleccionaProceso()
                If Not ConjuntoTarea.Err Then
                    If ConjuntoTarea.IDTipoTarea = 1 Then
                        Retorno = True
                    Else
                        DisplayError(Me, "El pallet no esta pendiente de este proceso")
                    End If
                Else
                    DisplayError(Me, "El pallet no esta pendiente de este proceso")
                End If
            End If
        Else
            DisplayError(Me, "Debe indicar el pallet a verificar")
        End If

        Return Retorno
    End Function

    ''' <summary>
    ''' Loads the pallet by key and copies its data into DatosVerificacion. It then reads the
    ''' pallet's document for the receiving type, and loads ConfiguracionIngreso by warehouse,
    ''' company, receiving type and product. When both cached objects already exist it returns True
    ''' without reading, so the data stays that of the pallet loaded first in this request unless
    ''' the caller clears them.
    ''' </summary>
    Private Function ObtieneConfiguracion() As Boolean
        Dim Ingreso As New DocumentoIngreso_Class
        Dim Retorno As Boolean = False
        Dim DtsDatos As DataSet

        ' Falls back to the raw text box when no caller has set the ID. Unlike ValidaConjunto,
        ' this value is not trimmed.
        If DatosVerificacion.IDConjunto = Nothing Then
            DatosVerificacion.IDConjunto = txtIDConjunto.Text
        End If

        ' Or evaluates both sides, and either object being Nothing triggers a full reload of both.
        If ConfiguracionIngreso Is Nothing Or Conjunto Is Nothing Then
            Conjunto = New Conjunto_Class
            Conjunto.IDConjunto = DatosVerificacion.IDConjunto
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Not Conjunto.Err Then
                DatosVerificacion.IDBodega = Conjunto.IDBodega
                DatosVerificacion.IDCompania = Conjunto.IDCompania
                DatosVerificacion.IDProducto = Conjunto.IDProducto
                DatosVerificacion.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                ' The role comes from the session, not from the pallet record.
                DatosVerificacion.IDRol = Session("Rol")
                DatosVerificacion.Cantidad = Conjunto.Cantidad
                DatosVerificacion.LoteProveedor = Conjunto.LoteProveedor
                DatosVerificacion.LoteFabricante = Conjunto.LoteFabricante
                DatosVerificacion.LoteInterno = Conjunto.LoteInterno
                DatosVerificacion.IDEstadoCalidad = Conjunto.IDEstadoCalidad
                DatosVerificacion.CajasPorConjunto = Conjunto.CajaXConjunto

                Ingreso.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                ' The document is read only for its receiving type, which together with warehouse,
                ' company and product selects the configuration row.
                Ingreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not Ingreso.Err Then
                    ' The configuration object is created only after the document read succeeds,
                    ' so an earlier failure leaves it Nothing and the next call reloads
                    ' everything.
                    ConfiguracionIngreso = New ConfiguracionIngreso_Class
                    DatosVerificacion.IDTipoIngreso = Ingreso.IDTipoIngreso
                    ConfiguracionIngreso.IDBodega = DatosVerificacion.IDBodega
                    ConfiguracionIngreso.IDCompania = DatosVerificacion.IDCompania
                    ConfiguracionIngreso.IDTipoIngreso = DatosVerificacion.IDTipoIngreso
                    ConfiguracionIngreso.IDProducto = DatosVerificacion.IDProducto
                    ConfiguracionIngreso.SeleccionaProceso()
                    If Not ConfiguracionIngreso.Err Then
                        Retorno = True
                    Else
                        DisplayError(Me, ConfiguracionIngreso.ErrorStr)
                    End If
                Else
                    DisplayError(Me, Ingreso.ErrorStr)
                End If
            Else
                DisplayError(Me, Conjunto.ErrorStr)
            End If
        Else
            Retorno = True
        End If
        Ingreso = Nothing

        Return Retorno
    End Function

    ''' <summary>
    ''' Access check run on every request before any other work; the four numeric arguments go to
    ''' Seguridad.Valida as they stand. On a postback, a cookie is first removed through
    ''' Seguridad.EliminaCookie. A failed check redirects to the invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Seguridad As New Seguridad_Class

        If Me.Page.IsPostBack Then
            Seguridad.EliminaCookie(Me.Page)
        End If

        If Not Seguridad.Valida(User.Identity.Name, Session("Rol"), 1, 2, 16, 5) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
            Exit Sub
        End If

        Seguridad = Nothing
    End Sub

    ''' <summary>
    ''' First-load setup: the company comes from the session, and txtConfirma is set to NO so no
    ''' bulk adjustment is pending. Then the last warehouse and document this user worked with are
    ''' restored.
    ''' </summary>
    Private Sub InicializaForma()

        txtIDCompania.Text = Session("Cia")
        txtNombreCompania.Text = Session("CiaDesc")
        txtConfirma.Text = "NO"

        ObtieneValores()
    End Sub

    ''' <summary>
    ''' Validates the filter and rebinds the grids. An empty warehouse only clears its name, with no
    ''' message. A non-numeric warehouse or an empty document shows an error and leaves the grids as
    ''' they were. The names are refreshed only once both checks pass.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If txtIDBodega.Text <> Nothing Then
            If IsNumeric(txtIDBodega.Text) Then
                If txtDocumentoIngreso.Text <> Nothing Then
                    txtNombreBodega.Text = Bodega_Class.readIndex(txtIDBodega.Text)
                    If txtIDCompania.Text <> Nothing Then
                        txtNombreCompania.Text = Compania_Class.readIndex(txtIDCompania.Text)
                    Else
                        txtNombreCompania.Text = Nothing
                    End If
                    refreshGrid()
                Else
                    DisplayError(Me, "El campo Documento Ingreso es obligatorio")
                End If
            Else
                DisplayError(Me, "El campo IDBodega debe ser numerico")
            End If
        Else
            txtNombreBodega.Text = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sorts by pallet ID in ascending order before Grid applies the filters.
    ''' </summary>
    Private Sub refreshGrid()
        Dim Conj As New Conjunto_Class
        Conj.CampoOrdena = "C.IDConjunto"
        Conj.TipoOrdena = "ASC"

        Grid(Conj)
        Conj = Nothing
    End Sub

    ''' <summary>
    ''' Binds the pending grid (task type 1 with detail) and the already-verified grid from two
    ''' queries on the same object, with the error flag checked once after both. When the pending
    ''' grid has rows, the current warehouse and document are saved for this user, so the next first
    ''' load restores them.
    ''' </summary>
    Private Sub Grid(ByVal _Conjunto As Conjunto_Class)
        Dim DatosDGD As DataSet, DatosDGD1 As DataSet

        ' CLng relies on AplicaFiltro having checked the warehouse as numeric. The company text
        ' comes from the session on first load.
        _Conjunto.IDBodega = CLng(txtIDBodega.Text)
        _Conjunto.IDCompania = CLng(txtIDCompania.Text)
        If txtDocumentoIngreso.Text <> Nothing Then _Conjunto.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        _Conjunto.IDTipoTarea = 1

        ' The warehouse, company, document and task-type filters apply to both queries because
        ' they run on the same object.
        DatosDGD = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalle)
        DatosDGD1 = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaConjuntosYaVerificados)

        If _Conjunto.Err Then
            DisplayError(Me, _Conjunto.ErrorStr)
        Else
            DGDatos.DataSource = DatosDGD
            DGDatos.DataBind()

            DGDatos1.DataSource = DatosDGD1
            DGDatos1.DataBind()

            If DGDatos.Items.Count > 0 Then
                EscribeValores()
            End If
        End If

        If Not DatosDGD Is Nothing Then
            DatosDGD.Dispose()
            DatosDGD = Nothing
        End If
        If Not DatosDGD1 Is Nothing Then
            DatosDGD1.Dispose()
            DatosDGD1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Saves the filter under the login name. ObtieneValores reads it back under lblUsuario.Text,
    ''' which Page_Load fills with that same name.
    ''' </summary>
    Private Sub EscribeValores()
        Dim Vars As New VariablesPC_Class

        ' Keys join the page path and field name, e.g.
        ' "/LORSANIX/Recepcion/ent_verificaconjunto.aspx.IDBodega". ObtieneValores reads the same
        ' keys.
        Vars.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega", txtIDBodega.Text)
        Vars.Escribe(User.Identity.Name, Me.Page.Request.Url.AbsolutePath.ToString() & ".DocumentoIngreso", txtDocumentoIngreso.Text)
        If Vars.Err Then
            DisplayError(Me, "No se escribieron los valores de las variables de la pagina")
        End If
    End Sub

    ''' <summary>
    ''' Depends on lblUsuario.Text already holding the login name. Page_Load sets it just before
    ''' InicializaForma calls this, so moving that line after the call would change the user part of
    ''' the lookup.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim Vars As New VariablesPC_Class

        txtIDBodega.Text = Vars.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".IDBodega")
        txtDocumentoIngreso.Text = Vars.ObtieneValor(lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString() & ".DocumentoIngreso")

        Vars = Nothing
    End Sub

    ''' <summary>
    ''' Next free detail line number for the typed document: the current maximum plus one, so a
    ''' maximum of 7 gives 8. On a read error the message is shown here, which is why cmdAceptar
    ''' shows nothing more in that case.
    ''' </summary>
    Private Function MaxDetalle() As Long
        Dim Detalle As New DetalleIngreso_Class, IndiceMaximo As Long, IndiceSiguiente As Long

        Detalle.IDDocumentoIngreso = Trim(txtDocumentoIngreso.Text)
        IndiceMaximo = Detalle.Maximo()
        If Not Detalle.Err Then
            IndiceSiguiente = IndiceMaximo + 1
        Else
            DisplayError(Me, Detalle.ErrorStr)
        End If

        Detalle = Nothing

        Return IndiceSiguiente
    End Function
    '   Valida que el pallet o caja no exista en el sistema
    Protected Function _ExisteConjuntoVigente(ByRef _IDConjunto As String) As Boolean
        ' True only when a pallet with exactly this ID exists for the same company and warehouse;
        ' the first value found is compared to the argument as a string. Quotes in the ID are
        ' doubled for the SQL literal. Company and warehouse go through CLng, and cmdAceptar
        ' checks both as numeric before calling.
        Dim DB As New DBNew_Class
        Dim Retorno As Boolean = False, SQL As String

        SQL = "  SELECT IDConjunto FROM Conjunto(NOLOCK)"
        SQL &= " WHERE IDCompania = " & CLng(txtIDCompania.Text)
        SQL &= " AND IDBodega=" & CLng(txtIDBodega.Text)
        SQL &= " AND IDConjunto='" & Replace(_IDConjunto, "'", "''") & "'"
        If DB.ObtienePrimerDato(SQL) = _IDConjunto Then
            Retorno = True
        End If

        DB.Dispose()

        Return Retorno
    End Function

    ''' <summary>
    ''' Registers the line with verification but without location, and sets message type 2. The two
    ''' methods below differ only in the Ingreso method called and the message type. All three pass
    ''' 0 where TipoIngreso's direct call passes the destination.
    ''' </summary>
    Private Sub VerificaNoUbica _
    (ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer _
    , ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String _
    , ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String _
    , ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double _
    , ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
        , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
        , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0)
        _TipoMensaje = 2
    End Sub

    ''' <summary>
    ''' Registers the line with verification and location assignment, and sets message type 3.
    ''' </summary>
    Private Sub VerificaUbica _
    (ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer _
    , ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String _
    , ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String _
    , ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double _
    , ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
        , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
        , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0)
        _TipoMensaje = 3
    End Sub

    ''' <summary>
    ''' Registers the line with verification, location and its confirmation, and sets message type
    ''' 4.
    ''' </summary>
    Private Sub VerificaUbicaConfirma _
    (ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer _
    , ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String _
    , ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String _
    , ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double _
    , ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
        , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
        , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, 0, _CajaXConjunto, _UnidadXCaja, 0, 0)
        _TipoMensaje = 4
    End Sub

    '   determina el tipo de ingreso
    Private Sub TipoIngreso _
    (ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, ByVal _IDBodega As Long, ByVal _IDUsuario As String, ByVal _IDTipoContenedor As Integer _
    , ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, ByVal _IDUbicacion As Long, ByVal _LoteFabricante As String, ByVal _LoteProveedor As String _
    , ByVal _FacturaOriginal As String, ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, ByVal _Observacion As String _
    , ByVal _Cantidad As Double, ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _CajaXConjunto As Integer, ByVal _UnidadXCaja As Double _
    , ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer, ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String _
    , ByRef _ConfirmacionAutomatica As String, ByRef _IDDestino As String)

        ' Picks how far the line is processed from three configuration flags. NO verification
        ' gives a plain entry (type 1). SI with location NO gives type 2. SI with location SI
        ' gives type 3 when confirmation is NO, and type 4 for any other confirmation value. A
        ' verification flag other than SI or NO, or SI with a location flag other than SI or NO,
        ' calls nothing and leaves _TipoMensaje unchanged.
        If _VerificacionAutomatica = "NO" Then
            _Ingreso.CreaIngresoDetalle _
            (_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
            , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
            , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, 0, _IDDestino, _CajaXConjunto, _UnidadXCaja, 0, 0)
            _TipoMensaje = 1
        End If
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbica _
            (_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
            , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
            , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja _
            , _Ingreso, _TipoMensaje)
        End If
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbica _
                (_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
                , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
                , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja _
                , _Ingreso, _TipoMensaje)
            Else
                VerificaUbicaConfirma _
                (_IDDocumentoIngreso, _IDDetalleIngreso, _IDBodega, _IDUsuario, _IDTipoContenedor _
                , _IDEstadoCalidad, _IDArmado, _IDUbicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal, _FechaFactura _
                , _FechaCaducidad, _Observacion, _Cantidad, _IDRol, _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja _
                , _Ingreso, _TipoMensaje)
            End If
        End If
    End Sub

    '   muestra mensaje
    Private Sub Mensaje(ByVal _TipoMensaje As Integer)
        ' Any type outside 1 to 4 shows nothing. This includes the 0 that RecibeCompleto starts
        ' with when TipoIngreso picked no branch.
        Select Case _TipoMensaje
            Case 1
                DisplayMsg(Me, "Recibo de producto", "Ingreso de producto terminado con exito", True)
            Case 2
                DisplayMsg(Me, "Recibo de producto", "Ingreso y verificacion de producto terminado con exito", True)
            Case 3
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y ubicacion de producto terminado con exito", True)
            Case 4
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y arrastre de producto terminado con exito", True)
        End Select
    End Sub
    '--------------------------------------------------
    Private Sub RecibeCompleto _
     (ByRef _IDDetalleIngreso As String, ByRef _IDEstadoCalidad As String, ByVal _Cantidad As Double _
     , ByRef _LoteFabricante As String, ByRef _LoteProveedor As String, ByRef _FacturaOriginal As String _
     , ByVal _FechaFactura As Date, ByRef _NumeroPartidaOriginal As Integer, ByRef _FechaCaducidad As Date, ByRef _Observacion As String _
     , ByRef _VerificacionAutomatica As String, ByRef _UbicacionAutomatica As String _
     , ByRef _ConfirmacionAutomatica As String, ByRef _IDNivelImpresionEtiqueta As Integer, ByRef _IDTipoContenedor As Integer _
     , ByRef _IDArmado As Integer, ByRef _CajaXConjunto As Long, ByRef _UnidadXCaja As Double, ByRef _IDDestino As String)
        ' Receives one detail line through TipoIngreso, then shows the matching message and
        ' verifies the pallet still in txtIDConjunto. The armado argument carries the -1 or -2
        ' computed by RecepcionDetalleIngreso. The warehouse text is converted implicitly to the
        ' Long parameter.
        Dim Ingreso As New Ingreso_Class, MensajeIngreso As Integer

        ' Ubicacion is called inline to supply the dock's location as the target. When that
        ' location cannot be read it shows its error and yields 0, and the line is still
        ' registered with location 0.
        TipoIngreso _
        (txtDocumentoIngreso.Text.Trim, _IDDetalleIngreso, txtIDBodega.Text, User.Identity.Name, _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, Ubicacion, _LoteFabricante, _LoteProveedor, _FacturaOriginal, _NumeroPartidaOriginal _
        , _FechaFactura, _FechaCaducidad, _Observacion, _Cantidad, Session("Rol"), _IDNivelImpresionEtiqueta, _CajaXConjunto, _UnidadXCaja, Ingreso _
        , MensajeIngreso, _VerificacionAutomatica, _UbicacionAutomatica, _ConfirmacionAutomatica, _IDDestino)

        If Not Ingreso.Err Then
            Mensaje(MensajeIngreso)
            ' Verification runs only after a successful entry, so the pallet is not verified when
            ' its line failed.
            VerificaPallet()
        Else
            DisplayError(Me, Ingreso.ErrorStr, True)
        End If

        Ingreso = Nothing
    End Sub

    ''' <summary>
    ''' Reads the single detail line given by _IDDetalleIngreso for this document, warehouse and
    ''' company, and receives it through RecibeCompleto. Product-level receiving settings take
    ''' precedence over the general ones column by column through ISNULL.
    ''' </summary>
    Private Function RecepcionDetalleIngreso(ByRef _IDDetalleIngreso As String) As Boolean
        Dim DB As New DBNew_Class
        Dim DtbDatos As DataTable, SQLString As String, Renglon As Integer = 0
        Dim IDEstadoCalidad As String, Cantidad As Double, LoteFabricante As String, LoteProveedor As String, FacturaOriginal As String _
        , FechaFactura As Date, NumeroPartidaOriginal As Integer, FechaCaducidad As Date, Observacion As String, VerificacionAutomatica As String, UbicacionAutomatica As String _
        , ConfirmacionAutomatica As String, IDNivelImpresionEtiqueta As Integer, IDTipoContenedor As Integer, IDArmado As Integer, CajaXConjunto As Long, UnidadXCaja As Double, SolicitaArmado As String _
        , IDDestino As String

        Dim ArmadoCajaXConjunto As Integer = -1, ArmadoUnidadXCaja As String = Nothing

        SQLString = "SELECT DI.IDDetalleIngreso, ISNULL(DI.IDEstadoCalidad,ISNULL(CPI.IDEstadoCalidad,CI.IDEstadoCalidad))IDEstadoCalidad,  "
        SQLString &= "     DI.LoteFabricante, DI.LoteProveedor, DI.NumeroPartidaOriginal, "
        SQLString &= vbTab & "    DI.FacturaOriginal, DI.FechaFactura, DI.FechaCaducidad, DI.Observacion, "
        ' The quantity to receive is what is still outstanding: ordered minus received, with null
        ' received read as 0. For a line added by cmdAceptar, with CantidadPedida 1 and nothing
        ' received, this gives 1.
        SQLString &= "     DI.CantidadPedida-IsNull(DI.CantidadRecibida,0)Cantidad,"
        SQLString &= vbTab & "    ISNULL(CPI.VerificacionAutomatica,CI.VerificacionAutomatica)VerificacionAutomatica, "
        SQLString &= vbTab & "    ISNULL(CPI.UbicacionAutomatica,CI.UbicacionAutomatica)UbicacionAutomatica, "
        SQLString &= vbTab & "    ISNULL(CPI.ConfirmacionAutomatica,CI.ConfirmacionAutomatica)ConfirmacionAutomatica, "
        SQLString &= vbTab & "    ISNULL(CPI.IDNivelImpresion,CI.IDNivelImpresion)IDNivelImpresionEtiqueta, "
        SQLString &= vbTab & "    ISNULL(CPI.IDTipoContenedor,CI.IDTipoContenedor)IDTipoContenedor, "
        SQLString &= vbTab & "    DI.CajaXConjunto, DI.UnidadXCaja, ISNULL(CPI.SolicitaArmado,CI.SolicitaArmado)SolicitaArmado,"
        ' IDDestino is always NULL from this query, so the destination passed on is Nothing.
        SQLString &= "     NULL IDDestino"
        SQLString &= " FROM DocumentoIngreso DocI(NOLOCK)"
        SQLString &= vbTab & "    INNER JOIN DetalleIngreso DI(NOLOCK)ON DocI.IDDocumentoIngreso=DI.IDDocumentoIngreso And DocI.IDCompania=DI.IDCompania"
        SQLString &= vbTab & "    INNER JOIN ConfiguracionIngreso CI(NOLOCK)ON DocI.IDBodega=CI.IDBodega AND DocI.IDCompania=CI.IDCompania And DocI.IDTipoIngreso=CI.IDTipoIngreso "
        SQLString &= vbTab & "    LEFT JOIN ConfiguracionProductoIngreso CPI(NOLOCK)ON DocI.IDBodega=CPI.IDBodega AND DocI.IDCompania=CPI.IDCompania And DI.IDProducto=CPI.IDProducto"

        SQLString &= " WHERE DocI.IDDocumentoIngreso='" & Replace(txtDocumentoIngreso.Text.Trim, "'", "''") & "'"
        SQLString &= vbTab & "    AND DocI.IDBodega=" & CLng(txtIDBodega.Text.Trim)
        SQLString &= vbTab & "    AND DocI.IDCompania=" & CLng(txtIDCompania.Text)
        ' Only lines in state 1 or 2 are read, so a line already Recibido yields no row and
        ' nothing is received.
        SQLString &= vbTab & "    AND DI.IDEstadoIngreso IN (1,2)"
        SQLString &= vbTab & "    AND DI.IDDetalleIngreso = " & _IDDetalleIngreso

        ' The first table holds the rows. An empty table receives nothing and ends without a
        ' message.
        DtbDatos = DB.ObtienConsulta(SQLString).Tables(0)
        If DtbDatos.Rows.Count > 0 Then
            '   renglones a recibir
            For Each DtrDatos As DataRow In DtbDatos.Rows
                ' Written back through ByRef, so the caller's variable ends up with the ID as read
                ' from the row.
                _IDDetalleIngreso = DtbDatos.Rows(Renglon).Item("IDDetalleIngreso")

                IDEstadoCalidad = DtbDatos.Rows(Renglon).Item("IDEstadoCalidad")
                Cantidad = DtbDatos.Rows(Renglon).Item("Cantidad")
                ' IIf returns Object, so Nothing becomes Nothing for a String, the type's default
                ' for a Date, and 0 for numeric variables.
                LoteFabricante = IIf(DtbDatos.Rows(Renglon).IsNull("LoteFabricante"), Nothing, DtbDatos.Rows(Renglon).Item("LoteFabricante"))
                LoteProveedor = IIf(DtbDatos.Rows(Renglon).IsNull("LoteProveedor"), Nothing, DtbDatos.Rows(Renglon).Item("LoteProveedor"))
                FacturaOriginal = IIf(DtbDatos.Rows(Renglon).IsNull("FacturaOriginal"), Nothing, DtbDatos.Rows(Renglon).Item("FacturaOriginal"))
                FechaFactura = IIf(DtbDatos.Rows(Renglon).IsNull("FechaFactura"), Nothing, DtbDatos.Rows(Renglon).Item("FechaFactura"))
                NumeroPartidaOriginal = IIf(DtbDatos.Rows(Renglon).IsNull("NumeroPartidaOriginal"), Nothing, DtbDatos.Rows(Renglon).Item("NumeroPartidaOriginal"))
                FechaCaducidad = IIf(DtbDatos.Rows(Renglon).IsNull("FechaCaducidad"), Nothing, DtbDatos.Rows(Renglon).Item("FechaCaducidad"))
                Observacion = IIf(DtbDatos.Rows(Renglon).IsNull("Observacion"), Nothing, DtbDatos.Rows(Renglon).Item("Observacion"))
                VerificacionAutomatica = DtbDatos.Rows(Renglon).Item("VerificacionAutomatica")
                UbicacionAutomatica = DtbDatos.Rows(Renglon).Item("UbicacionAutomatica")
                ConfirmacionAutomatica = DtbDatos.Rows(Renglon).Item("ConfirmacionAutomatica")
                IDNivelImpresionEtiqueta = DtbDatos.Rows(Renglon).Item("IDNivelImpresionEtiqueta")
                IDTipoContenedor = DtbDatos.Rows(Renglon).Item("IDTipoContenedor")
                IDDestino = IIf(DtbDatos.Rows(Renglon).IsNull("IDDestino"), Nothing, DtbDatos.Rows(Renglon).Item("IDDestino"))
                SolicitaArmado = DtbDatos.Rows(Renglon).Item("SolicitaArmado")

                ' SolicitaArmado decides boxes per pallet and units per box. Example with Cantidad
                ' 5 and both columns null: SI, NO, VARIABLE and SINORIGEN give 0 and 0;
                ' IGUALCANTIDAD gives 5 boxes of 1; UXCYCXC1 gives 1 and 1; UXCIGUAL1 gives 5 and
                ' 1; any other value gives 1 box of 5.
                Select Case SolicitaArmado
                    Case "SI"
                        ArmadoCajaXConjunto = -1
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case "NO"
                        ArmadoCajaXConjunto = -1
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case "VARIABLE"
                        ArmadoCajaXConjunto = -1
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case "IGUALCANTIDAD"
                        ArmadoCajaXConjunto = -1
                        CajaXConjunto = Cantidad : UnidadXCaja = 1
                    ' This case, the next one and Case Else leave ArmadoCajaXConjunto at its
                    ' earlier value, which is -1 unless a previous row was SINORIGEN.
                    Case "UXCYCXC1"
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), 1, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), 1, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case "UXCIGUAL1"
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), Cantidad, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), 1, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case "SINORIGEN"
                        'Parametro para que acepte directamente la cantidad recibida en popup
                        ArmadoCajaXConjunto = -2
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                    Case Else
                        CajaXConjunto = IIf(DtbDatos.Rows(Renglon).IsNull("CajaXConjunto"), 1, DtbDatos.Rows(Renglon).Item("CajaXConjunto"))
                        UnidadXCaja = IIf(DtbDatos.Rows(Renglon).IsNull("UnidadXCaja"), Cantidad, DtbDatos.Rows(Renglon).Item("UnidadXCaja"))
                End Select

                ' Each row is received and verified right away, inside the loop.
                RecibeCompleto _
                (_IDDetalleIngreso, IDEstadoCalidad, Cantidad, LoteFabricante, LoteProveedor, FacturaOriginal, FechaFactura, NumeroPartidaOriginal _
                , FechaCaducidad, Observacion, VerificacionAutomatica, UbicacionAutomatica, ConfirmacionAutomatica, IDNivelImpresionEtiqueta, IDTipoContenedor, ArmadoCajaXConjunto, CajaXConjunto, UnidadXCaja, IDDestino)

                Renglon += 1
            Next
        End If
    End Function

    '   Ubicacion
    Private Function Ubicacion() As Integer
        ' Finds the location of the dock the document arrived at. It follows the document to its
        ' transport reception, then to that reception's warehouse and dock, then to the dock's
        ' location. Any failed lookup shows its error and returns 0.
        Dim RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
        Dim RecepcionTransporte As New RecepcionTransporte_Class
        Dim UbicacionAnden As New UbicacionAnden_Class
        Dim IDUbicacion As Integer

        RecepcionDoctoIngreso.IDDocumentoIngreso = txtDocumentoIngreso.Text.Trim
        RecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If RecepcionDoctoIngreso.Err Then
            IDUbicacion = 0
            DisplayError(Me, RecepcionDoctoIngreso.ErrorStr)
        Else
            RecepcionTransporte.IDRecepcionTransporte = RecepcionDoctoIngreso.IDRecepcionTransporte
            RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
            If RecepcionTransporte.Err Then
                IDUbicacion = 0
                DisplayError(Me, RecepcionTransporte.ErrorStr)
            Else
                UbicacionAnden.IDBodega = RecepcionTransporte.IDBodega
                UbicacionAnden.IDAnden = RecepcionTransporte.IDAnden
                UbicacionAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
                If UbicacionAnden.Err Then
                    IDUbicacion = 0
                    DisplayError(Me, UbicacionAnden.ErrorStr)
                Else
                    IDUbicacion = UbicacionAnden.IDUbicacion
                End If
            End If
        End If
        UbicacionAnden = Nothing
        RecepcionTransporte = Nothing
        RecepcionDoctoIngreso = Nothing

        Return IDUbicacion
    End Function

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On click the button disables itself and changes the display, so it cannot be pressed
        ' again while the request runs. A button disabled in its own click handler no longer
        ' submits, so the postback reference is appended to post it explicitly.
        cmdAceptar.Attributes.Add("onclick", " this.disabled = true; cambiarDisplay('trProducto'); " & ClientScript.GetPostBackEventReference(cmdAceptar, ""))
        ' Permissions are checked on every request, before first-load setup or any postback work.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            ' Must come before InicializaForma, since ObtieneValores builds its lookup from this
            ' label.
            lblUsuario.Text = User.Identity.Name
            InicializaForma()
            AplicaFiltro()
        Else
            ' A postback with txtConfirma at SI runs the bulk zero adjustment. The field goes back
            ' to NO afterwards so later postbacks do not repeat it. The pallet field is cleared
            ' because CancelaPallet left the last adjusted pallet in it.
            If txtConfirma.Text = "SI" Then
                CancelaPallet()
                txtIDConjunto.Text = Nothing
                txtConfirma.Text = "NO"
                AplicaFiltro()
            End If
        End If
    End Sub
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
    ''' <summary>
    ''' Registers a pallet not yet in the warehouse as a new detail line of the document, with
    ''' quantity 1, state 1 and the pallet ID stored as supplier lot. It then links the line to the
    ''' document's transport reception, marks the document RecibidoParcial and receives the line.
    ''' Each later failure deletes the rows already added, newest first, so no half-registered line
    ''' remains.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Dim Detalle As New DetalleIngreso_Class

        If IsNumeric(txtIDCompania.Text) Then
            If IsNumeric(txtIDBodega.Text) Then
                If txtDocumentoIngreso.Text <> Nothing Then
                    If txtIDConjunto.Text <> Nothing Then
                        If _ExisteConjuntoVigente(txtIDConjunto.Text) = False Then
                            Detalle.IDCompania = txtIDCompania.Text
                            Detalle.IDDocumentoIngreso = txtDocumentoIngreso.Text
                            Detalle.IDProducto = Trim(txtProductoID.Text)
                            ' MaxDetalle returns 0 when the maximum cannot be read, and no line
                            ' is then added.
                            Detalle.IDDetalleIngreso = MaxDetalle()
                            Detalle.IDEstadoIngreso = 1
                            Detalle.LoteProveedor = Trim(txtIDConjunto.Text)
                            Detalle.CantidadPedida = 1
                            If Detalle.IDDetalleIngreso > 0 Then Detalle.Agrega()
                            If Detalle.IDDetalleIngreso > 0 AndAlso Not Detalle.Err Then
                                Dim _RecepcionDoctoIngreso As New RecepcionDoctoIngreso_Class
                                Dim RecepcionDetIngreso As New RecepcionDetIngreso_Class
                                Dim DocumentoIngreso As New DocumentoIngreso_Class

                                ' The document's reception link is needed to attach the new line
                                ' to the same transport reception.
                                _RecepcionDoctoIngreso.IDDocumentoIngreso = Detalle.IDDocumentoIngreso
                                _RecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
                                If Not _RecepcionDoctoIngreso.Err Then
                                    RecepcionDetIngreso.IDRecepcionTransporte = _RecepcionDoctoIngreso.IDRecepcionTransporte
                                    RecepcionDetIngreso.IDDocumentoIngreso = Detalle.IDDocumentoIngreso
                                    RecepcionDetIngreso.IDDetalleIngreso = Detalle.IDDetalleIngreso
                                    RecepcionDetIngreso.CantidadPedida = Detalle.CantidadPedida
                                    RecepcionDetIngreso.Agrega()
                                    If Not RecepcionDetIngreso.Err Then
                                        DocumentoIngreso.IDDocumentoIngreso = Detalle.IDDocumentoIngreso
                                        DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                                        If Not DocumentoIngreso.Err Then
                                            ' Done before receiving, so the document is no longer
                                            ' PorRecibir, which the dock button later requires.
                                            DocumentoIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
                                            DocumentoIngreso.Modifica()
                                            If Not DocumentoIngreso.Err Then
                                                ' Receiving also verifies the pallet, because
                                                ' RecibeCompleto calls VerificaPallet after a
                                                ' successful entry.
                                                RecepcionDetalleIngreso(Detalle.IDDetalleIngreso)
                                            Else
                                                RecepcionDetIngreso.Elimina()
                                                Detalle.Elimina()
                                                DisplayError(Me, DocumentoIngreso.ErrorStr)
                                            End If
                                        Else
                                            RecepcionDetIngreso.Elimina()
                                            Detalle.Elimina()
                                            DisplayError(Me, DocumentoIngreso.ErrorStr)
                                        End If
                                    Else
                                        Detalle.Elimina()
                                        DisplayError(Me, RecepcionDetIngreso.ErrorStr)
                                    End If
                                Else
                                    Detalle.Elimina()
                                    DisplayError(Me, _RecepcionDoctoIngreso.ErrorStr)
                                End If
                                DocumentoIngreso = Nothing
                                RecepcionDetIngreso = Nothing
                                _RecepcionDoctoIngreso = Nothing
                            ElseIf Detalle.IDDetalleIngreso > 0 Then
                                DisplayError(Me, Detalle.ErrorStr)
                            End If
                        Else
                            DisplayError(Me, "El Pallet que desea ingresar ya existe en el inventario de la bodega")
                        End If
                    Else
                        DisplayError(Me, "Es necesario indicar el Pallet")
                    End If
                Else
                    DisplayError(Me, "Falta informacion en la entidad IDDocumentoIngreso")
                End If
            Else
                DisplayError(Me, "Falta informacion en la entidad IDBodega")
            End If
        Else
            DisplayError(Me, "Falta informacion en la entidad IDCompania")
        End If
        Detalle = Nothing
    End Sub
    ''' <summary>
    ''' Closes the document and frees its dock. The document must exist and not be PorRecibir.
    ''' ValidaVerificacion must then find no pending pallets and update the states before
    ''' ExcepcionesAcuseRecibo runs.
    ''' </summary>
    Private Sub cmdLiberaAnden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLiberaAnden.ServerClick
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim IDDocumentoIngreso As String

        If txtDocumentoIngreso.Text <> Nothing Then
            DocumentoIngreso.IDDocumentoIngreso = txtDocumentoIngreso.Text
            DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not DocumentoIngreso.Err Then
                IDDocumentoIngreso = DocumentoIngreso.IDDocumentoIngreso
                ' The state is compared as a number after converting through its string form, so
                ' any state other than 1 passes.
                If CDbl(CStr(DocumentoIngreso.IDEstadoIngreso)) <> EstadoIngreso.PorRecibir Then
                    If ValidaVerificacion(IDDocumentoIngreso) Then
                        ExcepcionesAcuseRecibo(IDDocumentoIngreso)
                    End If
                Else
                    DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso recibido parcial o total")
                End If
            Else
                DisplayError(Me, DocumentoIngreso.ErrorStr)
            End If
        Else
            DisplayMsg(Me, "Acuse de recibo", "Debe existir al menos un documento de ingreso")
        End If
        DocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' The confirmation is offered only when the pending grid, as last bound, has rows.
    ''' </summary>
    Private Sub cmdCancela_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancela.ServerClick
        If DGDatos.Items.Count > 0 Then
            ConfirmarAjuste()
        Else
            DisplayError(Me, "No existen pallet pendientes de verificar")
        End If
    End Sub
    ''' <summary>
    ''' Raised on a postback after the scanned value changed, so scanning a pallet verifies it
    ''' without pressing a button.
    ''' </summary>
    Protected Sub txtIDConjunto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIDConjunto.TextChanged
        VerificaPallet()
    End Sub

End Class
