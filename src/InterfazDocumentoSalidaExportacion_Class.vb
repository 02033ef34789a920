' Copies the outbound documents of one shipment detail into export tables, together with their
' lines and, when the interface configuration asks for it, history and picking rows, all inside
' one database transaction. The public DocumentoSalidaExportacion checks that the shipment detail
' is at least closed. _DatosDocumentoSalida then takes each document through validation, removal
' of any pending rows from an earlier run, and the Registra methods. Every step reports through
' _Err and _ErrorStr, and each caller tests _Err before the next step, so the first failure stops
' the chain and rolls back. Project-specific post-processing runs only after the transaction is
' processed.
Imports System.Configuration

''' <summary>
''' _TransaccionDB, _FechaHora, _Err, _ErrorStr, _RegistraBitacora, _ValorConfiguracionInterfaz,
''' _ConversionUnidadMedida, _Procesa and _Rollback are used here but not declared in this class.
''' Almost every private method reads or writes them, so the call order in _ControlaDocumentoSalida
''' is what keeps the shared state consistent. Set OpcionExportacionEmbarque before calling
''' DocumentoSalidaExportacion, because every inserted or deleted export row is matched on it.
''' </summary>
Public Class InterfazDocumentoSalidaExportacion_Class
    Inherits InterfazComun_Class

#Region "Estructuras"

    ''' <summary>
    ''' Holds the stock-side values of one picking row that are not passed through
    ''' DetalleSalida_Class here: warehouse, entry document and line, the three lots, the dates,
    ''' quantity, master label and set. _DatosDetalleSalidaSurtido fills it row by row through the
    ''' DetalleSalidaAux field, and _RegistraDetalleSurtidoExportacion reads it back right away for
    ''' the insert.
    ''' </summary>
    Protected Structure SDetalleSalida
        Dim IDBodega As Long
        Dim IDDocumentoIngreso As String
        Dim IDDetalleIngreso As Integer
        Dim LoteInterno As String
        Dim LoteFabricante As String
        Dim LoteProveedor As String
        Dim FechaDocumento As Date
        Dim FechaInicio As Date
        Dim FechaFin As Date
        Dim Cantidad As Double
        Dim EtiquetaMaestra As String
        Dim IDConjunto As String
        ''' <summary>
        ''' Assigning Nothing gives each field its type default: Nothing for the strings, 0 for
        ''' IDDetalleIngreso and Cantidad, and the default Date value for the three dates. IDBodega
        ''' and IDConjunto are not cleared, so they keep whatever the last picking row put in them
        ''' until the next row overwrites them.
        ''' </summary>
        Public Sub Reinicia()
            IDDocumentoIngreso = Nothing
            IDDetalleIngreso = Nothing
            LoteInterno = Nothing
            LoteFabricante = Nothing
            LoteProveedor = Nothing
            FechaDocumento = Nothing
            FechaInicio = Nothing
            FechaFin = Nothing
            Cantidad = Nothing
            EtiquetaMaestra = Nothing
        End Sub
    End Structure

    ''' <summary>
    ''' Only one member is defined. _ValidaEmbarque compares with &gt;=, so any shipment state of 7
    ''' or higher counts as closed enough to export.
    ''' </summary>
    Private Enum EstadoEmbarque As Integer
        Cerrado = 7
    End Enum

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Instance-level scratch record shared by _DatosDetalleSalidaSurtido (writer) and
    ''' _RegistraDetalleSurtidoExportacion (reader). _RegistraDocumentoSalidaExportacion resets it
    ''' once per document. Because it is a field and not a parameter, the two picking methods must
    ''' run back to back for the same row.
    ''' </summary>
    Dim DetalleSalidaAux As SDetalleSalida
    Dim _OpcionExportacionEmbarque As Integer

    ''' <summary>
    ''' Declared as Object but backed by an Integer. A value that cannot convert to Integer makes
    ''' the Set throw, and the value is 0 if it is never set. It is written into IDOpcionExportacion
    ''' on every export and history insert and used as a condition in every Elimina, so inserts and
    ''' cleanups only match rows of the same option.
    ''' </summary>
    Public Property OpcionExportacionEmbarque() As Object
        Get
            OpcionExportacionEmbarque = _OpcionExportacionEmbarque
        End Get
        Set(ByVal value As Object)
            _OpcionExportacionEmbarque = value
        End Set
    End Property

#End Region

#Region "Control de Interfaz de Documentos de Salida para Exportacion"

#Region "Detalle de Surtido"

    ''' <summary>
    ''' Deletes the picking export rows of one document, shipment and shipment detail that are still
    ''' pending (condition state 1), belong to the current option and carry the batch time
    ''' dtFechaHora. On success it clears _Err and _ErrorStr so that
    ''' _EliminaDetalleSalidaExportacion can go on to the header review. On failure it logs the
    ''' error.
    ''' </summary>
    Private Sub _EliminaDetalleSurtidoExportacion(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal dtFechaHora As Date)
        Dim DetalleSurtidoExportacion As New DetalleSurtidoExportacion_Class
        ' Bound to the shared transaction command, so this delete is undone together with the
        ' inserts if a later document of the same shipment fails.
        DetalleSurtidoExportacion.Comando = _TransaccionDB.cmd
        DetalleSurtidoExportacion.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSurtidoExportacion.IDEmbarque = _IDEmbarque
        DetalleSurtidoExportacion.IDDetalleEmbarque = _IDDetalleEmbarque
        DetalleSurtidoExportacion.IDEstadoInterfazCondicion = 1
        DetalleSurtidoExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
        DetalleSurtidoExportacion.FechaHora = dtFechaHora
        DetalleSurtidoExportacion.Elimina(DetalleSurtidoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DetalleSurtidoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSurtidoExportacion.Err
            _ErrorStr = DetalleSurtidoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleSurtidoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Builds one picking export row from two sources. Keys, product, quality state, container
    ''' type, price and notes come from the DetalleSalida parameter. Warehouse, entry document,
    ''' lots, dates, quantity, master label and set come from DetalleSalidaAux. Both must already
    ''' hold the same source row, which _DatosDetalleSalidaSurtido guarantees by filling them just
    ''' before the call.
    ''' </summary>
    Private Sub _RegistraDetalleSurtidoExportacion(ByVal DetalleSalida As DetalleSalida_Class, ByVal _FechaCaducidad As Date)
        Dim DetalleSurtidoExportacion As New DetalleSurtidoExportacion_Class
        DetalleSurtidoExportacion.Comando = _TransaccionDB.cmd
        DetalleSurtidoExportacion.IDBodega = DetalleSalidaAux.IDBodega
        DetalleSurtidoExportacion.IDCompania = DetalleSalida.IDCompania
        DetalleSurtidoExportacion.IDEmbarque = DetalleSalida.IDEmbarque
        DetalleSurtidoExportacion.IDDetalleEmbarque = DetalleSalida.IDDetalleEmbarque
        DetalleSurtidoExportacion.IDDocumentoIngreso = DetalleSalidaAux.IDDocumentoIngreso
        DetalleSurtidoExportacion.IDDetalleIngreso = DetalleSalidaAux.IDDetalleIngreso
        DetalleSurtidoExportacion.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
        DetalleSurtidoExportacion.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        DetalleSurtidoExportacion.IDSubDetalleSalida = DetalleSalida.IDSubDetalleSalida
        DetalleSurtidoExportacion.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad
        DetalleSurtidoExportacion.IDProducto = DetalleSalida.IDProducto
        DetalleSurtidoExportacion.LoteInterno = DetalleSalidaAux.LoteInterno
        DetalleSurtidoExportacion.LoteFabricante = DetalleSalidaAux.LoteFabricante
        DetalleSurtidoExportacion.LoteProveedor = DetalleSalidaAux.LoteProveedor
        DetalleSurtidoExportacion.FechaDocumento = DetalleSalidaAux.FechaDocumento
        DetalleSurtidoExportacion.FechaInicio = DetalleSalidaAux.FechaInicio
        DetalleSurtidoExportacion.FechaFin = DetalleSalidaAux.FechaFin
        DetalleSurtidoExportacion.Cantidad = DetalleSalidaAux.Cantidad
        DetalleSurtidoExportacion.EtiquetaMaestra = DetalleSalidaAux.EtiquetaMaestra
        DetalleSurtidoExportacion.Observacion = DetalleSalida.Observacion
        DetalleSurtidoExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
        ' New rows start in interface state 1, which is the state the Existe and Elimina methods
        ' look for when they find and remove a pending earlier export.
        DetalleSurtidoExportacion.IDEstadoInterfaz = 1
        DetalleSurtidoExportacion.IDConjunto = DetalleSalidaAux.IDConjunto
        ' Same batch stamp as the header and line rows written in this run. A later cleanup that
        ' deletes by FechaHora therefore removes the picking rows together with them.
        DetalleSurtidoExportacion.FechaHora = _FechaHora
        DetalleSurtidoExportacion.FechaCaducidad = _FechaCaducidad
        DetalleSurtidoExportacion.IDTipoContenedor = DetalleSalida.IDTipoContenedor
        DetalleSurtidoExportacion.Precio = DetalleSalida.Precio
        ' In Visual Basic a string compared with Nothing is equal when it is empty, so both
        ' Nothing and "" become the literal text "NULL", while "ABC" is kept as is. The other
        ' export tables in this class receive Nothing unchanged for the notes.
        DetalleSurtidoExportacion.Nota1 = IIf(DetalleSalida.Nota1 = Nothing, "NULL", DetalleSalida.Nota1)
        DetalleSurtidoExportacion.Nota2 = IIf(DetalleSalida.Nota2 = Nothing, "NULL", DetalleSalida.Nota2)
        DetalleSurtidoExportacion.Agrega()
        If Not DetalleSurtidoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSurtidoExportacion.Err
            _ErrorStr = DetalleSurtidoExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DetalleSurtidoExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Reads the picked stock rows of one document on one shipment detail (DetalleSurtido query)
    ''' and writes one picking export row per source row. It stops at the first failing insert. An
    ''' empty result is not treated as an error: _Err stays False and only a log line is written.
    ''' The line and history loaders do the opposite and set _Err True.
    ''' </summary>
    Private Sub _DatosDetalleSalidaSurtido(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DsDetalleSalida As DataSet
        Dim DtDetalleSalida As DataTable
        Dim Renglon As Integer = 0
        Dim FechaCad As Date = Nothing
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalida.IDEmbarque = _IDEmbarque
        DetalleSalida.IDDetalleEmbarque = _IDDetalleEmbarque
        DsDetalleSalida = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.DetalleSurtido)
        If Not DetalleSalida.Err Then
            ' Renglon is still 0 here, so this takes the first table. From here on the same
            ' variable serves as the row index.
            DtDetalleSalida = DsDetalleSalida.Tables(Renglon)
            If DtDetalleSalida.Rows.Count > 0 Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Genera el detalle de surtido del documento: " & _IDDocumentoSalida)
                ' Each row is read through Rows(Renglon) rather than Fila. This works because
                ' Renglon is advanced once per pass, and Exit For leaves before the increment.
                For Each Fila As DataRow In DtDetalleSalida.Rows
                    ' Columns read without an IsNull guard, such as IDBodega, the keys,
                    ' LoteInterno, FechaDocumento, FechaInicio and Cantidad, are expected to be
                    ' non-null. A DBNull there raises a conversion exception, which this method
                    ' does not catch.
                    DetalleSalidaAux.IDBodega = DtDetalleSalida.Rows(Renglon)("IDBodega")
                    DetalleSalida.IDCompania = DtDetalleSalida.Rows(Renglon)("IDCompania")
                    DetalleSalida.IDEmbarque = DtDetalleSalida.Rows(Renglon)("IDEmbarque")
                    DetalleSalida.IDDetalleEmbarque = DtDetalleSalida.Rows(Renglon)("IDDetalleEmbarque")
                    DetalleSalidaAux.IDDocumentoIngreso = DtDetalleSalida.Rows(Renglon)("IDDocumentoIngreso")
                    DetalleSalidaAux.IDDetalleIngreso = DtDetalleSalida.Rows(Renglon)("IDDetalleIngreso")
                    DetalleSalida.IDDocumentoSalida = DtDetalleSalida.Rows(Renglon)("IDDocumentoSalida")
                    DetalleSalida.IDDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDDetalleSalida")
                    DetalleSalida.IDSubDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDSubDetalleSalida")
                    DetalleSalida.IDEstadoCalidad = DtDetalleSalida.Rows(Renglon)("IDEstadoCalidad")
                    DetalleSalida.IDProducto = DtDetalleSalida.Rows(Renglon)("IDProducto")
                    DetalleSalidaAux.LoteInterno = DtDetalleSalida.Rows(Renglon)("LoteInterno")
                    ' IIf evaluates both branches every time, which is harmless here because
                    ' reading a null column just yields DBNull. IsNull decides that the field gets
                    ' Nothing instead of DBNull.
                    DetalleSalidaAux.LoteFabricante = IIf(DtDetalleSalida.Rows(Renglon).IsNull("LoteFabricante"), Nothing, DtDetalleSalida.Rows(Renglon)("LoteFabricante"))
                    DetalleSalidaAux.LoteProveedor = IIf(DtDetalleSalida.Rows(Renglon).IsNull("LoteProveedor"), Nothing, DtDetalleSalida.Rows(Renglon)("LoteProveedor"))
                    DetalleSalidaAux.FechaDocumento = DtDetalleSalida.Rows(Renglon)("FechaDocumento")
                    DetalleSalidaAux.FechaInicio = DtDetalleSalida.Rows(Renglon)("FechaInicio")
                    DetalleSalidaAux.FechaFin = IIf(DtDetalleSalida.Rows(Renglon).IsNull("FechaFin"), Nothing, DtDetalleSalida.Rows(Renglon)("FechaFin"))
                    DetalleSalidaAux.Cantidad = DtDetalleSalida.Rows(Renglon)("Cantidad")
                    DetalleSalidaAux.EtiquetaMaestra = IIf(DtDetalleSalida.Rows(Renglon).IsNull("EtiquetaMaestra"), Nothing, DtDetalleSalida.Rows(Renglon)("EtiquetaMaestra"))
                    DetalleSalida.Observacion = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Observacion"), Nothing, DtDetalleSalida.Rows(Renglon)("Observacion"))
                    DetalleSalidaAux.IDConjunto = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDConjunto"), Nothing, DtDetalleSalida.Rows(Renglon)("IDConjunto"))
                    DetalleSalida.IDTipoContenedor = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDTipoContenedor"), Nothing, DtDetalleSalida.Rows(Renglon)("IDTipoContenedor"))
                    DetalleSalida.Precio = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Precio"), Nothing, DtDetalleSalida.Rows(Renglon)("Precio"))
                    DetalleSalida.Nota1 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota1"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota1"))
                    DetalleSalida.Nota2 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota2"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota2"))
                    ' A null expiry date becomes the default Date value and is passed on like any
                    ' real date.
                    FechaCad = IIf(DtDetalleSalida.Rows(Renglon).IsNull("FechaCaducidad"), Nothing, DtDetalleSalida.Rows(Renglon)("FechaCaducidad"))
                    _RegistraDetalleSurtidoExportacion(DetalleSalida, FechaCad)
                    ' Leaving on the first failed insert keeps _Err True. That makes
                    ' _DatosDocumentoSalida roll back the whole shipment rather than keep a
                    ' partial set of picking rows.
                    If _Err Then
                        Exit For
                    End If
                    Renglon = Renglon + 1
                Next
            Else
                ' Clearing _Err lets _ControlaDocumentoSalida finish the document successfully
                ' when nothing was picked. The log line still records the empty case.
                _Err = False
                _ErrorStr = "No hay detalles de surtido para exportar en la entidad DetalleSurtidoExportacion"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        ' The checks are needed because DsDetalleSalida may come back empty from Selecciona, and
        ' DtDetalleSalida is only assigned when the query succeeded.
        DetalleSalida = Nothing
        If Not DsDetalleSalida Is Nothing Then
            DsDetalleSalida.Dispose()
            DsDetalleSalida = Nothing
        End If
        If Not DtDetalleSalida Is Nothing Then
            DtDetalleSalida.Dispose()
            DtDetalleSalida = Nothing
        End If
    End Sub

#End Region

#Region "Historico"

#Region "Detalle de Salida"

    ''' <summary>
    ''' Deletes the pending (condition state 1) history line rows of a document for the current
    ''' option and batch time. Unlike the line and picking deletes it does not filter by shipment,
    ''' so it removes every pending history line of that document in that batch.
    ''' </summary>
    Private Sub _EliminaDetalleSalidaExportacionHist(ByVal _IDDocumentoSalida As String, ByVal dtFechaHora As Date)
        Dim DetalleSalidaExportacionHist As New DetalleSalidaExportacionHist_Class
        DetalleSalidaExportacionHist.Comando = _TransaccionDB.cmd
        DetalleSalidaExportacionHist.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalidaExportacionHist.IDEstadoInterfazCondicion = 1
        DetalleSalidaExportacionHist.IDOpcionExportacion = OpcionExportacionEmbarque
        DetalleSalidaExportacionHist.FechaHora = dtFechaHora
        DetalleSalidaExportacionHist.Elimina(DetalleSalidaExportacionHist_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DetalleSalidaExportacionHist.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSalidaExportacionHist.Err
            _ErrorStr = DetalleSalidaExportacionHist.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleSalidaExportacionHist = Nothing
    End Sub

    ''' <summary>
    ''' Copies one source line into the history table with interface state 1 and the run's
    ''' _FechaHora. The one derived field is CantidadCargada, which falls back to the picked
    ''' quantity.
    ''' </summary>
    Private Sub _RegistraDetalleSalidaExportacionHist(ByVal DetalleSalida As DetalleSalida_Class)
        Dim DetalleSalidaExportacionHist As New DetalleSalidaExportacionHist_Class
        DetalleSalidaExportacionHist.Comando = _TransaccionDB.cmd
        DetalleSalidaExportacionHist.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
        DetalleSalidaExportacionHist.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        DetalleSalidaExportacionHist.IDSubDetalleSalida = DetalleSalida.IDSubDetalleSalida
        DetalleSalidaExportacionHist.IDCompania = DetalleSalida.IDCompania
        DetalleSalidaExportacionHist.IDProducto = DetalleSalida.IDProducto
        DetalleSalidaExportacionHist.IDTipoContenedor = DetalleSalida.IDTipoContenedor
        DetalleSalidaExportacionHist.Lote = DetalleSalida.Lote
        DetalleSalidaExportacionHist.IDTipoLote = DetalleSalida.IDTipoLote
        DetalleSalidaExportacionHist.UnidadXCaja = DetalleSalida.UnidadXCaja
        DetalleSalidaExportacionHist.CajaXConjunto = DetalleSalida.CajaXConjunto
        DetalleSalidaExportacionHist.IDMotivoCancelacion = DetalleSalida.IDMotivoCancelacion
        DetalleSalidaExportacionHist.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad
        DetalleSalidaExportacionHist.IDProcedencia = DetalleSalida.IDProcedencia
        DetalleSalidaExportacionHist.IDEmbarque = DetalleSalida.IDEmbarque
        DetalleSalidaExportacionHist.IDDetalleEmbarque = DetalleSalida.IDDetalleEmbarque
        DetalleSalidaExportacionHist.DocumentoAlternativo = DetalleSalida.DocumentoAlternativo
        DetalleSalidaExportacionHist.CantidadImportada = DetalleSalida.CantidadImportada
        DetalleSalidaExportacionHist.CantidadRequerida = DetalleSalida.CantidadRequerida
        DetalleSalidaExportacionHist.CantidadAsignada = DetalleSalida.CantidadAsignada
        DetalleSalidaExportacionHist.CantidadCargada = DetalleSalida.CantidadCargada
        ' The assignment above is always replaced by one of these branches. Cargada 0 and Surtida
        ' 0 give 0. Cargada 0 and Surtida 8 give 8. Cargada 5 gives 5 whatever Surtida is. Cargada
        ' -2 and Surtida 3 give 3. A null column was loaded as 0, so a line with no loaded
        ' quantity reports what was picked.
        If DetalleSalida.CantidadCargada = 0 Then
            If DetalleSalida.CantidadSurtida = 0 Then
                DetalleSalidaExportacionHist.CantidadCargada = 0
            Else
                DetalleSalidaExportacionHist.CantidadCargada = DetalleSalida.CantidadSurtida
            End If
        ElseIf DetalleSalida.CantidadCargada > 0 Then
            DetalleSalidaExportacionHist.CantidadCargada = DetalleSalida.CantidadCargada
        Else
            DetalleSalidaExportacionHist.CantidadCargada = IIf(DetalleSalida.CantidadSurtida = 0, 0, DetalleSalida.CantidadSurtida)
        End If
        DetalleSalidaExportacionHist.Observacion = DetalleSalida.Observacion
        DetalleSalidaExportacionHist.Nota1 = DetalleSalida.Nota1
        DetalleSalidaExportacionHist.Nota2 = DetalleSalida.Nota2
        DetalleSalidaExportacionHist.IDOpcionExportacion = OpcionExportacionEmbarque
        DetalleSalidaExportacionHist.IDEstadoInterfaz = 1
        DetalleSalidaExportacionHist.FechaHora = _FechaHora
        DetalleSalidaExportacionHist.Agrega()
        If Not DetalleSalidaExportacionHist.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleSalidaExportacionHist.Err
            _ErrorStr = DetalleSalidaExportacionHist.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DetalleSalidaExportacionHist = Nothing
    End Sub

#End Region

#Region "Documento de Salida"

    ''' <summary>
    ''' Removes the pending history header of a document for the current option and batch time. On
    ''' success it writes two log lines, one for the products and one for the document. It is called
    ''' after an export header delete, both from _RevisaDocumentoSalidaExportacion and from
    ''' _ExisteDocumentoSalidaExportacion.
    ''' </summary>
    Private Sub _EliminaDocumentoSalidaExportacionHist(ByVal _IDDocumentoSalida As String, ByVal dtFechaHora As Date)
        Dim DocumentoSalidaExportacionHist As New DocumentoSalidaExportacionHist_Class
        DocumentoSalidaExportacionHist.Comando = _TransaccionDB.cmd
        DocumentoSalidaExportacionHist.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalidaExportacionHist.IDEstadoInterfazCondicion = 1
        DocumentoSalidaExportacionHist.IDOpcionExportacion = OpcionExportacionEmbarque
        DocumentoSalidaExportacionHist.FechaHora = dtFechaHora
        DocumentoSalidaExportacionHist.Elimina(DocumentoSalidaExportacionHist_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DocumentoSalidaExportacionHist.Err Then
            _Err = False
            _ErrorStr = Nothing
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Productos del documento " & DocumentoSalidaExportacionHist.IDDocumentoSalida & " eliminados")
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Documento " & DocumentoSalidaExportacionHist.IDDocumentoSalida & " eliminado")
        Else
            _Err = DocumentoSalidaExportacionHist.Err
            _ErrorStr = DocumentoSalidaExportacionHist.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DocumentoSalidaExportacionHist = Nothing
    End Sub

    ''' <summary>
    ''' Reads the first value of the strProyecto application setting. If the key is absent,
    ''' GetValues returns Nothing and the call throws. Only when the project equals the second
    ''' literal are documents of type 3 or 11 written to history with IDTipoSalida -1. The source
    ''' document object is left unchanged, and _Err is never touched.
    ''' </summary>
    Private Sub _ExcepcionesDocumentoSalidaExportacionHist(ByVal DocumentoSalida As DocumentoSalida_Class, ByVal DocumentoSalidaExportacionHist As DocumentoSalidaExportacionHist_Class)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        If strProyecto <> "4UL" Then
            If strProyecto = "SERVICIAL" Then
                If DocumentoSalida.IDTipoSalida = 3 Or DocumentoSalida.IDTipoSalida = 11 Then
                    DocumentoSalidaExportacionHist.IDTipoSalida = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one history header from the source document with order status 1 and interface state
    ''' 1. IDTipoSalida may already have been replaced by _ValidaSeInterfazaConOtroTipoSalida,
    ''' because the same DocumentoSalida object is passed along. The project exception is applied
    ''' last, so it can override that value.
    ''' </summary>
    Private Sub _RegistraDocumentoSalidaExportacionHist(ByVal DocumentoSalida As DocumentoSalida_Class)
        Dim DocumentoSalidaExportacionHist As New DocumentoSalidaExportacionHist_Class
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Genera el histórico del documento: " & DocumentoSalida.IDDocumentoSalida)
        DocumentoSalidaExportacionHist.Comando = _TransaccionDB.cmd
        DocumentoSalidaExportacionHist.IDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
        DocumentoSalidaExportacionHist.IDBodega = DocumentoSalida.IDBodega
        DocumentoSalidaExportacionHist.IDCompania = DocumentoSalida.IDCompania
        DocumentoSalidaExportacionHist.IDTipoSalida = DocumentoSalida.IDTipoSalida
        DocumentoSalidaExportacionHist.IDDestino = DocumentoSalida.IDDestino
        DocumentoSalidaExportacionHist.IDOrigen = DocumentoSalida.IDOrigen
        DocumentoSalidaExportacionHist.IDProducto = DocumentoSalida.IDProducto
        DocumentoSalidaExportacionHist.IDPrioridad = DocumentoSalida.IDPrioridad
        DocumentoSalidaExportacionHist.IDTipoBackOrder = DocumentoSalida.IDTipoBackOrder
        DocumentoSalidaExportacionHist.DocumentoReferencia = DocumentoSalida.DocumentoReferencia
        DocumentoSalidaExportacionHist.DocumentoAlternativo = DocumentoSalida.DocumentoAlternativo
        DocumentoSalidaExportacionHist.FechaDocumento = DocumentoSalida.FechaDocumento
        DocumentoSalidaExportacionHist.FechaInicio = DocumentoSalida.FechaInicio
        DocumentoSalidaExportacionHist.FechaFin = DocumentoSalida.FechaFin
        DocumentoSalidaExportacionHist.Cantidad = DocumentoSalida.Cantidad
        DocumentoSalidaExportacionHist.FechaCaducidad = DocumentoSalida.FechaCaducidad
        DocumentoSalidaExportacionHist.Observacion = DocumentoSalida.Observacion
        DocumentoSalidaExportacionHist.Nota1 = DocumentoSalida.Nota1
        DocumentoSalidaExportacionHist.Nota2 = DocumentoSalida.Nota2
        DocumentoSalidaExportacionHist.IDOpcionExportacion = OpcionExportacionEmbarque
        DocumentoSalidaExportacionHist.IDEstatusPedido = 1
        DocumentoSalidaExportacionHist.IDEstadoInterfaz = 1
        DocumentoSalidaExportacionHist.FechaHora = _FechaHora
        _ExcepcionesDocumentoSalidaExportacionHist(DocumentoSalida, DocumentoSalidaExportacionHist)
        ' _Err here still holds the result of the previous step in the chain, since the exceptions
        ' method does not set it. The insert runs when that step succeeded.
        If Not _Err Then
            DocumentoSalidaExportacionHist.Agrega()
            If Not DocumentoSalidaExportacionHist.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DocumentoSalidaExportacionHist.Err
                _ErrorStr = DocumentoSalidaExportacionHist.ErrorStr
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        End If
        DocumentoSalidaExportacionHist = Nothing
    End Sub

    ''' <summary>
    ''' Loads every line of the document and writes one history line per row, stopping at the first
    ''' failed insert. Only IDDocumentoSalida is set on the fresh object before the query, whereas
    ''' _DatosDetalleSalida also sets the shipment keys. An empty result sets _Err True, which makes
    ''' the caller roll back the shipment.
    ''' </summary>
    Private Sub _DatosDetalleSalidaParaHistorico(ByVal _IDDocumentoSalida As String)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DsDetalleSalida As DataSet
        Dim DtDetalleSalida As DataTable
        Dim Renglon As Integer = 0
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        DsDetalleSalida = DetalleSalida.SeleccionaBuscaGeneral()
        If Not DetalleSalida.Err Then
            DtDetalleSalida = DsDetalleSalida.Tables(Renglon)
            If DtDetalleSalida.Rows.Count > 0 Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Genera el histórico de los detalles de salida del documento: " & _IDDocumentoSalida)
                For Each Fila As DataRow In DtDetalleSalida.Rows
                    DetalleSalida.IDDocumentoSalida = DtDetalleSalida.Rows(Renglon)("IDDocumentoSalida")
                    DetalleSalida.IDDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDDetalleSalida")
                    DetalleSalida.IDSubDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDSubDetalleSalida")
                    DetalleSalida.IDCompania = DtDetalleSalida.Rows(Renglon)("IDCompania")
                    DetalleSalida.IDProducto = DtDetalleSalida.Rows(Renglon)("IDProducto")
                    DetalleSalida.IDTipoContenedor = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDTipoContenedor"), Nothing, DtDetalleSalida.Rows(Renglon)("IDTipoContenedor"))
                    DetalleSalida.Lote = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Lote"), Nothing, DtDetalleSalida.Rows(Renglon)("Lote"))
                    DetalleSalida.IDTipoLote = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDTipoLote"), Nothing, DtDetalleSalida.Rows(Renglon)("IDTipoLote"))
                    DetalleSalida.UnidadXCaja = IIf(DtDetalleSalida.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtDetalleSalida.Rows(Renglon)("UnidadXCaja"))
                    DetalleSalida.CajaXConjunto = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtDetalleSalida.Rows(Renglon)("CajaXConjunto"))
                    DetalleSalida.IDMotivoCancelacion = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDMotivoCancelacion"), Nothing, DtDetalleSalida.Rows(Renglon)("IDMotivoCancelacion"))
                    DetalleSalida.IDEstadoCalidad = DtDetalleSalida.Rows(Renglon)("IDEstadoCalidad")
                    DetalleSalida.IDProcedencia = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDProcedencia"), Nothing, DtDetalleSalida.Rows(Renglon)("IDProcedencia"))
                    DetalleSalida.IDEmbarque = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDEmbarque"), Nothing, DtDetalleSalida.Rows(Renglon)("IDEmbarque"))
                    DetalleSalida.IDDetalleEmbarque = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDDetalleEmbarque"), Nothing, DtDetalleSalida.Rows(Renglon)("IDDetalleEmbarque"))
                    DetalleSalida.DocumentoAlternativo = IIf(DtDetalleSalida.Rows(Renglon).IsNull("DocumentoAlternativo"), Nothing, DtDetalleSalida.Rows(Renglon)("DocumentoAlternativo"))
                    DetalleSalida.CantidadImportada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadImportada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadImportada"))
                    DetalleSalida.CantidadRequerida = DtDetalleSalida.Rows(Renglon)("CantidadRequerida")
                    DetalleSalida.CantidadAsignada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadAsignada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadAsignada"))
                    DetalleSalida.CantidadSurtida = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadSurtida"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadSurtida"))
                    DetalleSalida.CantidadCargada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadCargada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadCargada"))
                    DetalleSalida.Observacion = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Observacion"), Nothing, DtDetalleSalida.Rows(Renglon)("Observacion"))
                    DetalleSalida.Nota1 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota1"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota1"))
                    DetalleSalida.Nota2 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota2"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota2"))
                    ' The DetalleSalida object is reused for every row. Every field the history
                    ' insert reads is reassigned above, including CantidadSurtida, which the
                    ' CantidadCargada fallback needs, so nothing carries over from the previous
                    ' row.
                    _RegistraDetalleSalidaExportacionHist(DetalleSalida)
                    If _Err Then
                        Exit For
                    End If
                    Renglon = Renglon + 1
                Next
            Else
                _Err = True
                _ErrorStr = "No hay detalles de Salida para exportar en la entidad DetalleSalidaExportacionHist"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DetalleSalida = Nothing
        If Not DsDetalleSalida Is Nothing Then
            DsDetalleSalida.Dispose()
            DsDetalleSalida = Nothing
        End If
        If Not DtDetalleSalida Is Nothing Then
            DtDetalleSalida.Dispose()
            DtDetalleSalida = Nothing
        End If
    End Sub

#End Region

#End Region

#Region "Control de la Interfaz"

#Region "Detalle de Salida"

    ''' <summary>
    ''' Runs after a document's pending lines were deleted. It counts the remaining export lines
    ''' with CuentaPorDocumento on the same object that ran the delete, so that object's keys,
    ''' option and time shape the count. A count of 3 leaves the header alone. A count of 0 deletes
    ''' the pending export header for that batch and then its history header, so a header never
    ''' outlives its last line.
    ''' </summary>
    Private Sub _RevisaDocumentoSalidaExportacion(ByVal DetalleSalidaExportacion As DetalleSalidaExportacion_Class, ByVal dtFechaHora As Date)
        Dim DocumentoSalidaExportacion As New DocumentoSalidaExportacion_Class
        Dim Exis As Double = DetalleSalidaExportacion.CuentaPorCondicion(DetalleSalidaExportacion_Class.OpcionCuenta.CuentaPorDocumento)
        If Not DetalleSalidaExportacion.Err Then
            If Exis > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ' The header object is prepared only in this branch, since nothing has to be
                ' deleted while lines remain.
                DocumentoSalidaExportacion.Comando = _TransaccionDB.cmd
                DocumentoSalidaExportacion.IDDocumentoSalida = DetalleSalidaExportacion.IDDocumentoSalida
                DocumentoSalidaExportacion.IDEstadoInterfazCondicion = 1
                DocumentoSalidaExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
                DocumentoSalidaExportacion.FechaHora = dtFechaHora
                DocumentoSalidaExportacion.Elimina(DocumentoSalidaExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
                If Not DocumentoSalidaExportacion.Err Then
                    _EliminaDocumentoSalidaExportacionHist(DetalleSalidaExportacion.IDDocumentoSalida, dtFechaHora)
                Else
                    _Err = DocumentoSalidaExportacion.Err
                    _ErrorStr = DocumentoSalidaExportacion.ErrorStr
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
                End If
            End If
        Else
            _Err = DetalleSalidaExportacion.Err
            _ErrorStr = DetalleSalidaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DocumentoSalidaExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Removes an earlier pending export of one document on one shipment detail in dependency
    ''' order: export lines, then history lines, then picking rows, then the header review. Each
    ''' step runs only if the previous one left _Err False. The time read back for those rows is
    ''' passed on, so all deletes hit the same batch.
    ''' </summary>
    Private Sub _EliminaDetalleSalidaExportacion(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal dtFechaHora As Date)
        Dim DetalleSalidaExportacion As New DetalleSalidaExportacion_Class
        DetalleSalidaExportacion.Comando = _TransaccionDB.cmd
        DetalleSalidaExportacion.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalidaExportacion.IDEmbarque = _IDEmbarque
        DetalleSalidaExportacion.IDDetalleEmbarque = _IDDetalleEmbarque
        DetalleSalidaExportacion.IDEstadoInterfazCondicion = 1
        DetalleSalidaExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
        DetalleSalidaExportacion.FechaHora = dtFechaHora
        DetalleSalidaExportacion.Elimina(DetalleSalidaExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DetalleSalidaExportacion.Err Then
            _EliminaDetalleSalidaExportacionHist(_IDDocumentoSalida, DetalleSalidaExportacion.FechaHora)
            If Not _Err Then
                _EliminaDetalleSurtidoExportacion(_IDDocumentoSalida, _IDEmbarque, _IDDetalleEmbarque, DetalleSalidaExportacion.FechaHora)
                If Not _Err Then
                    _RevisaDocumentoSalidaExportacion(DetalleSalidaExportacion, dtFechaHora)
                End If
            End If
        Else
            _Err = DetalleSalidaExportacion.Err
            _ErrorStr = DetalleSalidaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleSalidaExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Writes one export line from the source line. It derives the loaded quantity and, when
    ''' AplicaFactorConversionSE is "SI", runs unit conversion on the assigned and loaded quantities
    ''' before the insert. A failed configuration read, conversion or insert leaves _Err True and
    ''' stops _DatosDetalleSalida.
    ''' </summary>
    Private Sub _RegistraDetalleSalidaExportacion(ByVal DetalleSalida As DetalleSalida_Class)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DetalleSalidaExportacion As New DetalleSalidaExportacion_Class
        ' _ValorConfiguracionInterfaz can report a failure through _Err, which is why _Err is
        ' tested right after it and before anything is filled in.
        Dim AplicaFC As String = _ValorConfiguracionInterfaz("AplicaFactorConversionSE", TipoIntercambio.DocumentoSalidaExportacion)
        If Not _Err Then
            DetalleSalidaExportacion.Comando = _TransaccionDB.cmd
            DetalleSalidaExportacion.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
            DetalleSalidaExportacion.IDDetalleSalida = DetalleSalida.IDDetalleSalida
            DetalleSalidaExportacion.IDSubDetalleSalida = DetalleSalida.IDSubDetalleSalida
            DetalleSalidaExportacion.IDCompania = DetalleSalida.IDCompania
            DetalleSalidaExportacion.IDProducto = DetalleSalida.IDProducto
            DetalleSalidaExportacion.IDTipoContenedor = DetalleSalida.IDTipoContenedor
            DetalleSalidaExportacion.Lote = DetalleSalida.Lote
            DetalleSalidaExportacion.IDTipoLote = DetalleSalida.IDTipoLote
            DetalleSalidaExportacion.UnidadXCaja = DetalleSalida.UnidadXCaja
            DetalleSalidaExportacion.CajaXConjunto = DetalleSalida.CajaXConjunto
            DetalleSalidaExportacion.IDMotivoCancelacion = DetalleSalida.IDMotivoCancelacion
            DetalleSalidaExportacion.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad
            DetalleSalidaExportacion.IDProcedencia = DetalleSalida.IDProcedencia
            DetalleSalidaExportacion.IDEmbarque = DetalleSalida.IDEmbarque
            DetalleSalidaExportacion.DocumentoAlternativo = DetalleSalida.DocumentoAlternativo
            DetalleSalidaExportacion.IDDetalleEmbarque = DetalleSalida.IDDetalleEmbarque
            DetalleSalidaExportacion.DocumentoAlternativo = DetalleSalida.DocumentoAlternativo
            DetalleSalidaExportacion.CantidadImportada = DetalleSalida.CantidadImportada
            DetalleSalidaExportacion.CantidadRequerida = DetalleSalida.CantidadRequerida
            DetalleSalidaExportacion.CantidadAsignada = DetalleSalida.CantidadAsignada
            DetalleSalidaExportacion.CantidadCargada = DetalleSalida.CantidadCargada
            ' Worked cases: Cargada 5 and Surtida 0 give 0. Cargada 5 and Surtida 3 give 5.
            ' Cargada 0 and Surtida 4 give 4. Cargada 0 and Surtida 0 give 0. So a non-zero loaded
            ' quantity is kept only when something was picked, and a zero one falls back to the
            ' picked quantity.
            If DetalleSalida.CantidadCargada <> 0 Then
                If DetalleSalida.CantidadSurtida = 0 Then
                    DetalleSalidaExportacion.CantidadCargada = 0
                Else
                    DetalleSalidaExportacion.CantidadCargada = DetalleSalida.CantidadCargada
                End If
            ElseIf DetalleSalida.CantidadCargada > 0 Then
                DetalleSalidaExportacion.CantidadCargada = DetalleSalida.CantidadCargada
            Else
                DetalleSalidaExportacion.CantidadCargada = IIf(DetalleSalida.CantidadSurtida = 0, 0, DetalleSalida.CantidadSurtida)
            End If
            DetalleSalidaExportacion.Observacion = DetalleSalida.Observacion
            DetalleSalidaExportacion.Nota1 = DetalleSalida.Nota1
            DetalleSalidaExportacion.Nota2 = DetalleSalida.Nota2
            DetalleSalidaExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
            DetalleSalidaExportacion.IDEstadoInterfaz = 1
            DetalleSalidaExportacion.FechaHora = _FechaHora
            'Si en la configuracion del interfaz existe coomo SI se aplica factor de conversion
            If AplicaFC = "SI" Then
                ' The conversion receives the company, product, exchange type and the export
                ' object's assigned quantity. The loaded-quantity conversion below only runs if
                ' this call left _Err False.
                _ConversionUnidadMedida(DetalleSalida.IDCompania, DetalleSalida.IDProducto, False, TipoIntercambio.DocumentoSalidaExportacion, DetalleSalidaExportacion.CantidadAsignada)
            Else
                ' Resetting _Err keeps the insert below from being blocked when conversion is
                ' switched off.
                _Err = False
            End If
            'Si en la configuracion del interfaz existe coomo SI se aplica factor de conversion
            If AplicaFC = "SI" Then
                If Not _Err Then _ConversionUnidadMedida(DetalleSalida.IDCompania, DetalleSalida.IDProducto, False, TipoIntercambio.DocumentoSalidaExportacion, DetalleSalidaExportacion.CantidadCargada)
            Else
                _Err = False
            End If
            ' This single gate covers both conversions. If either one failed, no export line is
            ' written.
            If Not _Err Then
                DetalleSalidaExportacion.Agrega()
                If Not DetalleSalidaExportacion.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = DetalleSalidaExportacion.Err
                    _ErrorStr = DetalleSalidaExportacion.ErrorStr
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
                End If
            End If
        End If
        DetalleSalidaExportacion = Nothing
    End Sub

#End Region

#Region "Documento de Salida"

    ''' <summary>
    ''' Deletes the pending export header of a document for the current option and batch time. On
    ''' success it clears the error state, so that _ExisteDocumentoSalidaExportacion can go on to
    ''' delete the matching history header.
    ''' </summary>
    Private Sub _EliminaDocumentoSalidaExportacion(ByVal _IDDocumentoSalida As String, ByVal dtFechaHora As Date)
        Dim DocumentoSalidaExportacion As New DocumentoSalidaExportacion_Class
        DocumentoSalidaExportacion.Comando = _TransaccionDB.cmd
        DocumentoSalidaExportacion.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalidaExportacion.IDEstadoInterfazCondicion = 1
        DocumentoSalidaExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
        DocumentoSalidaExportacion.FechaHora = dtFechaHora
        DocumentoSalidaExportacion.Elimina(DocumentoSalidaExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado)
        If Not DocumentoSalidaExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DocumentoSalidaExportacion.Err
            _ErrorStr = DocumentoSalidaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DocumentoSalidaExportacion = Nothing
    End Sub

    ''' <summary>
    ''' Same project rule as the history variant, applied to the export header. For the second
    ''' project literal, types 3 and 11 are stored as -1. It reads the strProyecto setting itself
    ''' and leaves _Err as it found it.
    ''' </summary>
    Private Sub _ExcepcionesDocumentoSalidaExportacion(ByVal DocumentoSalida As DocumentoSalida_Class, ByVal DocumentoSalidaExportacion As DocumentoSalidaExportacion_Class)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        If strProyecto <> "4UL" Then
            If strProyecto = "SERVICIAL" Then
                If DocumentoSalida.IDTipoSalida = 3 Or DocumentoSalida.IDTipoSalida = 11 Then
                    DocumentoSalidaExportacion.IDTipoSalida = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called once per document before any lines. It first resets DetalleSalidaAux so picking
    ''' values of the previous document are not reused, except warehouse and set, which Reinicia
    ''' leaves. It then inserts the export header with order status 1, interface state 1 and the
    ''' run's _FechaHora.
    ''' </summary>
    Private Sub _RegistraDocumentoSalidaExportacion(ByVal DocumentoSalida As DocumentoSalida_Class)
        Dim DocumentoSalidaExportacion As New DocumentoSalidaExportacion_Class
        DetalleSalidaAux.Reinicia()
        DocumentoSalidaExportacion.Comando = _TransaccionDB.cmd
        DocumentoSalidaExportacion.IDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
        DocumentoSalidaExportacion.IDBodega = DocumentoSalida.IDBodega
        DocumentoSalidaExportacion.IDCompania = DocumentoSalida.IDCompania
        DocumentoSalidaExportacion.IDTipoSalida = DocumentoSalida.IDTipoSalida
        DocumentoSalidaExportacion.IDDestino = DocumentoSalida.IDDestino
        DocumentoSalidaExportacion.IDOrigen = DocumentoSalida.IDOrigen
        DocumentoSalidaExportacion.IDProducto = DocumentoSalida.IDProducto
        DocumentoSalidaExportacion.IDPrioridad = DocumentoSalida.IDPrioridad
        DocumentoSalidaExportacion.IDTipoBackOrder = DocumentoSalida.IDTipoBackOrder
        DocumentoSalidaExportacion.DocumentoReferencia = DocumentoSalida.DocumentoReferencia
        DocumentoSalidaExportacion.DocumentoAlternativo = DocumentoSalida.DocumentoAlternativo
        DocumentoSalidaExportacion.FechaDocumento = DocumentoSalida.FechaDocumento
        DocumentoSalidaExportacion.FechaInicio = DocumentoSalida.FechaInicio
        DocumentoSalidaExportacion.FechaFin = DocumentoSalida.FechaFin
        DocumentoSalidaExportacion.Cantidad = DocumentoSalida.Cantidad
        DocumentoSalidaExportacion.FechaCaducidad = DocumentoSalida.FechaCaducidad
        DocumentoSalidaExportacion.Observacion = DocumentoSalida.Observacion
        DocumentoSalidaExportacion.Nota1 = DocumentoSalida.Nota1
        DocumentoSalidaExportacion.Nota2 = DocumentoSalida.Nota2
        DocumentoSalidaExportacion.IDOpcionExportacion = OpcionExportacionEmbarque
        DocumentoSalidaExportacion.IDEstatusPedido = 1
        DocumentoSalidaExportacion.IDEstadoInterfaz = 1
        DocumentoSalidaExportacion.FechaHora = _FechaHora
        _ExcepcionesDocumentoSalidaExportacion(DocumentoSalida, DocumentoSalidaExportacion)
        If Not _Err Then
            DocumentoSalidaExportacion.Agrega()
            If Not DocumentoSalidaExportacion.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DocumentoSalidaExportacion.Err
                _ErrorStr = DocumentoSalidaExportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        End If
        DocumentoSalidaExportacion = Nothing
    End Sub

#End Region

#End Region

#Region "Manejo de la Informacion"

#Region "Detalle de Salida"

    ''' <summary>
    ''' Loads the lines of one document for the given shipment and shipment detail and writes one
    ''' export line per row through _RegistraDetalleSalidaExportacion. It stops at the first
    ''' failure. A document with no matching lines sets _Err True, so the whole shipment is rolled
    ''' back instead of exporting a header without lines.
    ''' </summary>
    Private Sub _DatosDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim DetalleSalida As New DetalleSalida_Class
        Dim DsDetalleSalida As DataSet
        Dim DtDetalleSalida As DataTable
        Dim Renglon As Integer = 0
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalida.IDEmbarque = _IDEmbarque
        DetalleSalida.IDDetalleEmbarque = _IDDetalleEmbarque
        DsDetalleSalida = DetalleSalida.SeleccionaBuscaGeneral()
        If Not DetalleSalida.Err Then
            DtDetalleSalida = DsDetalleSalida.Tables(Renglon)
            If DtDetalleSalida.Rows.Count > 0 Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Selecciona los detalles de salida del documento: " & _IDDocumentoSalida)
                For Each Fila As DataRow In DtDetalleSalida.Rows
                    ' Every field the line insert reads is reassigned from the row here, so the
                    ' reused DetalleSalida object carries nothing over from the previous line.
                    ' Null optional columns become Nothing, and for numeric fields that means 0.
                    DetalleSalida.IDDocumentoSalida = DtDetalleSalida.Rows(Renglon)("IDDocumentoSalida")
                    DetalleSalida.IDDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDDetalleSalida")
                    DetalleSalida.IDSubDetalleSalida = DtDetalleSalida.Rows(Renglon)("IDSubDetalleSalida")
                    DetalleSalida.IDCompania = DtDetalleSalida.Rows(Renglon)("IDCompania")
                    DetalleSalida.IDProducto = DtDetalleSalida.Rows(Renglon)("IDProducto")
                    DetalleSalida.IDTipoContenedor = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDTipoContenedor"), Nothing, DtDetalleSalida.Rows(Renglon)("IDTipoContenedor"))
                    DetalleSalida.Lote = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Lote"), Nothing, DtDetalleSalida.Rows(Renglon)("Lote"))
                    DetalleSalida.IDTipoLote = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDTipoLote"), Nothing, DtDetalleSalida.Rows(Renglon)("IDTipoLote"))
                    DetalleSalida.UnidadXCaja = IIf(DtDetalleSalida.Rows(Renglon).IsNull("UnidadXCaja"), Nothing, DtDetalleSalida.Rows(Renglon)("UnidadXCaja"))
                    DetalleSalida.CajaXConjunto = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CajaXConjunto"), Nothing, DtDetalleSalida.Rows(Renglon)("CajaXConjunto"))
                    DetalleSalida.IDMotivoCancelacion = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDMotivoCancelacion"), Nothing, DtDetalleSalida.Rows(Renglon)("IDMotivoCancelacion"))
                    DetalleSalida.IDEstadoCalidad = DtDetalleSalida.Rows(Renglon)("IDEstadoCalidad")
                    DetalleSalida.IDProcedencia = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDProcedencia"), Nothing, DtDetalleSalida.Rows(Renglon)("IDProcedencia"))
                    DetalleSalida.IDEmbarque = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDEmbarque"), Nothing, DtDetalleSalida.Rows(Renglon)("IDEmbarque"))
                    DetalleSalida.IDDetalleEmbarque = IIf(DtDetalleSalida.Rows(Renglon).IsNull("IDDetalleEmbarque"), Nothing, DtDetalleSalida.Rows(Renglon)("IDDetalleEmbarque"))
                    DetalleSalida.DocumentoAlternativo = IIf(DtDetalleSalida.Rows(Renglon).IsNull("DocumentoAlternativo"), Nothing, DtDetalleSalida.Rows(Renglon)("DocumentoAlternativo"))
                    DetalleSalida.CantidadImportada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadImportada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadImportada"))
                    DetalleSalida.CantidadRequerida = DtDetalleSalida.Rows(Renglon)("CantidadRequerida")
                    DetalleSalida.CantidadAsignada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadAsignada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadAsignada"))
                    DetalleSalida.CantidadSurtida = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadSurtida"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadSurtida"))
                    DetalleSalida.CantidadCargada = IIf(DtDetalleSalida.Rows(Renglon).IsNull("CantidadCargada"), Nothing, DtDetalleSalida.Rows(Renglon)("CantidadCargada"))
                    DetalleSalida.Observacion = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Observacion"), Nothing, DtDetalleSalida.Rows(Renglon)("Observacion"))
                    DetalleSalida.Nota1 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota1"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota1"))
                    DetalleSalida.Nota2 = IIf(DtDetalleSalida.Rows(Renglon).IsNull("Nota2"), Nothing, DtDetalleSalida.Rows(Renglon)("Nota2"))
                    _RegistraDetalleSalidaExportacion(DetalleSalida)
                    If _Err Then
                        Exit For
                    End If
                    Renglon = Renglon + 1
                Next
            Else
                _Err = True
                _ErrorStr = "No hay detalles de Salida para exportar en la entidad DetalleSalidaExportacion"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        DetalleSalida = Nothing
        If Not DsDetalleSalida Is Nothing Then
            DsDetalleSalida.Dispose()
            DsDetalleSalida = Nothing
        End If
        If Not DtDetalleSalida Is Nothing Then
            DtDetalleSalida.Dispose()
            DtDetalleSalida = Nothing
        End If
    End Sub

#End Region

#End Region

#Region "Valida Existencia del Documento de Salida para Exportar"

#Region "Documento de Salida"

    ''' <summary>
    ''' Counts pending (state 1) export headers of the document stamped with dtFechaHora. Zero means
    ''' nothing to clean and clears the error state. Otherwise it deletes the export header and
    ''' then, if that worked, its history header. It is reached only when no pending lines of this
    ''' shipment detail were found.
    ''' </summary>
    Private Sub _ExisteDocumentoSalidaExportacion(ByVal _IDDocumentoSalida As String, ByVal dtFechaHora As Date)
        Dim DocumentoSalidaExportacion As New DocumentoSalidaExportacion_Class
        DocumentoSalidaExportacion.Comando = _TransaccionDB.cmd
        DocumentoSalidaExportacion.IDDocumentoSalida = _IDDocumentoSalida
        DocumentoSalidaExportacion.IDEstadoInterfaz = 1
        DocumentoSalidaExportacion.FechaHora = dtFechaHora
        Dim Exis As Double = DocumentoSalidaExportacion.CuentaPorCondicion(DocumentoSalidaExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not DocumentoSalidaExportacion.Err Then
            If Exis = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _EliminaDocumentoSalidaExportacion(_IDDocumentoSalida, dtFechaHora)
                If Not _Err Then
                    _EliminaDocumentoSalidaExportacionHist(_IDDocumentoSalida, dtFechaHora)
                End If
            End If
        Else
            _Err = DocumentoSalidaExportacion.Err
            _ErrorStr = DocumentoSalidaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DocumentoSalidaExportacion = Nothing
    End Sub

#End Region

#Region "Detalle de Salida"

    ''' <summary>
    ''' Cleanup before a new export. It counts pending (state 1) export lines of the document for
    ''' this shipment and shipment detail. If there are any, SeleccionaFechaHora reads back the
    ''' batch time they were written with, and _EliminaDetalleSalidaExportacion removes that whole
    ''' earlier batch. If there are none, only a header left at the current run's time is checked.
    ''' </summary>
    Private Sub _ExisteDetalleSalidaExportacion(ByVal _IDDocumentoSalida As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim DetalleSalidaExportacion As New DetalleSalidaExportacion_Class
        DetalleSalidaExportacion.Comando = _TransaccionDB.cmd
        DetalleSalidaExportacion.IDDocumentoSalida = _IDDocumentoSalida
        DetalleSalidaExportacion.IDEmbarque = _IDEmbarque
        DetalleSalidaExportacion.IDDetalleEmbarque = _IDDetalleEmbarque
        DetalleSalidaExportacion.IDEstadoInterfaz = 1
        Dim Exis As Double = DetalleSalidaExportacion.CuentaPorCondicion(DetalleSalidaExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado)
        If Not DetalleSalidaExportacion.Err Then
            If Exis > 0 Then
                DetalleSalidaExportacion.SeleccionaFechaHora()
                If Not DetalleSalidaExportacion.Err Then
                    _EliminaDetalleSalidaExportacion(_IDDocumentoSalida, _IDEmbarque, _IDDetalleEmbarque, DetalleSalidaExportacion.FechaHora)
                Else
                    _Err = DetalleSalidaExportacion.Err
                    _ErrorStr = DetalleSalidaExportacion.ErrorStr
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
                End If
            Else
                ' The object is used only to carry the current run's time into the header check.
                DetalleSalidaExportacion.FechaHora = _FechaHora
                _ExisteDocumentoSalidaExportacion(_IDDocumentoSalida, DetalleSalidaExportacion.FechaHora)
            End If
        Else
            _Err = DetalleSalidaExportacion.Err
            _ErrorStr = DetalleSalidaExportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleSalidaExportacion = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the document has at least one line. With zero lines it returns False,
    ''' sets _Err True and logs the error. If the count query fails it returns False with the
    ''' class's error copied in. _ControlaDocumentoSalida relies on both the return value and _Err.
    ''' </summary>
    Private Function _ExisteDetalleSalida(ByVal _IDDocumentoSalida As String) As Boolean
        Dim DetalleSalida As New DetalleSalida_Class
        Dim Exis As Double
        _ExisteDetalleSalida = False
        DetalleSalida.IDDocumentoSalida = _IDDocumentoSalida
        Exis = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorDocumento)
        If Not DetalleSalida.Err Then
            If Exis > 0 Then
                _ExisteDetalleSalida = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _ExisteDetalleSalida = False
                _Err = True
                _ErrorStr = "...... Error, el documento no tiene detalles de salida"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
            End If
        Else
            _Err = DetalleSalida.Err
            _ErrorStr = DetalleSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleSalida = Nothing
    End Function

#End Region

#Region "Manda Grabar los Documentos de Salida en las Tablas de Exportacion"

#Region "Detalle de Salida"

    ''' <summary>
    ''' Writes picking rows only when the SurtidoDS configuration value is exactly "SI". Any other
    ''' value, including an empty one, skips the step and clears _Err, so the document still counts
    ''' as exported.
    ''' </summary>
    Private Sub _ControlaDetalleSalidaSurtido(ByVal DocumentoSalida As DocumentoSalida_Class, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DetalleSurtidoSE As String = _ValorConfiguracionInterfaz("SurtidoDS", TipoIntercambio.DocumentoSalidaExportacion)
        If DetalleSurtidoSE = "SI" Then
            _DatosDetalleSalidaSurtido(DocumentoSalida.IDDocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
        Else
            _Err = False
        End If
    End Sub

#End Region

#Region "Documento de Salida"

    ''' <summary>
    ''' Writes history only when HistoricoDS is exactly "SI": the header first, then the lines. A
    ''' failing header skips the lines. Any other value clears _Err so the chain continues.
    ''' </summary>
    Private Sub _ControlaHistoricoDocumentoSalida(ByVal DocumentoSalida As DocumentoSalida_Class)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim HistoricoDS As String = _ValorConfiguracionInterfaz("HistoricoDS", TipoIntercambio.DocumentoSalidaExportacion)
        If HistoricoDS = "SI" Then
            _RegistraDocumentoSalidaExportacionHist(DocumentoSalida)
            If Not _Err Then
                _DatosDetalleSalidaParaHistorico(DocumentoSalida.IDDocumentoSalida)
            End If
        Else
            _Err = False
        End If
    End Sub

    ''' <summary>
    ''' Fixed order for one document: it must have lines; pending rows from an earlier run are
    ''' removed; the header is written, then the lines, then the optional history and picking rows.
    ''' The cleanup must come first, or a second run would add a second pending set next to the
    ''' first. A failure at any step skips the rest and leaves _Err True for the rollback.
    ''' </summary>
    Private Sub _ControlaDocumentoSalida(ByVal DocumentoSalida As DocumentoSalida_Class, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        If _ExisteDetalleSalida(DocumentoSalida.IDDocumentoSalida) AndAlso Not _Err Then
            _ExisteDetalleSalidaExportacion(DocumentoSalida.IDDocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
            If Not _Err Then
                _RegistraDocumentoSalidaExportacion(DocumentoSalida)
                If Not _Err Then
                    _DatosDetalleSalida(DocumentoSalida.IDDocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
                    If Not _Err Then
                        _ControlaHistoricoDocumentoSalida(DocumentoSalida)
                        If Not _Err Then
                            _ControlaDetalleSalidaSurtido(DocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Validaciones para Mandar a Exportar los Documentos de Salida"

#Region "Documento de Salida"

    ''' <summary>
    ''' May replace the document's output type. TipoSalOrigen is a comma list and TipoSalDestino a
    ''' single number. With origin "5,6" and destination "9", type 6 becomes 9 and type 2 stays 2. A
    ''' destination that is absent, 0 or negative turns a match into an error. A non-numeric
    ''' destination throws in CInt; the Catch then sets _Err, and Finally skips the mapping.
    ''' </summary>
    Private Sub _ValidaSeInterfazaConOtroTipoSalida(ByVal DocumentoSalida As DocumentoSalida_Class)
        Dim strInterfaz As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim TipSalidaOrigen As String
        Dim TipSalidaDestino As String
        Dim OrigenTipSO As String
        Dim DestinoTipSO As Integer
        Try
            ' Wrapping the list in commas lets the InStr test below match whole entries only. In
            ' ",15,", the text ",5," is not found, so type 5 does not match 15.
            TipSalidaOrigen = "," & _ValorConfiguracionInterfaz("TipoSalOrigen", TipoIntercambio.DocumentoSalidaExportacion) & ","
            If TipSalidaOrigen <> Nothing Then
                OrigenTipSO = TipSalidaOrigen
            End If
            TipSalidaDestino = _ValorConfiguracionInterfaz("TipoSalDestino", TipoIntercambio.DocumentoSalidaExportacion)
            If TipSalidaDestino <> Nothing Then
                DestinoTipSO = CInt(TipSalidaDestino)
            End If
        Catch excepcion As Exception
            _Err = True
            _ErrorStr = excepcion.Message
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        Finally
            ' Finally runs whether or not the Try threw. Testing _Err here makes a failed
            ' configuration read skip the mapping.
            If Not _Err Then
                If InStr(OrigenTipSO, "," & DocumentoSalida.IDTipoSalida & ",") = 0 Then
                    DocumentoSalida.IDTipoSalida = DocumentoSalida.IDTipoSalida
                Else
                    ' DestinoTipSO is an Integer, so comparing it with Nothing compares it with 0.
                    If DestinoTipSO <> Nothing Then
                        If DestinoTipSO > 0 Then
                            ' This changes the shared DocumentoSalida object, so the header,
                            ' history and every later step of this document use the replaced type.
                            DocumentoSalida.IDTipoSalida = DestinoTipSO
                        Else
                            _Err = True
                            _ErrorStr = "El documento de Salida " & DocumentoSalida.IDDocumentoSalida & " se interfaza con otro tipo de salida que no se definio en la configuracion"
                            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
                        End If
                    Else
                        _Err = True
                        _ErrorStr = "El documento de Salida " & DocumentoSalida.IDDocumentoSalida & " se interfaza con otro tipo de salida que no se definio en la configuracion"
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rejects documents whose output type is in the NoInterfazS comma list. With the list "3,11",
    ''' the search text becomes ",3,11,". Type 11 finds ",11," and is rejected with _Err True. Type
    ''' 1 looks for ",1," and is accepted. Finally sets _Err in both outcomes, so a pass also clears
    ''' any earlier error.
    ''' </summary>
    Private Sub _ValidaSeInterfazaTipoSalida(ByVal DocumentoSalida As DocumentoSalida_Class)
        Dim strInterfaz As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        Dim TiposSalidas As String
        Try
            TiposSalidas = "," & _ValorConfiguracionInterfaz("NoInterfazS", TipoIntercambio.DocumentoSalidaExportacion) & ","
        Catch EX As Exception
            _Err = True
            _ErrorStr = EX.Message
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        Finally
            If InStr(TiposSalidas, "," & DocumentoSalida.IDTipoSalida & ",") = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El documento de Salida " & DocumentoSalida.IDDocumentoSalida & " tiene un tipo de salida que no se interfaza"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The exclusion check runs first, against the type read from the database, and the
    ''' origin-to-destination replacement runs after it. An excluded type is therefore rejected even
    ''' if it is also listed as a replacement origin.
    ''' </summary>
    Private Sub _ValidaCamposDocumentoSalida(ByVal DocumentoSalida As DocumentoSalida_Class)
        _ValidaSeInterfazaTipoSalida(DocumentoSalida)
        If Not _Err Then
            _ValidaSeInterfazaConOtroTipoSalida(DocumentoSalida)
        End If
    End Sub

    ''' <summary>
    ''' Only documents that pass both type checks reach the export chain. A rejected document sets
    ''' _Err, and _DatosDocumentoSalida then rolls back the entire shipment detail, not only that
    ''' document.
    ''' </summary>
    Private Sub _ValidaDocumentoSalida(ByVal DocumentoSalida As DocumentoSalida_Class, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        _ValidaCamposDocumentoSalida(DocumentoSalida)
        If Not _Err Then
            _ControlaDocumentoSalida(DocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
        End If
    End Sub

#End Region

#End Region

#Region "Excepciones de la Exportacion de Documentos de Salida"

    Private Function _SPDocumentoSalidaExportacion(ByVal _DocumentoAlternativo As Int64, ByVal _BDHost As String) As Boolean
        Dim ParamOut As New Object
        'Crear colección de Parámetro(s)
        Dim Parameters As New Collection
        'Crear parámetro(s)
        Dim ParamDocumento As New SqlClient.SqlParameter("@Documento", SqlDbType.Int, 1)
        ' RETURN_VALUE is declared with direction ReturnValue so the procedure's return code can
        ' be read back after execution.
        Dim ParamReturnValue As New SqlClient.SqlParameter("RETURN_VALUE", SqlDbType.Int)
        Dim StrSP As String
        Dim Flag As Boolean = False
        'Obtener Comando de Acceso a DB
        Dim Cmd As Object = TipoDB("strConnSQL")
        'Asignar Valores de Parámetros
        ParamDocumento.Value = _DocumentoAlternativo
        ParamReturnValue.Direction = ParameterDirection.ReturnValue
        'Agregar Parámetro(s) a la Colección de Parámetro(s)
        Parameters.Add(ParamDocumento)
        Parameters.Add(ParamReturnValue)
        'Trabajar en Procedimiento Almacenado
        StrSP = _BDHost & ".dbo.t_interfaz_4u_Salidas"
        'Agregar Colección de Parametros al Comando y Ejecutar
        Cmd.EjecutaSP(StrSP, Parameters)
        ' Any exception from EjecutaSP, for example a value too large for the Int parameter, is
        ' not caught here. It reaches the Try in _ExcepcionesEmbarqueExportacion.
        If ParamReturnValue.Value = 0 Then
            Flag = True
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Exito al ejecutar el sp: " & StrSP & " del documento " & _DocumentoAlternativo)
        Else
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Error al ejecutar el sp: " & StrSP & " del documento " & _DocumentoAlternativo)
        End If
        Return Flag
    End Function

    ''' <summary>
    ''' Post-processing that runs after the transaction was processed, chosen by the strProyecto
    ''' setting. For the third project literal it runs the stored procedure once per document that
    ''' has a numeric alternative document. For the fourth literal it launches an external program
    ''' once per document. Other projects do nothing. Errors set _Err and are logged, but the loop
    ''' moves on to the next document, and rows already exported stay in place.
    ''' </summary>
    Private Sub _ExcepcionesEmbarqueExportacion(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim strProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DsDocumentoSalida As DataSet
        Dim DtDocumentoSalida As DataTable
        Dim IDDocumentoSalida As String
        Dim DocumentoAlternativo As String
        Dim BDHost As String
        Dim Renglon As Integer = 0
        If strProyecto <> "4UL" Then
            If strProyecto = "LANLATIX" Then
                DocumentoSalida.IDEmbarque = _IDEmbarque
                DocumentoSalida.IDDetalleEmbarque = _IDDetalleEmbarque
                ' Both branches take the documents of the shipment detail from the
                ' SeleccionaDocumentosAlMenosCerrado query, not from the list exported earlier.
                ' The empty case is only logged and leaves _Err unchanged.
                DsDocumentoSalida = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)
                If Not DocumentoSalida.Err Then
                    DtDocumentoSalida = DsDocumentoSalida.Tables(0)
                    If DtDocumentoSalida.Rows.Count > 0 Then
                        Dim DSPauth As String
                        Dim VariableDS As Int64
                        For Each Fila As DataRow In DtDocumentoSalida.Rows
                            IDDocumentoSalida = DtDocumentoSalida.Rows(Renglon)("IDDocumentoSalida")
                            DocumentoAlternativo = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("DocumentoAlternativo"), Nothing, DtDocumentoSalida.Rows(Renglon)("DocumentoAlternativo"))
                            If DocumentoAlternativo <> Nothing Then
                                Try
                                    ' Assigning the string to an Int64 converts it. "12345" works,
                                    ' while "A-12" throws. The exception is caught below and
                                    ' logged as a non-numeric document, and the loop continues.
                                    VariableDS = DocumentoAlternativo
                                    BDHost = _ValorConfiguracionInterfaz("BDHost", TipoIntercambio.DocumentoSalidaExportacion)
                                    _SPDocumentoSalidaExportacion(VariableDS, BDHost)
                                Catch ex As Exception
                                    ' BDHost may still hold the previous document's value, or
                                    ' Nothing on the first document, if the configuration read
                                    ' itself threw.
                                    DSPauth = BDHost & ".dbo.t_interfaz_4u_Salidas"
                                    _Err = True
                                    _ErrorStr = "...... El documento del salida no es numerico. No se puede ejecutar el SP " & DSPauth & ex.Message
                                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
                                End Try
                            Else
                                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "El documento alternativo es nulo del documento " & IDDocumentoSalida)
                            End If
                            Renglon = Renglon + 1
                        Next
                    Else
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "El documento no tiene detalles surtidos o cargados")
                    End If
                Else
                    _Err = DocumentoSalida.Err
                    _ErrorStr = DocumentoSalida.ErrorStr
                End If
            ElseIf strProyecto = "ABA" Then
                Dim PathExcepcionMsAbaExportacion As String = "C:\Winapp\InterfazABA\bin\InterfazVeltatecMelrario.exe"
                Dim ComandoExportacion As String
                Dim Opcion As Integer = 3
                DocumentoSalida.IDEmbarque = _IDEmbarque
                DocumentoSalida.IDDetalleEmbarque = _IDDetalleEmbarque
                DsDocumentoSalida = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosAlMenosCerrado)
                If Not DocumentoSalida.Err Then
                    DtDocumentoSalida = DsDocumentoSalida.Tables(0)
                    If DtDocumentoSalida.Rows.Count > 0 Then
                        For Each Fila As DataRow In DtDocumentoSalida.Rows
                            IDDocumentoSalida = DtDocumentoSalida.Rows(Renglon)("IDDocumentoSalida")
                            Try
                                ' Double quotes are removed from the ID so it can be wrapped in
                                ' one pair of quotes and passed as a single argument. For example,
                                ' ab"c is passed as "abc" after the option 3.
                                ComandoExportacion = PathExcepcionMsAbaExportacion & " " & CStr(Opcion) & " """ & Replace(IDDocumentoSalida, """", "") & """"
                                ' The last argument True makes Shell wait for the program to exit,
                                ' so documents are handed over one at a time. A missing program
                                ' raises an exception, which the Catch logs before the loop goes
                                ' on.
                                Shell(ComandoExportacion, AppWinStyle.NormalFocus, True)
                            Catch ec As Exception
                                _Err = True
                                _ErrorStr = ec.Message
                                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
                            End Try
                            Renglon = Renglon + 1
                        Next
                    Else
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "El documento no tiene detalles surtidos o cargados")
                    End If
                Else
                    _Err = DocumentoSalida.Err
                    _ErrorStr = DocumentoSalida.ErrorStr
                End If
            End If
        End If
        ' Cleanup runs for every project; the Nothing checks cover projects where no query was
        ' made.
        DocumentoSalida = Nothing
        If Not DsDocumentoSalida Is Nothing Then
            DsDocumentoSalida.Dispose()
            DsDocumentoSalida = Nothing
        End If
        If Not DtDocumentoSalida Is Nothing Then
            DtDocumentoSalida.Dispose()
            DtDocumentoSalida = Nothing
        End If
    End Sub

#End Region

#Region "Manejo de la Informacion"

    ''' <summary>
    ''' Drives one shipment detail. It selects its documents; only if there are any does it open the
    ''' transaction on strConnInterfaz, then exports document by document. The first failing
    ''' document rolls back everything written so far and stops. Only when all documents pass is
    ''' _Procesa called and the project exceptions run. No documents at all counts as an error.
    ''' </summary>
    Private Sub _DatosDocumentoSalida(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim DsDocumentoSalida As DataSet
        Dim DtDocumentoSalida As DataTable
        Dim IDDocumentoSalida As String
        Dim IDTipoSalida As Integer
        Dim Renglon As Integer = 0
        DocumentoSalida.IDEmbarque = _IDEmbarque
        DocumentoSalida.IDDetalleEmbarque = _IDDetalleEmbarque
        DsDocumentoSalida = DocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaPorEmbarque)
        If Not DocumentoSalida.Err Then
            DtDocumentoSalida = DsDocumentoSalida.Tables(Renglon)
            If DtDocumentoSalida.Rows.Count > 0 Then
                'inicio y commit de la transaccion
                _TransaccionDB = TipoTransaccionDB("strConnInterfaz")
                For Each Fila As DataRow In DtDocumentoSalida.Rows
                    IDDocumentoSalida = DtDocumentoSalida.Rows(Renglon)("IDDocumentoSalida")
                    IDTipoSalida = DtDocumentoSalida.Rows(Renglon)("IDTipoSalida")
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Documento Salida: " & IDDocumentoSalida & " Tipo Salida: " & IDTipoSalida)
                    ' The same DocumentoSalida object is refilled for each row. IDTipoSalida,
                    ' which a validation may have replaced, is read again from the row, so a
                    ' replacement never leaks into the next document.
                    DocumentoSalida.IDDocumentoSalida = DtDocumentoSalida.Rows(Renglon)("IDDocumentoSalida")
                    DocumentoSalida.IDBodega = DtDocumentoSalida.Rows(Renglon)("IDBodega")
                    DocumentoSalida.IDCompania = DtDocumentoSalida.Rows(Renglon)("IDCompania")
                    DocumentoSalida.IDTipoSalida = DtDocumentoSalida.Rows(Renglon)("IDTipoSalida")
                    DocumentoSalida.IDDestino = DtDocumentoSalida.Rows(Renglon)("IDDestino")
                    DocumentoSalida.IDOrigen = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("IDOrigen"), Nothing, DtDocumentoSalida.Rows(Renglon)("IDOrigen"))
                    DocumentoSalida.IDProducto = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("IDProducto"), Nothing, DtDocumentoSalida.Rows(Renglon)("IDProducto"))
                    DocumentoSalida.IDPrioridad = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("IDPrioridad"), Nothing, DtDocumentoSalida.Rows(Renglon)("IDPrioridad"))
                    DocumentoSalida.IDTipoBackOrder = DtDocumentoSalida.Rows(Renglon)("IDTipoBackOrder")
                    DocumentoSalida.DocumentoReferencia = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("DocumentoReferencia"), Nothing, DtDocumentoSalida.Rows(Renglon)("DocumentoReferencia"))
                    DocumentoSalida.DocumentoAlternativo = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("DocumentoAlternativo"), Nothing, DtDocumentoSalida.Rows(Renglon)("DocumentoAlternativo"))
                    DocumentoSalida.FechaDocumento = DtDocumentoSalida.Rows(Renglon)("FechaDocumento")
                    DocumentoSalida.FechaInicio = DtDocumentoSalida.Rows(Renglon)("FechaInicio")
                    DocumentoSalida.FechaFin = DtDocumentoSalida.Rows(Renglon)("FechaFin")
                    DocumentoSalida.Cantidad = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("Cantidad"), Nothing, DtDocumentoSalida.Rows(Renglon)("Cantidad"))
                    DocumentoSalida.FechaCaducidad = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("FechaCaducidad"), Nothing, DtDocumentoSalida.Rows(Renglon)("FechaCaducidad"))
                    DocumentoSalida.Observacion = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("Observacion"), Nothing, DtDocumentoSalida.Rows(Renglon)("Observacion"))
                    DocumentoSalida.Nota1 = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("Nota1"), Nothing, DtDocumentoSalida.Rows(Renglon)("Nota1"))
                    DocumentoSalida.Nota2 = IIf(DtDocumentoSalida.Rows(Renglon).IsNull("Nota2"), Nothing, DtDocumentoSalida.Rows(Renglon)("Nota2"))
                    _ValidaDocumentoSalida(DocumentoSalida, _IDEmbarque, _IDDetalleEmbarque)
                    If Not _Err Then
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Exportado")
                    Else
                        ' Rolls back every document of this shipment detail handled so far, not
                        ' only the failing one, so the export tables hold either the full shipment
                        ' detail or nothing from this run.
                        _Rollback(_TransaccionDB)
                        Exit For
                    End If
                    Renglon = Renglon + 1
                Next
                ' Post-processing runs only after the transaction was processed, so external steps
                ' see committed export rows and never run for a rolled-back shipment.
                If Not _Err Then
                    'Se ejecutan las excepciones
                    _Procesa(_TransaccionDB)
                    _ExcepcionesEmbarqueExportacion(_IDEmbarque, _IDDetalleEmbarque)
                End If
            Else
                _Err = True
                _ErrorStr = "No hay documentos de salida para exportar en la entidad DocumentoSalida"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = DocumentoSalida.Err
            _ErrorStr = DocumentoSalida.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... " & _ErrorStr)
        End If
        ' The transaction reference is dropped on every path, whether it was processed, rolled
        ' back or never opened.
        _TransaccionDB = Nothing
        DocumentoSalida = Nothing
        If Not DsDocumentoSalida Is Nothing Then
            DsDocumentoSalida.Dispose()
            DsDocumentoSalida = Nothing
        End If
        If Not DtDocumentoSalida Is Nothing Then
            DtDocumentoSalida.Dispose()
            DtDocumentoSalida = Nothing
        End If
    End Sub

#End Region

#Region "Validaciones para Mandar a Exportar los Documentos de Salida"

#Region "Embarque"

    ''' <summary>
    ''' SeleccionaProceso loads the shipment detail's current state. State 5 is rejected with a
    ''' logged error. State 7 or 9 goes on to _DatosDocumentoSalida, because the test is &gt;=
    ''' against EstadoEmbarque.Cerrado. A failed lookup copies the class's error into _Err.
    ''' </summary>
    Private Sub _ValidaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        Dim DetalleEmbarque As New DetalleEmbarque_Class
        DetalleEmbarque.IDEmbarque = _IDEmbarque
        DetalleEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        DetalleEmbarque.SeleccionaProceso()
        If Not DetalleEmbarque.Err Then
            If DetalleEmbarque.IDEstadoEmbarque >= EstadoEmbarque.Cerrado Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "---> Embarque: " & _IDEmbarque & " Detalle de Embarque: " & _IDDetalleEmbarque)
                _DatosDocumentoSalida(_IDEmbarque, _IDDetalleEmbarque)
            Else
                _Err = True
                _ErrorStr = "...... Error, el embarque no se encuentra al menos cerrado"
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
            End If
        Else
            _Err = DetalleEmbarque.Err
            _ErrorStr = DetalleEmbarque.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, _ErrorStr)
        End If
        DetalleEmbarque = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Separate public entry. It calls the CondicionEstadoInterfaz modification, with 1 as the new
    ''' interface state and 4 as the condition, first on export headers and then, if that worked, on
    ''' export lines. Unlike the rest of the class it sets no Comando and writes no log line. The
    ''' result is reported only through _Err and _ErrorStr.
    ''' </summary>
    Public Sub IniciaInterfazSalidaExportacion()
        Dim DocumentoSalidaExportacion_1 As New DocumentoSalidaExportacion_Class
        Dim DetalleSalidaExportacion_1 As New DetalleSalidaExportacion_Class
        DocumentoSalidaExportacion_1.IDEstadoInterfaz = 1
        DocumentoSalidaExportacion_1.IDEstadoInterfazCondicion = 4
        DocumentoSalidaExportacion_1.Modifica(DocumentoSalidaExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not DocumentoSalidaExportacion_1.Err Then
            DetalleSalidaExportacion_1.IDEstadoInterfaz = 1
            DetalleSalidaExportacion_1.IDEstadoInterfazCondicion = 4
            DetalleSalidaExportacion_1.Modifica(DetalleSalidaExportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
            If Not DetalleSalidaExportacion_1.Err Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = DetalleSalidaExportacion_1.Err
                _ErrorStr = DetalleSalidaExportacion_1.ErrorStr
            End If
        Else
            _Err = DocumentoSalidaExportacion_1.Err
            _ErrorStr = DocumentoSalidaExportacion_1.ErrorStr
        End If
        DetalleSalidaExportacion_1 = Nothing
        DocumentoSalidaExportacion_1 = Nothing
    End Sub

    ''' <summary>
    ''' Main public entry for one shipment detail. The start and end log lines are written even when
    ''' validation or export fails. The outcome is left in _Err and _ErrorStr for the caller to
    ''' read. OpcionExportacionEmbarque should be set before this call.
    ''' </summary>
    Public Sub DocumentoSalidaExportacion(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer)
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "//Inicia la Interfaz//")
        _ValidaEmbarque(_IDEmbarque, _IDDetalleEmbarque)
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "//Termina la Interfaz//")
    End Sub

#End Region

#End Region

#End Region

End Class
