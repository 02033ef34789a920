' Moves warehouse documents in both directions between the main database and a separate interface
' database reached through the strConnInterfaz connection. Imports read pending outbound orders
' from interface tables and write them into DocumentoSalida and DetalleSalida. They then stamp the
' source rows with a new IDEstadoInterfaz, so that the next selection of state-1 rows does not
' pick them up again. Exports copy receipts, shipments and internal movements into the
' *Exportacion tables with IDEstadoInterfaz 1. Public entry points branch on a TipoIntercambio
' value and either run the local routines here or delegate to a dedicated Interfaz*_Class helper,
' copying its Err and ErrorStr into the inherited fields. Progress and errors go to a log through
' _RegistraBitacora, and SQL is built as concatenated text in which null columns become the bare
' word Null and text values are quoted by hand.
Imports System.Data
Imports System.Data.SqlClient
Imports LORSANIX.Common_Class
Imports LORSANIX.General_Module
Imports System.Math
Imports System.Security.Cryptography.SymmetricAlgorithm
Imports System.Configuration
Imports LORSANIX.Persistencia_Class


''' <summary>
''' Coordinates the interface runs. Members used here without a local declaration, such as _Err,
''' _ErrorStr, _TransaccionDB, _RegistraBitacora, _InicializaBitacora, _Procesa, _Rollback,
''' FormateaFecha and TipoIntercambio, come from the base class or from the imported modules.
''' </summary>
Public Class Interfaz_Class
    Inherits LORSANIX.InterfazComun_Class


    ''' <summary>
    ''' Kind of transfer kept in OpcionTransferencia. In this class it is only stored, by the
    ''' four-argument constructor, and no routine reads it.
    ''' </summary>
    Public Enum OptionTranfer
        TransferCatalogo = 0
        TrasferImport = 1
        TrasferExport = 2
    End Enum

    ''' <summary>
    ''' _Fuente, _Destino and _Condicion are filled by the constructors and exposed as properties.
    ''' No routine in this class reads them back.
    ''' </summary>
    Private _Fuente As String
    Private _Destino As String
    Private _Condicion As String
    Private _OpcionTransferencia As OptionTranfer

    ''' <summary>
    ''' Export option written into every IDOpcionExportacion column of the shipment export. It also
    ''' scopes the deletes of earlier DetalleSalidaExportacion, DocumentoSalidaExportacion and
    ''' DetalleSurtidoExportacion rows, so runs under different options do not remove each other's
    ''' rows. The parameterless and TipoIntercambio constructors set it to 2, and the Fuente/Destino
    ''' constructors leave it at 0.
    ''' </summary>
    Private _OpcionExportacionEmbarque As Integer

    ''' <summary>
    ''' The date range is copied into BitacoraInterfaz_Class by Selecciona to limit the log query,
    ''' so set both dates before calling it.
    ''' </summary>
    Private _FechaInicial As Date
    Private _FechaFinal As Date

    Public Property Fuente As String
        Get
            Return _Fuente
        End Get
        Set(value As String)
            _Fuente = value
        End Set
    End Property

    ''' <summary>
    ''' Declared without a type, so Destino, OpcionTransferencia and OpcionExportacionEmbarque are
    ''' Object properties. A value assigned to them is converted to the backing field's type inside
    ''' the setter, and the conversion throws there if the value cannot be converted.
    ''' </summary>
    Public Property Destino
        Get
            Return _Destino
        End Get
        Set(value)
            _Destino = value
        End Set
    End Property

    Public Property Condicion As String
        Get
            Return _Condicion
        End Get
        Set(value As String)
            _Condicion = value
        End Set
    End Property

    Public Property OpcionTransferencia
        Get
            Return _OpcionTransferencia
        End Get
        Set(value)
            _OpcionTransferencia = value
        End Set
    End Property

    ''' <summary>
    ''' Public view of the export option. _InterfazDocumentoSalidaExportacion copies it into
    ''' InterfazDocumentoSalidaExportacion_Class before delegating, and the local shipment export
    ''' reads it directly, so change it before starting an export run.
    ''' </summary>
    Public Property OpcionExportacionEmbarque
        Get
            Return _OpcionExportacionEmbarque
        End Get
        Set(value)
            _OpcionExportacionEmbarque = value
        End Set
    End Property

    Public Property FechaInicial As Date
        Get
            Return _FechaInicial
        End Get
        Set(value As Date)
            _FechaInicial = value
        End Set
    End Property

    Public Property FechaFinal As Date
        Get
            Return _FechaFinal
        End Get
        Set(value As Date)
            _FechaFinal = value
        End Set
    End Property


    '|  Function:  _generaIngreso
    '|  Purpose:   SP que invoca los procesos de almacen
    '|  Date:      2014.Julio.17

    Private Function _generaIngreso(_IDDocumentoSalida As String, _IDCompania As Integer, _IDBodega As Long) As Boolean

        ' Creates a receipt, a DocumentoIngreso header plus DetalleIngreso lines, that mirrors
        ' what an outbound document moved. The shipment export uses it to carry stock from one of
        ' the two tested warehouses to the other. It draws a new number from Secuencia_Class,
        ' inserts the header, then reads the transfer quantities recorded against the outbound
        ' document and inserts one line per row, all on its own DBSQLTransaccion_Class
        ' transaction. It returns True only when every step ran and the transaction was committed;
        ' any failure rolls back and returns False.
        Dim _datSet As DataSet
        Dim _datTable As DataTable

        Dim _TransaccionDB As New DBSQLTransaccion_Class
        Dim _DBSQL As New DBSql_Class
        ' The sequence is scoped to the company and warehouse passed in, and the header below is
        ' inserted under that same warehouse, so the number is unique within that pair.
        Dim _SecuenciaDocumentoIngreso As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso) With _
                                         {.IDCompania = _IDCompania, _
                                          .IDBodega = _IDBodega}

        Dim drDetallesTonaInv As DataRow

        Dim _cmdText As String
        ' The sequence is drawn before any statement runs on the transaction. If Secuencia_Class
        ' sets Err, the method goes straight to the Else branch at the end and writes nothing.
        Dim _NumeroSecuencia = _SecuenciaDocumentoIngreso.GeneraSecuencia
        If _SecuenciaDocumentoIngreso.Err = False Then
            Try

                ' The result is assumed True from here. Only a failed detail query or an exception
                ' turns it False, and that value later decides between commit and rollback.
                _generaIngreso = True

                Dim _IDEntidadFinanciera = 99
                Dim _IDTipoIngreso = 1
                Dim _IDEstadoIngreso = 6
                Dim _IDBodegaDestino

                ' The destination is the other of the two warehouse ids: 10002 maps to 10003 and
                ' 10003 maps to 10002. Any other id leaves _IDBodegaDestino unset, and
                ' concatenating Nothing yields an empty string, so the header then receives '' for
                ' IDDestino.
                If _IDBodega = 10002 Then
                    _IDBodegaDestino = 10003
                End If

                If _IDBodega = 10003 Then
                    _IDBodegaDestino = 10002
                End If

                Dim _IDProcedencia = 2
                ' The text Null is concatenated unquoted, so IDOrigen is stored as a database NULL
                ' rather than the word.
                Dim _IDOrigen = "Null"
                Dim _Referencia = _IDDocumentoSalida
                ' FormateaFecha output is concatenated without quotes of its own, so it must
                ' already be a complete SQL date literal. All three header dates take the current
                ' moment.
                Dim _FechaDocumento = FormateaFecha(Now)
                Dim _FechaInicio = FormateaFecha(Now)
                Dim _FechaFin = FormateaFecha(Now)

                ' The sequence number and the outbound document id are written as quoted text, and
                ' the other ids as bare numbers. The outbound document id goes into
                ' DocumentoReferencia, which is what links the generated receipt to the shipment
                ' it mirrors.
                _cmdText = "Insert Into DocumentoIngreso (IDDocumentoIngreso, IDBodega, IDCompania, " & _
                           "IDTipoIngreso, IDEstadoIngreso, IDProcedencia, " & _
                           "IDOrigen, IDCondicionIngreso, IDDestino, DocumentoReferencia, " & _
                           "FechaDocumento, FechaInicio, FechaFin) " & _
                           "Values   ('" & _NumeroSecuencia & "', " & _
                                    "    " & _IDBodega & ", " & _
                                    "    " & _IDCompania & ", " & _
                                    "    " & _IDTipoIngreso & ", " & _
                                    "    " & _IDEstadoIngreso & ", " & _
                                    "    " & _IDProcedencia & ", " & _
                                    "    " & _IDOrigen & " , " & _
                                    "    " & _IDEntidadFinanciera & ", " & _
                                    "   '" & _IDBodegaDestino & "', " & _
                                    "   '" & _Referencia & "', " & _
                                    "    " & _FechaDocumento & ", " & _
                                    "    " & _FechaInicio & ", " & _
                                    "    " & _FechaFin & ")"

                ' The header insert runs on the transaction command, so a failure in any later
                ' line insert also undoes it.
                _TransaccionDB.cmd.CommandText = _cmdText
                _TransaccionDB.cmd.ExecuteNonQuery()

                '== Consulta de detalles para ingreso ==============================================================
                '-------------------------------------------------------------------------------------------------------

                Dim _QueryTonaInv As String

                ' Joins each outbound line (A) to the summed quantity of its type-5 transactions
                ' (B) and to the receipt line those units originally came from (C). B groups
                ' TransConjunto and HistTransConjunto separately and then stacks them with Union
                ' All, so the same keys present in both tables yield two rows rather than one
                ' total. Each grouped row keeps the receipt line key, so an outbound line fed from
                ' two receipt lines produces two rows and therefore two new receipt lines.
                _QueryTonaInv = "Select " & _
                                "   A.IDCompania, A.IDProducto, A.IDEstadoCalidad, A.CantidadSurtida, A.CantidadCargada, " & _
                                "   B.Cantidad, C.FacturaOriginal,  C.Costo, C.NumeroPartidaOriginal, C.FechaFactura, C.FechaCaducidad, " & _
                                "   C.Observacion, C.LoteFabricante, C.LoteProveedor, C.Nota1, C.Nota2 " & _
                                "From " & _
                                "   DetalleSalida A, " & _
                                "   (Select IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoSalida,IDDetalleSalida,IDSubdetalleSalida, sum(Cantidad) Cantidad From TransConjunto where IDDocumentoSalida = '" & _IDDocumentoSalida & "' " & _
                                "   and IDTipoTransaccion = 5 " & _
                                "   group by IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoSalida,IDDetalleSalida,IDSubdetalleSalida " & _
                                "   Union All " & _
                                "   Select IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoSalida,IDDetalleSalida,IDSubdetalleSalida, sum(Cantidad) Cantidad from HistTransConjunto where IDDocumentoSalida = '" & _IDDocumentoSalida & "' " & _
                                "   and IDTipoTransaccion = 5 " & _
                                "   group by IDDocumentoIngreso,IDDetalleIngreso,IDDocumentoSalida,IDDetalleSalida,IDSubdetalleSalida) B, " & _
                                "  DetalleIngreso C " & _
                                "Where " & _
                                "   B.IDDocumentoSalida = A.IDDocumentoSalida and " & _
                                "   B.IDDetalleSalida = A.IDDetalleSalida and " & _
                                "   B.IDSubDetalleSalida = A.IDSubDetalleSalida and " & _
                                "   B.IDDocumentoIngreso =  C.IDDocumentoIngreso and " & _
                                "   B.IDDetalleIngreso =  C.IDDetalleIngreso and " & _
                                "   A.IDDocumentoSalida = '" & _IDDocumentoSalida & "'"

                ' This read is not given _TransaccionDB.cmd, unlike the lookups elsewhere that
                ' pass a transaction command. It therefore only reads existing outbound and
                ' receipt rows and does not depend on the header just inserted.
                _datSet = _DBSQL.SeleccionaDB(_QueryTonaInv, "DetalleIngreso")

                If _DBSQL.Err = False Then

                    _datTable = _datSet.Tables("DetalleIngreso")

                    Dim _FechaIN
                    Dim contador = 0
                    Dim _FechaCaducidad

                    For Each drDetallesTonaInv In _datTable.Rows
                        contador += 1
                        Dim _IDProducto = drDetallesTonaInv("IDProducto")
                        Dim _Cantidad = 1
                        ' Text columns are wrapped in single quotes here and null ones become the
                        ' bare word Null, so the insert below can concatenate each value as it is.
                        Dim _Facturacion = IIf(drDetallesTonaInv.IsNull("LoteFabricante") = True, "Null", "'" & drDetallesTonaInv("LoteFabricante") & "'")
                        Dim _SerialNumber = IIf(drDetallesTonaInv.IsNull("LoteProveedor") = True, "Null", "'" & drDetallesTonaInv("LoteProveedor") & "'")
                        Dim _ProveedorNumber = IIf(drDetallesTonaInv.IsNull("FacturaOriginal") = True, "Null", "'" & drDetallesTonaInv("FacturaOriginal") & "'")
                        ' Example: the third row read, with a null NumeroPartidaOriginal, gets
                        ' partida 3, the same number as its detail line.
                        Dim _PartidaIng = IIf(drDetallesTonaInv.IsNull("NumeroPartidaOriginal") = True, contador, drDetallesTonaInv("NumeroPartidaOriginal"))

                        If drDetallesTonaInv.IsNull("FechaFactura") = True Then
                            _FechaIN = "Null"
                        Else
                            _FechaIN = FormateaFecha(drDetallesTonaInv("FechaFactura"))
                        End If
                        If drDetallesTonaInv.IsNull("FechaCaducidad") = True Then
                            _FechaCaducidad = "Null"
                        Else
                            _FechaCaducidad = FormateaFecha(drDetallesTonaInv("FechaCaducidad"))
                        End If
                        ' The ordered and received variables both take the summed transfer
                        ' quantity, so the quantity read for a row is the one written for it.
                        Dim _CantidadPedida = drDetallesTonaInv("Cantidad")
                        Dim _CantidadRecibida = _CantidadPedida
                        Dim _CantidadAPCargo = 0
                        Dim _CantidadAduana = 0
                        ' Costo is numeric and stays unquoted, while a null value becomes the word
                        ' Null.
                        Dim _Costo = IIf(drDetallesTonaInv.IsNull("Costo") = True, "Null", drDetallesTonaInv("Costo"))
                        Dim _Observaciones = IIf(drDetallesTonaInv.IsNull("Observacion") = True, "Null", "'" & drDetallesTonaInv("Observacion") & "'")
                        Dim _nota1 = IIf(drDetallesTonaInv.IsNull("Nota1") = True, "Null", "'" & drDetallesTonaInv("Nota1") & "'")
                        Dim _nota2 = IIf(drDetallesTonaInv.IsNull("Nota2") = True, "Null", "'" & drDetallesTonaInv("Nota2") & "'")

                        ' The values follow the column list by position. IDDetalleIngreso takes
                        ' contador, so detail numbers restart at 1 for every generated receipt.
                        ' When a column is added or removed, the value at the same position must
                        ' change with it.
                        _cmdText = "Insert Into DetalleIngreso (IDDocumentoIngreso, IDDetalleIngreso, IDCompania, " & _
                                   "IDProducto, IDEstadoIngreso, LoteFabricante, " & _
                                   "LoteProveedor, FacturaOriginal, NumeroPartidaOriginal, " & _
                                   "FechaFactura, FechaCaducidad, CantidadImportada, CantidadPedida, CantidadRecibida, " & _
                                   "CantidadAduana, Costo, Observacion, Nota1, Nota2) " & _
                                   "Values  ('" & _NumeroSecuencia & "', " & _
                                            "   " & contador & ", " & _
                                            "   " & _IDCompania & ", " & _
                                            "  '" & _IDProducto & "', " & _
                                            "   " & _Cantidad & ", " & _
                                            "   " & _Facturacion & ", " & _
                                            "   " & _SerialNumber & ", " & _
                                            "   " & _ProveedorNumber & ", " & _
                                            "   " & _PartidaIng & ", " & _
                                            "   " & _FechaIN & ", " & _
                                            "   " & _FechaCaducidad & ", " & _
                                            "   " & _CantidadPedida & ", " & _
                                            "   " & _CantidadRecibida & ", " & _
                                            "   " & _CantidadAPCargo & ", " & _
                                            "   " & _CantidadAduana & ", " & _
                                            "   " & _Costo & ", " & _
                                            "   " & _Observaciones & " , " & _
                                            "   " & _nota1 & ", " & _
                                            "   " & _nota2 & ")"

                        ' Every line insert shares the header's transaction, so the receipt is
                        ' written completely or not at all.
                        _TransaccionDB.cmd.CommandText = _cmdText
                        _TransaccionDB.cmd.ExecuteNonQuery()

                    Next

                Else
                    ' A failed detail query leaves only the pending header insert, which the
                    ' rollback below then discards.
                    _generaIngreso = False
                End If

                ' Commit happens only when the detail query succeeded. An exception inside the
                ' loop skips this block and reaches the Catch instead.
                If _generaIngreso Then
                    _TransaccionDB.commit()
                Else
                    _TransaccionDB.rollback()
                End If


            Catch ex As Exception
                _TransaccionDB.rollback()
                _generaIngreso = False
            Finally
                ' Dispose runs after commit or rollback on both the normal and the exception path.
                _TransaccionDB.Dispose()
            End Try

        Else
            ' The transaction object was created before the sequence was drawn, so it is rolled
            ' back and disposed here even though nothing was written.
            _TransaccionDB.rollback()
            _TransaccionDB.Dispose()
            _generaIngreso = False
        End If

        _DBSQL = Nothing

        ' _datSet and _datTable are assigned only on the success path, so the IsNot Nothing checks
        ' let the early-failure paths pass through this cleanup.
        If _datSet IsNot Nothing Then
            _datSet.Dispose()
            _datSet = Nothing
        End If

        If _datTable IsNot Nothing Then
            _datTable.Dispose()
            _datTable = Nothing
        End If

    End Function


    '|  Function:  _preparaBackOrder
    '|  Purpose:   SP que prepara la tabla temporal
    '|  Date:      2014.Julio.17

    Private Function _preparaBackOrder(_DocumentoID As String) As Boolean

        ' Rebuilds DetalleBackOrderInterfaz for one outbound document so that quantities held on
        ' substitute lines are folded back onto the original lines they replaced. It copies the
        ' non-cancelled lines as layer 1, then repeatedly maps the newest layer through
        ' DetalleAsignacionSustituto to the original lines. Finally it sums everything per line
        ' into Paso 0 rows and deletes the intermediate layers. All statements share one
        ' transaction: a failure rolls back, logs the message and returns False, leaving the
        ' previous contents untouched.
        Dim _datSet As DataSet
        Dim _datTable As DataTable

        Dim _TransaccionDB As New DBSQLTransaccion_Class
        ' _Paso labels each layer in the Paso column. Layer 1 holds the copied lines, and each
        ' loop pass adds layer 2, 3 and so on, reading only the layer just before it.
        Dim _Paso As Integer
        Dim _Flg As Boolean
        Dim _cmdText As String

        Try
            _Paso = 0
            ' Clearing the document's rows first makes the rebuild repeatable. Without it, Paso 0
            ' totals from an earlier run would be summed again by the final grouping.
            _cmdText = "Delete from DetalleBackOrderInterfaz " & _
                       "Where " & _
                       "IDDocumentoSalida = '" & _DocumentoID & "'"
            _TransaccionDB.cmd.CommandText = _cmdText
            _TransaccionDB.cmd.ExecuteNonQuery()

            _Paso = 1
            ' Only lines with a null IDMotivoCancelacion are copied, so cancelled lines add
            ' nothing to the totals.
            _cmdText = "Insert Into " & _
                       "   DetalleBackOrderInterfaz " & _
                       "   Select " & _
                       "      IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                       "      CantidadImportada, CantidadRequerida, CantidadAsignada, CantidadSurtida, CantidadCargada, IDMotivoCancelacion, " & _Paso & " as Paso " & _
                       "   From " & _
                       "      DetalleSalida " & _
                       "   Where " & _
                       "      IDDocumentoSalida = '" & _DocumentoID & "' and " & _
                       "      IDMotivoCancelacion is Null"
            _TransaccionDB.cmd.CommandText = _cmdText
            ' Layer 1 now holds every active line of the document with its own numbers and
            ' quantities.
            _TransaccionDB.cmd.ExecuteNonQuery()
            _Flg = True
            ' Each pass converts the previous layer's rows that are substitutes into rows for
            ' their original lines. The loop ends on the first pass that inserts nothing, so a
            ' chain of substitutes of substitutes is followed one link per pass.
            Do While _Flg
                _Paso += 1
                ' Quantities are rescaled from the substitute's unit to the original's. When
                ' FactorSustitucionA <= FactorSustitucionB the amount is divided by B, otherwise
                ' it is multiplied by A. Example: A = 1, B = 6 and 12 required gives 12 / 6 = 2; A
                ' = 4, B = 2 and 3 required gives 3 * 4 = 12. CantidadImportada is copied
                ' unchanged.
                _cmdText = "Insert Into " & _
                           "   DetalleBackOrderInterfaz " & _
                           "   Select  " & _
                           "      A.IDDocumentoSalida, " & _
                           "      B.IDDetalleSalidaOriginal as IDDetalleSalida, B.IDSubDetalleSalidaOriginal as IDSubDetalleSalida, " & _
                           "      A.CantidadImportada, " & _
                           "      Case " & _
                           "         When FactorSustitucionA <= FactorSustitucionB Then A.CantidadRequerida / B.FactorSustitucionB " & _
                           "         else A.CantidadRequerida * B.FactorSustitucionA " & _
                           "      End as CantidadRequerida, " & _
                           "      Case " & _
                           "         When FactorSustitucionA <= FactorSustitucionB Then A.CantidadAsignada / B.FactorSustitucionB " & _
                           "         else A.CantidadAsignada * B.FactorSustitucionA " & _
                           "      End as CantidadAsignada, " & _
                           "      Case " & _
                           "         When FactorSustitucionA <= FactorSustitucionB Then A.CantidadSurtida / B.FactorSustitucionB " & _
                           "         else A.CantidadSurtida * B.FactorSustitucionA " & _
                           "      End as CantidadSurtida, " & _
                           "      Case " & _
                           "         When FactorSustitucionA <= FactorSustitucionB Then A.CantidadCargada / B.FactorSustitucionB " & _
                           "         else A.CantidadCargada * B.FactorSustitucionA " & _
                           "      End as CantidadCargada, " & _
                           "      A.IDMotivoCancelacion, " & _
                           "      " & _Paso & " as Paso " & _
                           "   From " & _
                           "      DetalleBackOrderInterfaz A, " & _
                           "      DetalleAsignacionSustituto B " & _
                           "   Where " & _
                           "      A.IDDocumentoSalida = B.IDDocumentoSalidaOriginal and " & _
                           "      A.IDDetalleSalida = B.IDDetalleSalidaSustituto and " & _
                           "      A.IDSubDetalleSalida = B.IDSubDetalleSalidaSustituto and " & _
                           "      A.IDDocumentoSalida = '" & _DocumentoID & "' and " & _
                           "      A.IDMotivoCancelacion is Null and " & _
                           "      A.Paso = " & _Paso - 1
                _TransaccionDB.cmd.CommandText = _cmdText
                ' ExecuteNonQuery returns the number of inserted rows. Zero means no row of the
                ' previous layer was a substitute, which ends the loop without the delete.
                If _TransaccionDB.cmd.ExecuteNonQuery = 0 Then
                    _Flg = False
                Else

                    ' The previous-layer rows that were just converted are removed, so a
                    ' substitute's quantities are counted once, under its original line, and not
                    ' also under the substitute line. Rows that were not substitutes stay in their
                    ' layer and are still picked up by the final grouping.
                    _cmdText = "Delete DetalleBackOrderInterfaz From " & _
                               "DetalleBackOrderInterfaz A, " & _
                               "      DetalleAsignacionSustituto B " & _
                               "   Where " & _
                               "      A.IDDocumentoSalida = B.IDDocumentoSalidaOriginal and " & _
                               "      A.IDDetalleSalida = B.IDDetalleSalidaSustituto and " & _
                               "      A.IDSubDetalleSalida = B.IDSubDetalleSalidaSustituto and " & _
                               "      A.IDDocumentoSalida = '" & _DocumentoID & "' and " & _
                               "      A.IDMotivoCancelacion is Null and " & _
                               "      A.Paso = " & _Paso - 1
                    _TransaccionDB.cmd.CommandText = _cmdText
                    _TransaccionDB.cmd.ExecuteNonQuery()
                End If
            Loop
            ' Collapses all remaining layers into one Paso 0 row per line. The four quantities are
            ' summed across the original line and its folded-in substitutes, CantidadImportada
            ' takes the largest value instead of a sum, and IDMotivoCancelacion is written as
            ' Null.
            _cmdText = "Insert Into " & _
                       "   DetalleBackOrderInterfaz " & _
                       "   Select " & _
                       "      IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                       "      Max(CantidadImportada) as CantidadImportada, " & _
                       "      Sum(CantidadRequerida) as CantidadRequerida, " & _
                       "      Sum(CantidadAsignada) as CantidadAsignada, " & _
                       "      Sum(CantidadSurtida) as CantidadSurtida, " & _
                       "      Sum(CantidadCargada) as CantidadCargada, " & _
                       "      Null as IDmotivoCancelacion, " & _
                       "      0 as Paso " & _
                       "   From " & _
                       "      DetalleBackOrderInterfaz " & _
                       "   Where " & _
                       "      IDDocumentoSalida = '" & _DocumentoID & "' " & _
                       "   Group By " & _
                       "      IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida "
            _TransaccionDB.cmd.CommandText = _cmdText
            _TransaccionDB.cmd.ExecuteNonQuery()

            ' Deleting every layer above 0 leaves only the totals. This must come after the
            ' grouping insert, because these layers are its source rows.
            _cmdText = "Delete from DetalleBackOrderInterfaz " & _
                       "Where " & _
                       "IDDocumentoSalida = '" & _DocumentoID & "' and " & _
                       "Paso > 0"
            _TransaccionDB.cmd.CommandText = _cmdText
            _TransaccionDB.cmd.ExecuteNonQuery()

            ' Commit comes after the cleanup, so the committed state of the table holds only Paso
            ' 0 rows for this document.
            _TransaccionDB.commit()
            _preparaBackOrder = True

        Catch ex As Exception
            _TransaccionDB.rollback()
            ' Only this path logs. The message names the backorder step so it can be told apart
            ' from export errors logged under the same exchange type.
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "......... BackOrder-> " & ex.Message.ToString)
            _preparaBackOrder = False

        Finally
            _TransaccionDB.Dispose()
        End Try

        If _datSet IsNot Nothing Then
            _datSet.Dispose()
            _datSet = Nothing
        End If

        If _datTable IsNot Nothing Then
            _datTable.Dispose()
            _datTable = Nothing
        End If

    End Function

    '|  Function:  _registraDoctoSalidaExportacion
    '|  Purpose:   SP que registra el documento de salida en el lugar de extracción
    '|  Date:      2014.Julio.17
    Private Function _registraDoctoSalidaExportacion(_EmbarqueID As String) As Boolean


        '= Parametros ====================
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        '= Transacciones de Bases de datos
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        ' Copies every outbound document with at least one line in the given shipment into the
        ' interface tables. The header goes into DocumentoSalidaExportacion, the shipment's lines
        ' into DetalleSalidaExportacion and the picked lots into DetalleSurtidoExportacion, each
        ' stamped with IDEstadoInterfaz 1 and the current export option. Reads come from the main
        ' database through _DBSQL, while writes go through one transaction on strConnInterfaz that
        ' is committed only after every document succeeds. Any exception rolls back the whole
        ' shipment, logs it and returns False.
        Dim _DBSQL As New DBSql_Class

        '= Campos ========================
        Dim _IDDocumentoSalida
        ' These variables are declared without types, so they are Object and hold either a raw
        ' column value or a prepared SQL fragment such as Null or a quoted string.
        Dim _IDBodega
        Dim _IDCompania
        Dim _IDTipoSalida
        Dim _IDDestino
        Dim _IDOrigen
        Dim _IDProducto
        Dim _IDPrioridad
        Dim _IDTipoBackOrder

        Dim _DocumentoAlternativo
        Dim _DocumentoReferencia
        Dim _FechaDocumento
        Dim _FechaInicio
        Dim _FechaFin

        Dim _IDDetalleSalida
        Dim _IDSubDetalleSalida
        Dim _IDTipoContenedor
        Dim _Lote
        Dim _IDTipoLote
        Dim _UnidadXCaja
        Dim _CajaXConjunto
        Dim _IDMotivoCancelacion
        Dim _IDEstadoCalidad
        Dim _IDProcedencia

        Dim _CantidadImportada
        Dim _CantidadRequerida
        Dim _Cantidad
        Dim _FechaCaducidad

        Dim _Observacion
        Dim _Nota1
        Dim _Nota2
        Dim _cmdText As String

        Dim _IDEmbarque
        Dim _IDDetalleEmbarque

        Dim _IDEstadoInterfaz


        Try
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "... Paso: Selecciona los documentos de salida")

            ' The documents are chosen through DetalleSalida.IDEmbarque with Distinct, so a
            ' document appears once even when several of its lines are in the shipment.
            Dim _dtExportacion As DataTable = _DBSQL.SeleccionaDB("Select * from DocumentoSalida Where " & _
                                                                  "IDDocumentoSalida in (Select Distinct IDDocumentoSalida From DetalleSalida Where IDEmbarque = '" & _EmbarqueID & "')", _
                                                                  "documentoSalida").Tables("documentoSalida")

            'Inicia postproceso ============================================================= 
            For Each drdocumentoSalida As DataRow In _dtExportacion.Rows

                _IDDocumentoSalida = drdocumentoSalida("IDDocumentoSalida")
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, ".... Docto. Salida: " & _IDDocumentoSalida)

                ' Removes rows left in state 1 by an earlier run under the same export option, so
                ' re-running a shipment replaces them instead of duplicating them. The detail and
                ' surtido deletes are limited to this shipment, while the header delete matches
                ' only on document, option and state.
                _TransaccionDB.cmd.CommandText = "Delete From DetalleSalidaExportacion Where IDOpcionExportacion = " & OpcionExportacionEmbarque & " and IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDEstadoInterfaz = 1 and IDEmbarque = '" & _EmbarqueID & "'"
                _TransaccionDB.cmd.ExecuteNonQuery()
                _TransaccionDB.cmd.CommandText = "Delete From DocumentoSalidaExportacion Where IDOpcionExportacion = " & OpcionExportacionEmbarque & " and IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDEstadoInterfaz = 1"
                _TransaccionDB.cmd.ExecuteNonQuery()
                _TransaccionDB.cmd.CommandText = "Delete From DetalleSurtidoExportacion Where IDOpcionExportacion = " & OpcionExportacionEmbarque & " and IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDEstadoInterfaz = 1  and IDEmbarque = '" & _EmbarqueID & "'"
                _TransaccionDB.cmd.ExecuteNonQuery()

                ' The history tables are cleared by document and state only, regardless of export
                ' option or shipment.
                _TransaccionDB.cmd.CommandText = "Delete From DocumentoSalidaExportacionHist Where IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDEstadoInterfaz = 1"
                _TransaccionDB.cmd.ExecuteNonQuery()
                _TransaccionDB.cmd.CommandText = "Delete From DetalleSalidaExportacionHist Where IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDEstadoInterfaz = 1"
                _TransaccionDB.cmd.ExecuteNonQuery()

                _IDBodega = drdocumentoSalida("IDBodega")
                _IDCompania = drdocumentoSalida("IDCompania")
                _IDTipoSalida = drdocumentoSalida("IDTipoSalida")

                ' Nullable values become the bare word Null. Text values such as IDProducto and
                ' the references are quoted here, while IDOrigen and IDPrioridad stay unquoted.
                _IDOrigen = IIf(drdocumentoSalida.IsNull("IDOrigen") = True, "Null", drdocumentoSalida("IDOrigen"))
                _IDDestino = drdocumentoSalida("IDDestino")
                _IDProducto = IIf(drdocumentoSalida.IsNull("IDProducto") = True, "Null", "'" & drdocumentoSalida("IDProducto") & "'")
                _IDPrioridad = IIf(drdocumentoSalida.IsNull("IDPrioridad") = True, "Null", drdocumentoSalida("IDPrioridad"))
                _IDTipoBackOrder = drdocumentoSalida("IDTipoBackOrder")

                _DocumentoReferencia = IIf(drdocumentoSalida.IsNull("DocumentoReferencia") = True, "Null", "'" & drdocumentoSalida("DocumentoReferencia") & "'")
                _DocumentoAlternativo = IIf(drdocumentoSalida.IsNull("DocumentoAlternativo") = True, "Null", "'" & drdocumentoSalida("DocumentoAlternativo") & "'")
                ' The header dates go through FormateaFecha, which supplies the complete literal,
                ' or become Null.
                _FechaDocumento = IIf(drdocumentoSalida.IsNull("FechaDocumento") = True, "Null", FormateaFecha(drdocumentoSalida("FechaDocumento")))

                ' _IDRuta is a String; a null route becomes Null and is written unquoted as the
                ' last value of the insert.
                Dim _IDRuta As String = IIf(drdocumentoSalida.IsNull("IDRuta") = True, "Null", drdocumentoSalida("IDRuta"))

                If drdocumentoSalida.IsNull("FechaInicio") = True Then
                    _FechaInicio = "Null"
                Else
                    _FechaInicio = FormateaFecha(drdocumentoSalida("FechaInicio"))
                End If
                If drdocumentoSalida.IsNull("FechaFin") = True Then
                    _FechaFin = "Null"
                Else
                    _FechaFin = FormateaFecha(drdocumentoSalida("FechaFin"))
                End If
                ' The header Cantidad is copied as stored, or Null, with no fallback, unlike the
                ' line quantity below.
                _Cantidad = IIf(drdocumentoSalida.IsNull("Cantidad") = True, "Null", drdocumentoSalida("Cantidad"))
                If drdocumentoSalida.IsNull("FechaCaducidad") = True Then
                    _FechaCaducidad = "Null"
                Else
                    _FechaCaducidad = FormateaFecha(drdocumentoSalida("FechaCaducidad"))
                End If
                _Observacion = IIf(drdocumentoSalida.IsNull("Observacion") = True, "Null", "'" & drdocumentoSalida("Observacion") & "'")

                _Nota1 = IIf(drdocumentoSalida.IsNull("Nota1") = True, "Null", "'" & drdocumentoSalida("Nota1") & "'")
                _Nota2 = IIf(drdocumentoSalida.IsNull("Nota2") = True, "Null", "'" & drdocumentoSalida("Nota2") & "'")

                ' Header rows always go out in IDEstadoInterfaz 1, and _IDProcedencia starts at 1
                ' for the header insert.
                _IDEstadoInterfaz = 1
                _IDProcedencia = 1

                ' When strProyecto equals the project literal tested here, outbound types 3 and 11
                ' are exported as -1. The changed value also remains in _IDTipoSalida for the
                ' type-99 receipt check further down.
                If _IDProyecto = "SERVICIAL" Then
                    If _IDTipoSalida = 3 Or _IDTipoSalida = 11 Then
                        _IDTipoSalida = -1
                    End If
                End If

                '= Almacena en la tabla principal.................
                _cmdText = "Insert Into DocumentoSalidaExportacion (IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDOrigen, "
                ' The values follow the column list by position. IDDestino is quoted text,
                ' IDEstatusPedido receives _IDProcedencia (1 here), IDOpcionExportacion the
                ' current export option and DateTime the server time from getdate().
                _cmdText = _cmdText & " IDDestino, IDProducto, IDPrioridad, IDTipoBackorder, DocumentoReferencia, DocumentoAlternativo, "
                _cmdText = _cmdText & " FechaDocumento, FechaInicio, FechaFin, Cantidad, FechaCaducidad, Observacion, Nota1, Nota2, "
                _cmdText = _cmdText & " IDEstadoInterfaz, IDEstatusPedido, IDOpcionExportacion, DateTime, IDRuta) Values("
                _cmdText = _cmdText & "'" & _IDDocumentoSalida.ToString & "', "
                _cmdText = _cmdText & _IDBodega.ToString & ", "
                _cmdText = _cmdText & _IDCompania.ToString & ", "
                _cmdText = _cmdText & _IDTipoSalida.ToString & ", "
                _cmdText = _cmdText & _IDOrigen.ToString & ", "

                _cmdText = _cmdText & "'" & _IDDestino.ToString & "', "
                _cmdText = _cmdText & _IDProducto.ToString & ", "

                _cmdText = _cmdText & _IDPrioridad.ToString & ", "
                _cmdText = _cmdText & _IDTipoBackOrder.ToString & ", "
                _cmdText = _cmdText & _DocumentoReferencia & ", "
                _cmdText = _cmdText & _DocumentoAlternativo & ", "
                _cmdText = _cmdText & _FechaDocumento & ", "
                _cmdText = _cmdText & _FechaInicio & ", "
                _cmdText = _cmdText & _FechaFin & ", "
                _cmdText = _cmdText & _Cantidad & ", "
                _cmdText = _cmdText & _FechaCaducidad & ", "
                _cmdText = _cmdText & _Observacion & ", "
                _cmdText = _cmdText & _Nota1 & ", "
                _cmdText = _cmdText & _Nota2 & ", "

                _cmdText = _cmdText & _IDEstadoInterfaz.ToString & ", "
                _cmdText = _cmdText & _IDProcedencia & ", "
                _cmdText = _cmdText & OpcionExportacionEmbarque & ", getdate(),"
                _cmdText = _cmdText & _IDRuta & ")"


                _TransaccionDB.cmd.CommandText = _cmdText
                ' The header is inserted before its lines, all on the same interface transaction.
                _TransaccionDB.cmd.ExecuteNonQuery()

                _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "..... Paso: Selecciona los detalles de salida")
                ' Only this document's lines in the given shipment are exported. Its lines in
                ' other shipments are left for their own runs.
                _dtExportacion = _DBSQL.SeleccionaDB("Select * from DetalleSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida.ToString() & "' and IDEmbarque = '" & _EmbarqueID & "'", _
                                                     "detalleSalida").Tables("detalleSalida")

                For Each drDetalleSalida As DataRow In _dtExportacion.Rows
                    _IDDetalleSalida = drDetalleSalida("IDDetalleSalida")
                    _IDSubDetalleSalida = drDetalleSalida("IDSubDetalleSalida")
                    _IDCompania = drDetalleSalida("IDCompania")
                    _IDProducto = drDetalleSalida("IDProducto")
                    ' Per-line values follow the header's conventions: the bare word Null for
                    ' missing values, and quotes added here for Lote and IDTipoLote.
                    _IDTipoContenedor = IIf(drDetalleSalida.IsNull("IDTipoContenedor") = True, "Null", drDetalleSalida("IDTipoContenedor"))
                    _Lote = IIf(drDetalleSalida.IsNull("Lote") = True, "Null", "'" & drDetalleSalida("Lote") & "'")
                    _IDTipoLote = IIf(drDetalleSalida.IsNull("IDTipoLote") = True, "Null", "'" & drDetalleSalida("IDTipoLote") & "'")
                    _UnidadXCaja = IIf(drDetalleSalida.IsNull("UnidadXCaja") = True, "Null", drDetalleSalida("UnidadXCaja"))
                    _CajaXConjunto = IIf(drDetalleSalida.IsNull("CajaXConjunto") = True, "Null", drDetalleSalida("CajaXConjunto"))
                    _IDMotivoCancelacion = IIf(drDetalleSalida.IsNull("IDMotivoCancelacion") = True, "Null", drDetalleSalida("IDMotivoCancelacion"))
                    _IDEstadoCalidad = drDetalleSalida("IDEstadoCalidad")
                    ' _IDProcedencia is replaced for each line by the line's own value,
                    ' overwriting the header's 1.
                    _IDProcedencia = IIf(drDetalleSalida.IsNull("IDProcedencia") = True, "Null", drDetalleSalida("IDProcedencia"))
                    ' IDEmbarque is read again from the line and quoted, and the query filter
                    ' guarantees that it equals the shipment id passed in.
                    _IDEmbarque = IIf(drDetalleSalida.IsNull("IDEmbarque") = True, "Null", "'" & drDetalleSalida("IDEmbarque") & "'")
                    _IDDetalleEmbarque = IIf(drDetalleSalida.IsNull("IDDetalleEmbarque") = True, "Null", drDetalleSalida("IDDetalleEmbarque"))
                    _CantidadImportada = IIf(drDetalleSalida.IsNull("CantidadImportada") = True, "Null", drDetalleSalida("CantidadImportada"))
                    _CantidadRequerida = IIf(drDetalleSalida.IsNull("CantidadRequerida") = True, "Null", drDetalleSalida("CantidadRequerida"))
                    'WmsOut-244 >>>>>>  inicia >>>>>>>>
                    '=========================================================
                    If drDetalleSalida.IsNull("CantidadCargada") = True Then
                        ' The exported quantity prefers CantidadCargada when it is above 0 and
                        ' falls back to CantidadSurtida, with 0 when neither has a value.
                        ' Examples: cargada null and surtida 5 gives 5; cargada 0 and surtida 4
                        ' gives 4; cargada 3 and surtida 5 gives 3; cargada 0 and surtida null
                        ' gives 0.
                        If drDetalleSalida.IsNull("CantidadSurtida") = True Then
                            _Cantidad = 0
                        Else
                            _Cantidad = drDetalleSalida("CantidadSurtida")
                        End If
                    Else
                        If drDetalleSalida("CantidadCargada") > 0 Then
                            _Cantidad = drDetalleSalida("CantidadCargada")
                        Else
                            _Cantidad = IIf(drDetalleSalida.IsNull("CantidadSurtida") = True, 0, drDetalleSalida("CantidadSurtida"))
                        End If
                    End If
                    '== Fin de procesamiento ==========================

                    'WmsOut-244 <<<<<<  termina <<<<<<<<<
                    _Observacion = IIf(drDetalleSalida.IsNull("Observacion") = True, "Null", "'" & drDetalleSalida("Observacion") & "'")
                    _Nota1 = IIf(drDetalleSalida.IsNull("Nota1") = True, "Null", "'" & drDetalleSalida("Nota1") & "'")
                    _Nota2 = IIf(drDetalleSalida.IsNull("Nota2") = True, "Null", "'" & drDetalleSalida("Nota2") & "'")
                    ' Lines, like the header, are written in IDEstadoInterfaz 1.
                    _IDEstadoInterfaz = 1

                    ' Escribe registro....
                    Dim _cmdTextCiclico As String
                    ' _cmdTextCiclico is rebuilt from scratch for each line. The quantity chosen
                    ' above goes into the CantidadCargada column.
                    _cmdTextCiclico = "Insert Into DetalleSalidaExportacion (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, "

                    _cmdTextCiclico = _cmdTextCiclico & " IDProducto, IDTipoContenedor, Lote, IDTipoLote, UnidadXCaja, CajaXConjunto, IDMotivoCancelacion, "
                    _cmdTextCiclico = _cmdTextCiclico & " IDEstadoCalidad, IDProcedencia, IDEmbarque, IDDEtalleEmbarque, CantidadImportada, CantidadRequerida, "
                    _cmdTextCiclico = _cmdTextCiclico & " CantidadCargada, Observacion, Nota1, Nota2, IDEstadoInterfaz, IDOpcionExportacion, DateTime) Values("
                    _cmdTextCiclico = _cmdTextCiclico & "'" & _IDDocumentoSalida & "', "

                    _cmdTextCiclico = _cmdTextCiclico & _IDDetalleSalida.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDSubDetalleSalida.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDCompania.ToString & ", "

                    _cmdTextCiclico = _cmdTextCiclico & "'" & _IDProducto & "', "
                    _cmdTextCiclico = _cmdTextCiclico & _IDTipoContenedor.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _Lote & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDTipoLote.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _UnidadXCaja.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _CajaXConjunto.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDMotivoCancelacion.ToString & ", "
                    ' IDEstadoCalidad is quoted text and is never null-mapped, so the line must
                    ' carry a value.
                    _cmdTextCiclico = _cmdTextCiclico & "'" & _IDEstadoCalidad & "', "
                    _cmdTextCiclico = _cmdTextCiclico & _IDProcedencia.ToString & ", "

                    _cmdTextCiclico = _cmdTextCiclico & _IDEmbarque & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDDetalleEmbarque.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _CantidadImportada.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _CantidadRequerida.ToString & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _Cantidad.ToString & ", "

                    _cmdTextCiclico = _cmdTextCiclico & _Observacion & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _Nota1 & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _Nota2 & ", "
                    _cmdTextCiclico = _cmdTextCiclico & _IDEstadoInterfaz.ToString & ", "

                    _cmdTextCiclico = _cmdTextCiclico & OpcionExportacionEmbarque & ", getdate())"
                    Try
                        ' Lines whose chosen quantity is 0 or less are not inserted, so unpicked
                        ' lines do not appear in DetalleSalidaExportacion.
                        If _Cantidad > 0 Then
                            _TransaccionDB.cmd.CommandText = _cmdTextCiclico
                            _TransaccionDB.cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        ' The error is logged and rethrown, so the outer Catch rolls back every
                        ' document of this shipment.
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Error: " & ex.Message.ToString)
                        Throw
                    End Try
                Next

                Try
                    ' The next step writes the lot-level rows that explain where each shipped unit
                    ' came from.
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Lotes & detalles de Surtido")

                    ' Escribe detalle de conjunto ingresado a bodega principal
                    ' Genera el movimiento en el lugar de extracción
                    Dim _query As String

                    ' Lists the picked units of this document's shipment lines. It takes type-7
                    ' transactions from TransConjunto and HistTransConjunto, keeps only those on
                    ' the shipment's lines (B), and joins DetalleIngreso (C) to get the lots and
                    ' observation of the receipt line each unit came from. Union, unlike Union
                    ' All, drops rows that are identical in every column across the two tables.
                    _query = "Select " & _
                             "   A.IDBodega, A.IDCompania, A.IDDocumentoIngreso, A.IDDocumentoSalida, " & _
                             "    A.IDDetalleSalida, A.IDSubDetalleSalida, A.IDEstadoCalidad, " & _
                             "   A.IDProducto, A.LoteInterno, C.LoteFabricante, C.LoteProveedor, C.Observacion, A.Cantidad " & _
                             "From " & _
                             "  (Select * From HistTransConjunto " & _
                             "Where IDTipoTransaccion = 7 and IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "'  " & _
                             " Union  " & _
                             "  Select * From TransConjunto " & _
                             "Where IDTipoTransaccion = 7 and IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "') A, " & _
                             "  (Select " & _
                             "      IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, " & _
                             "      IDEmbarque, IDDEtalleEmbarque " & _
                             "   From " & _
                             "      Detallesalida " & _
                             "   Where " & _
                             "      IDEmbarque = '" & _EmbarqueID & "' and " & _
                             "      IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "') B,  " & _
                             "  DetalleIngreso C " & _
                             "Where  " & _
                             "   A.IDDocumentoSalida = B.IDDocumentoSalida and " & _
                             "   A.IDDetalleSalida = B.IDDetalleSalida and " & _
                             "   A.IDSubDetalleSalida = B.IDSubDetalleSalida and " & _
                             "   A.IDDocumentoIngreso =  C.IDDocumentoIngreso and " & _
                             "   A.IDDetalleIngreso =  C.IDDetalleIngreso and " & _
                             "   A.IDTipoTransaccion = 7 and " & _
                             "   A.IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "' "


                    ' The line table is no longer needed, so the same variable now holds the
                    ' surtido rows.
                    _dtExportacion = _DBSQL.SeleccionaDB(_query, "DetalleSurtido").Tables("DetalleSurtido")

                    For Each drDetalleSurtido As DataRow In _dtExportacion.Rows
                        _cmdText = "Insert Into DetalleSurtidoExportacion (IDBodega, IDCompania, IDEmbarque, IDDocumentoIngreso, IDDocumentoSalida, "
                        _cmdText = _cmdText & "IDDetalleSalida, IDSubDetalleSalida, IDEstadoCalidad, IDProducto, LoteInterno, LoteFabricante, LoteProveedor, "
                        _cmdText = _cmdText & "Observacion, Cantidad, IDEstadoInterfaz, IDOpcionExportacion, DateTime) Values("

                        ' _IDBodega and _IDCompania are overwritten from each surtido row. After
                        ' this loop they hold the last row's values, or the header's if there were
                        ' no rows, and the receipt check below reads them.
                        _IDBodega = drDetalleSurtido("IDBodega")
                        _IDCompania = drDetalleSurtido("IDCompania")
                        Dim _IDDocumentoIngreso = "'" & drDetalleSurtido("IDDocumentoIngreso") & "'"
                        _IDDetalleSalida = drDetalleSurtido("IDDetalleSalida")
                        _IDSubDetalleSalida = drDetalleSurtido("IDSubDetalleSalida")
                        _IDEstadoCalidad = "'" & drDetalleSurtido("IDEstadoCalidad") & "'"
                        _IDProducto = drDetalleSurtido("IDProducto")
                        Dim _LoteInterno = IIf(drDetalleSurtido.IsNull("LoteInterno") = True, "Null", "'" & drDetalleSurtido("LoteInterno") & "'")
                        Dim _LoteFabricante = IIf(drDetalleSurtido.IsNull("LoteFabricante") = True, "Null", "'" & drDetalleSurtido("LoteFabricante") & "'")
                        Dim _LoteProveedor = IIf(drDetalleSurtido.IsNull("LoteProveedor") = True, "Null", "'" & drDetalleSurtido("LoteProveedor") & "'")
                        _Observacion = IIf(drDetalleSurtido.IsNull("Observacion") = True, "Null", "'" & drDetalleSurtido("Observacion") & "'")
                        ' Unlike the shipment lines above, surtido rows are inserted whatever
                        ' their quantity.
                        _Cantidad = drDetalleSurtido("Cantidad")
                        _IDEstadoInterfaz = 1

                        _cmdText = _cmdText & _IDBodega.ToString & ", "
                        _cmdText = _cmdText & _IDCompania.ToString & ", "
                        ' IDEmbarque is the shipment id passed to the method, not a column of the
                        ' surtido row.
                        _cmdText = _cmdText & "'" & _EmbarqueID.ToString & "', "

                        _cmdText = _cmdText & _IDDocumentoIngreso & ", "

                        _cmdText = _cmdText & "'" & _IDDocumentoSalida & "', "
                        _cmdText = _cmdText & _IDDetalleSalida.ToString & ", "
                        _cmdText = _cmdText & _IDSubDetalleSalida.ToString & ", "

                        _cmdText = _cmdText & _IDEstadoCalidad & ", "

                        _cmdText = _cmdText & "'" & _IDProducto & "', "

                        _cmdText = _cmdText & _LoteInterno & ", "
                        _cmdText = _cmdText & _LoteFabricante & ", "
                        _cmdText = _cmdText & _LoteProveedor & ", "
                        _cmdText = _cmdText & _Observacion & ", "
                        _cmdText = _cmdText & _Cantidad.ToString & ", "
                        _cmdText = _cmdText & _IDEstadoInterfaz.ToString & ", "

                        ' Every surtido row carries the same export option and server timestamp as
                        ' the header and lines.
                        _cmdText = _cmdText & OpcionExportacionEmbarque & ", getdate())"
                        Try
                            _TransaccionDB.cmd.CommandText = _cmdText
                            _TransaccionDB.cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Err:" & ex.Message.ToString)
                            Throw
                        End Try
                    Next

                Catch ex As Exception
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "...... Error: " & ex.Message.ToString)
                    ' Rethrowing hands the error to the outer Catch, which rolls back the
                    ' interface transaction for all documents processed so far.
                    Throw
                End Try

                ' Receipt mirroring: when strProyecto equals the project literal and the type is
                ' 99, a document under warehouse 10002 gets a receipt created under 10003, and one
                ' under 10003 gets a receipt under 10002. _generaIngreso commits on its own
                ' transaction, so that receipt stays in place even if this method later rolls back
                ' its interface transaction.
                If _IDProyecto = "SERVICIAL" Then
                    If _IDTipoSalida = 99 Then
                        If _IDBodega = 10002 Then
                            ' A False result becomes an exception so that the shipment's interface
                            ' transaction is rolled back too.
                            If Not _generaIngreso(_IDDocumentoSalida, _IDCompania, 10003) Then
                                Throw New Exception("Error al generar el documento de ingreso")
                            End If
                        End If
                        If _IDBodega = 10003 Then
                            If Not _generaIngreso(_IDDocumentoSalida, _IDCompania, 10002) Then
                                Throw New Exception("Error al generar el documento de ingreso")
                            End If
                        End If
                    End If
                End If

            Next

            ' Commit happens once, after every document, so nothing from this shipment is
            ' committed before that point.
            _TransaccionDB.commit()
            _registraDoctoSalidaExportacion = True

        Catch ex As Exception
            ' Any failure of any document discards the whole shipment's interface rows. Only the
            ' general message is logged here, on top of the step messages logged above.
            _TransaccionDB.rollback()
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, ".........Error Gral.: " & ex.Message.ToString)
            _registraDoctoSalidaExportacion = False
        Finally
            _TransaccionDB.Dispose()
        End Try
        Return _registraDoctoSalidaExportacion
    End Function

    ''' <summary>
    ''' Wraps the shipment export with start and end log lines. The Boolean result of
    ''' _registraDoctoSalidaExportacion is discarded, so failures show only in the log.
    ''' </summary>
    Private Sub _documentoSalidaExportacion(_EmbarqueID As String)
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "Inicia la Interfaz, Embarque: " & _EmbarqueID)
        _registraDoctoSalidaExportacion(_EmbarqueID)
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaExportacion, "Termina la Interfaz")
    End Sub


    '|  Function:  _existeDoctoSalida
    '|  Purpose:   Determina si existe un documento de salida
    '|  Date:      2014.Julio.17
    Private Function _existeDoctoSalida(_IDDocumentoSalida As String, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Boolean

        ' Counts DocumentoSalida rows with this id through the caller's transaction command, so
        ' rows the caller inserted but has not committed are counted too. Val turns the returned
        ' value into a number, and any count above 0 returns True.
        Dim _DBSQL As New DBSql_Class

        If Val(_DBSQL.CampoDB("Select Count(*) From DocumentoSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida & "'", _tranDBWUC.cmd)) > 0 Then
            _existeDoctoSalida = True
        Else
            _existeDoctoSalida = False
        End If

    End Function

    '|  Function:  _existeDetalleSalida
    '|  Purpose:   Determina si existe un detalle de salida
    '|  Date:      2014.Julio.17
    Private Function _existeDetalleSalida(_IDDocumentoSalida As String, _IDDetalleSalida As Integer, _IDSubdetalleSalida As Integer, _IDProducto As String, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Boolean

        ' Same pattern for one exact line: document, detail number, subdetail number and product
        ' must all match. A line with the same numbers but a different product counts as absent.
        Dim _DBSQL As New DBSql_Class

        If Val(_DBSQL.CampoDB("Select Count(*) From DetalleSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida & "' and " & _
                              "IDDetalleSalida = " & _IDDetalleSalida & " and " & _
                              "IDSubDetalleSalida = " & _IDSubdetalleSalida & " and " & _
                              "IDProducto = '" & _IDProducto & "'", _tranDBWUC.cmd)) > 0 Then
            _existeDetalleSalida = True
        Else
            _existeDetalleSalida = False
        End If

    End Function

    ''' <summary>
    ''' Returns True when any line of the document already carries an IDEmbarque. The count runs
    ''' directly on the caller's command with ExecuteScalar, so it also sees the caller's
    ''' uncommitted changes.
    ''' </summary>
    Private Function _detalleSalidaEnEmbarque(_IDDocumentoSalida As String, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Boolean

        Dim _DBSQL As New DBSql_Class
        Dim _cmdText As String

        _cmdText = "Select Count(*) From DetalleSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida & "' and idEmbarque is Not Null"

        _tranDBWUC.cmd.CommandText = _cmdText

        ' CDbl converts the scalar count, and any count above 0 means the document is in a
        ' shipment.
        If CDbl(_tranDBWUC.cmd.ExecuteScalar) > 0 Then
            _detalleSalidaEnEmbarque = True
        Else
            _detalleSalidaEnEmbarque = False
        End If

    End Function


    '|  Function:  _buscaDetalleSalida
    '|  Purpose:   Busca el número de detalle de salida por IDProducto
    '|  Date:      2014.Julio.17
    Private Function _buscaDetalleSalida(_IDDocumentoSalida As String, _IDProducto As String, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Integer

        ' Finds the detail number a product already uses in the document, looking only at
        ' subdetail-1 lines. It counts first and fetches IDDetalleSalida only when the count is
        ' positive. It returns 0 both for no match and for a non-positive stored value, and
        ' callers treat 0 as not found.
        Dim _DBSQL As New DBSql_Class

        Dim _cmdText As String
        Dim _resultado As Integer
        Dim _Registro As String

        Dim _SQL As String
        _SQL = " From DetalleSalida" & _
               " Where" & _
               " IDDocumentoSalida = '" & _IDDocumentoSalida & "' and" & _
               " IDProducto = '" & _IDProducto & "' and" & _
               " IDSubDetalleSalida = 1"
        _cmdText = "Select count(*) " & _SQL

        _tranDBWUC.cmd.CommandText = _cmdText

        ' ExecuteScalar returns an Object, which is converted implicitly to Integer here.
        _resultado = _tranDBWUC.cmd.ExecuteScalar
        If _resultado > 0 Then
            _cmdText = "Select IDDetalleSalida " & _SQL
            _Registro = _DBSQL.CampoDB(_cmdText, _tranDBWUC.cmd)
            ' Val reads the returned text, and only a positive number is accepted as a detail
            ' number.
            If Val(_Registro) > 0 Then
                _resultado = Val(_Registro)
            Else
                _resultado = 0
            End If
        Else
            _resultado = 0
        End If

        _DBSQL = Nothing

        _buscaDetalleSalida = _resultado

    End Function


    '|  Function:  _nextDetalleSalida
    '|  Purpose:   Genera el siguiente disponible para el documento de salida
    '|  Date:      2014.Julio.17
    Private Function _nextDetalleSalida(_IDDocumentoSalida As String, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Integer

        Dim _DBSQL As New DBSql_Class

        _nextDetalleSalida = Val(_DBSQL.CampoDB("Select Max(IDDetalleSalida) From DetalleSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida & "'", _tranDBWUC.cmd)) + 1

    End Function

    '|  Function:  _nextSubDetalleSalida
    '|  Purpose:   Genera el siguiente disponible para el documento de salida
    '|  Date:      2014.Julio.17
    Private Function _nextSubDetalleSalida(_IDDocumentoSalida As String, _IDDetalleSalida As Integer, ByRef _tranDBWUC As DBSQLTransaccion_Class) As Integer

        ' Next subdetail number within one detail line: that line's maximum plus 1. Example:
        ' subdetails 1 and 2 give 3.
        Dim _DBSQL As New DBSql_Class

        _nextSubDetalleSalida = Val(_DBSQL.CampoDB("Select Max(IDSubDetalleSalida) From DetalleSalida Where IDDocumentoSalida = '" & _IDDocumentoSalida & "' and IDDetalleSalida = " & _IDDetalleSalida, _tranDBWUC.cmd)) + 1

    End Function


    '|  Function:  _marcaDoctoSalidaImportacion
    '|  Purpose:   Marca el documento de salida como integrado 
    '|  Date:      2014.Julio.17
    Private Sub _marcaDoctoSalidaImportacion(_IDDocumentoSalida As String, _Flg As Boolean)
        ' Stamps the import rows of one document that are still in IDEstadoInterfaz 1, to 2 when
        ' _Flg is True and to 4 when it is False. It opens its own transaction on strConnInterfaz,
        ' so the stamp does not depend on whether the document's main transaction committed. A
        ' failure here is rolled back with no log entry. Rows in 4 are later set back to 1 by
        ' _reprocesoDoctoSalidaImportacion, while rows in 2 are not selected again.
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        Try

            _TransaccionDB.cmd.CommandText = "Update DocumentoSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = " & IIf(_Flg = True, "2", "4") & " " & _
                                             "Where " & _
                                             "IDDocumentoSalida = '" & _IDDocumentoSalida & "' and " & _
                                             "IDEstadoInterfaz = 1"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.cmd.CommandText = "Update DetalleSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = " & IIf(_Flg = True, "2", "4") & " " & _
                                             "Where " & _
                                             "IDDocumentoSalida = '" & _IDDocumentoSalida & "' and " & _
                                             "IDEstadoInterfaz = 1"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.commit()
        Catch ex As Exception
            _TransaccionDB.rollback()
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Sub

    '|  Function:  _cuarentenaDoctoSalidaImportacion
    '|  Purpose:   Marca el documento de salida en cuarentena
    '|  Date:      2014.Julio.17
    Private Sub _cuarentenaDoctoSalidaImportacion(_IDDocumentoSalida As String)
        ' Sets every import header and detail row of the document to 9, whatever state it was in.
        ' This is the path for documents that already have lines in a shipment. Rows in 9 are not
        ' picked up by the import selection or by the reprocess step, which look only at states 1
        ' and 4.
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        Try

            _TransaccionDB.cmd.CommandText = "Update DocumentoSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 9 " & _
                                             "Where " & _
                                             "IDDocumentoSalida = '" & _IDDocumentoSalida & "'"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.cmd.CommandText = "Update DetalleSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 9 " & _
                                             "Where " & _
                                             "IDDocumentoSalida = '" & _IDDocumentoSalida & "'"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.commit()
        Catch ex As Exception
            _TransaccionDB.rollback()
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Sub


    '|  Function:  _reprocesoDoctoSalidaImportacion
    '|  Purpose:   Marca el documento de salida como reproceso
    '|  Date:      2014.Julio.17
    Private Sub _reprocesoDoctoSalidaImportacion()
        ' Prepares failed imports for another attempt. First, a document that has rows in state 4
        ' and also newer rows in state 1 has its state-4 rows set to 9, so only the newer rows are
        ' imported. Then every remaining state-4 row is set back to 1. Example: document A with
        ' old rows in 4 and new rows in 1 keeps only the new ones; document B with rows only in 4
        ' is retried in this run.
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        Try

            ' Headers and details are tested separately. A header is set aside when the document
            ' has a state-1 header, and a detail row when the document has a state-1 detail row.
            _TransaccionDB.cmd.CommandText = "Update DocumentoSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 9 " & _
                                             "Where " & _
                                             "IDEstadoInterfaz = 4 and " & _
                                             "   idDocumentoSalida in (select Distinct idDocumentoSalida from DocumentosalidaImportacion Where IDEstadoInterfaz = 1)"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.cmd.CommandText = "Update DetalleSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 9 " & _
                                             "Where " & _
                                             "IDEstadoInterfaz = 4 and " & _
                                             "   idDocumentoSalida in (select Distinct idDocumentoSalida from DetalleSalidaImportacion Where IDEstadoInterfaz = 1)"
            _TransaccionDB.cmd.ExecuteNonQuery()

            ' These resets must follow the two updates above. In the other order, superseded rows
            ' would return to state 1 before they could be set aside.
            _TransaccionDB.cmd.CommandText = "Update DocumentoSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 1 " & _
                                             "Where " & _
                                             "IDEstadoInterfaz = 4"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.cmd.CommandText = "Update DetalleSalidaImportacion Set " & _
                                             "IDEstadoInterfaz = 1 " & _
                                             "Where " & _
                                             "IDEstadoInterfaz = 4"
            _TransaccionDB.cmd.ExecuteNonQuery()
            ' All four updates commit together, so a failure leaves every row in its previous
            ' state.
            _TransaccionDB.commit()
        Catch ex As Exception
            _TransaccionDB.rollback()
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Sub

    '|  Function:  _desAsignacionPartidas
    '|  Purpose:   Retorna o desaisgna la partida en el detalle de surtido a detalle surtido embarque
    '|  Date:      2014.Julio.17
    Private Function _desAsignacionPartidas(ByRef _tranDBWUC As DBSQLTransaccion_Class, _IDDocumentoSalida As String, _IDDetalleSalida As Integer, _IDSubDetalleSalida As Integer) As Boolean

        ' Releases the stock assigned to one outbound subdetail that is not yet in a shipment,
        ' through AsignaExistencia_Class.DesAsignaDetalleSalida on the caller's transaction.
        ' _FlgErr carries success: True when the line is cancelled, has nothing assigned, or was
        ' released without Err, and False when the release reports Err. A query that finds no row,
        ' for example because the line is already in a shipment, returns False.
        Dim _DBSQL As New DBSql_Class
        Dim _datTable As DataTable
        Dim _datRow As DataRow
        Dim _DesAsignaExistencia As New AsignaExistencia_Class
        Dim _FlgErr As Boolean = False

        ' The IDEmbarque is Null filter keeps lines that are already in a shipment from being
        ' released.
        _datTable = _DBSQL.SeleccionaDB("Select IDMotivoCancelacion, CantidadAsignada From DetalleSalida " & _
                                        "Where " & _
                                        "IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "' and " & _
                                        "IDDetalleSalida = " & _IDDetalleSalida & " and " & _
                                        "IDSubDetalleSalida = " & _IDSubDetalleSalida & " and " & _
                                        "IDEmbarque is Null", "detalleSalida", _tranDBWUC.cmd).Tables("detalleSalida")

        Dim _CantidadAsignada As Double

        For Each _datRow In _datTable.Rows

            ' A null cancellation reason reads as 0, meaning active, and a null assigned quantity
            ' reads as 0, so a line with nothing assigned skips the release.
            Dim _IDMotivoCancelacion As Integer = IIf(_datRow.IsNull("IDMotivoCancelacion") = True, 0, _datRow("IDMotivoCancelacion"))
            _CantidadAsignada = IIf(_datRow.IsNull("CantidadAsignada") = True, 0, _datRow("CantidadAsignada"))

            ' A release is attempted only for a line that is active and has stock assigned.
            If _IDMotivoCancelacion = 0 Then
                If _CantidadAsignada > 0 Then
                    _DesAsignaExistencia.IDDocumentoSalida = _IDDocumentoSalida
                    _DesAsignaExistencia.IDDetalleSalida = _IDDetalleSalida
                    _DesAsignaExistencia.IDSubDetalleSalida = _IDSubDetalleSalida
                    _DesAsignaExistencia.DesAsignaDetalleSalida(_tranDBWUC)
                    ' The flag is overwritten on each row, so when the query returns several rows,
                    ' only the last one decides the result.
                    If _DesAsignaExistencia.Err Then
                        _FlgErr = False
                    Else
                        _FlgErr = True
                    End If
                Else
                    _FlgErr = True
                End If
            Else
                _FlgErr = True
            End If

        Next
        _DesAsignaExistencia = Nothing
        _desAsignacionPartidas = _FlgErr

    End Function

    '|  Function:  _cancelacionDePartidas
    '|  Purpose:   Actualiza si es necesario los motivos de cancelación provenientes de Import
    '|  Date:      2014.Julio.17
    Private Function _cancelacionDePartidas(ByRef _tranDBWUC As DBSQLTransaccion_Class, _IDDocumentoSalida As String, _IDDetalleSalida As Integer) As Boolean

        ' Cancels every active subdetail of one outbound line that is not in a shipment. For each
        ' subdetail it first releases any assigned stock through _desAsignacionPartidas and then
        ' sets IDMotivoCancelacion to 2. Everything runs on the caller's transaction, so the
        ' caller's commit or rollback covers these updates. It returns False when the lines cannot
        ' be read or a release fails.
        Dim _DBSQL As New DBSql_Class

        Dim _datSet As DataSet
        Dim _datTable As DataTable
        Dim _datRow As DataRow

        Dim _FlgErr As Boolean

        Dim _Query As String = "Select " & _
                               "   A.IDDocumentoSalida, " & _
                               "   A.IDDetalleSalida, " & _
                               "   A.IDSubDetalleSalida, " & _
                               "   A.CantidadAsignada " & _
                               "From " & _
                               "   DetalleSalida A " & _
                               "Where " & _
                               "   A.IDDocumentoSalida = '" & _IDDocumentoSalida & "' and " & _
                               "   A.IDDetalleSalida = '" & _IDDetalleSalida & "' and " & _
                               "   A.IDMotivoCancelacion is Null and " & _
                               "   A.IDEmbarque Is Null"

        ' Starts True, so a line with no active subdetails counts as success.
        _FlgErr = True

        ' The read runs on the caller's command, so it sees subdetails the caller has inserted in
        ' the same transaction.
        _datSet = _DBSQL.SeleccionaDB(_Query, "Partidas", _tranDBWUC.cmd)

        If Not _DBSQL.Err Then

            _datTable = _datSet.Tables("Partidas")

            For Each _datRow In _datTable.Rows

                ' Held as Double and passed to an Integer parameter below, which converts it
                ' implicitly.
                Dim _IDSubDetalleSalida As Double = _datRow("IDSubDetalleSalida")

                '= Verifica que haya cantidad asignada.................................
                If IIf(_datRow.IsNull("CantidadAsignada") = True, 0, _datRow("CantidadAsignada")) > 0 Then
                    ' Only subdetails with stock assigned go through the release. On a failed
                    ' release the loop stops before that subdetail is updated, and the False
                    ' result reaches the caller.
                    _FlgErr = _desAsignacionPartidas(_tranDBWUC, _IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida)
                    If Not _FlgErr Then
                        Exit For
                    End If
                End If

                '= Actualiza el detalle de salida..........................................
                _tranDBWUC.cmd.CommandText = "Update DetalleSalida Set " & _
                                             "IDMotivoCancelacion = 2 " & _
                                             "Where " & _
                                             "IDDocumentoSalida = '" & _IDDocumentoSalida & "' and " & _
                                             "IDDetalleSalida = " & _IDDetalleSalida & " and " & _
                                             "IDSubDetalleSalida = " & _IDSubDetalleSalida
                ' The cancellation reason is written for this subdetail only; the other subdetails
                ' of the line are handled in their own iterations.
                _tranDBWUC.cmd.ExecuteNonQuery()

            Next

        Else
            ' A failed read returns False without touching any line.
            _FlgErr = False
        End If

        _DBSQL = Nothing
        _cancelacionDePartidas = _FlgErr

    End Function


    '|  Function:  _registraDoctoSalidaImportacion
    '|  Purpose:   Registra el documento de salida de acuerdo a la configuración
    '|  Date:      2014.Julio.17
    Private Function _registraDoctoSalidaImportacion(_dr As DataRow) As Boolean

        '= Parametros ====================
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        '= Transacciones de Bases de datos
        Dim _TransaccionDB As DBSQLTransaccion_Class
        ' Imports one pending DocumentoSalidaImportacion header into DocumentoSalida, and its
        ' pending DetalleSalidaImportacion lines into DetalleSalida, inside one transaction on the
        ' main connection. A new document is inserted as it arrives. An existing document only has
        ' its end date, expiry, observation and notes updated, and each incoming line becomes a
        ' new subdetail that cancels the previous ones of the same line. Documents with any line
        ' in a shipment are skipped. The Finally block always stamps the interface rows through
        ' _marcaDoctoSalidaImportacion or _cuarentenaDoctoSalidaImportacion.
        Dim _DBSQL As New DBSql_Class("strConnInterfaz")

        '= Campos ========================
        Dim _IDDocumentoSalida
        Dim _IDBodega
        Dim _IDCompania
        Dim _IDTipoSalida
        Dim _IDDestino
        Dim _IDOrigen
        Dim _IDProducto
        Dim _IDPrioridad
        Dim _IDTipoBackOrder

        Dim _DocumentoAlternativo
        Dim _DocumentoReferencia
        Dim _FechaDocumento
        Dim _FechaInicio
        Dim _FechaFin

        Dim _IDDetalleSalida
        Dim _IDSubDetalleSalida
        Dim _IDTipoContenedor
        Dim _Lote
        Dim _IDTipoLote
        Dim _UnidadXCaja
        Dim _CajaXConjunto
        Dim _IDMotivoCancelacion
        Dim _IDEstadoCalidad
        Dim _IDProcedencia

        Dim _IDEmbarque
        Dim _IDDetalleEmbarque

        Dim _CantidadImportada
        Dim _CantidadRequerida
        Dim _Cantidad
        Dim _FechaCaducidad

        Dim _Observacion
        Dim _Nota1
        Dim _Nota2
        Dim _cmdText As String

        ' _Paso records whether a failure happened while building the header or the lines, and it
        ' selects the log message in the Catch.
        Dim _Paso As String

        ' _Reproceso is set when the document is skipped because it is in a shipment. It sends the
        ' Finally block to quarantine instead of the normal stamp.
        Dim _Reproceso As Boolean
        ' _BuscaDetalle is True for a new document, whose lines keep their incoming numbers, and
        ' False for an existing one, whose lines are renumbered below.
        Dim _BuscaDetalle As Boolean

        Try

            _Reproceso = False
            _Paso = "Encabezado"
            ' This transaction uses the default connection to the main database, while _DBSQL
            ' above reads the interface database.
            _TransaccionDB = New DBSQLTransaccion_Class

            _IDDocumentoSalida = _dr("IDDocumentoSalida")
            _IDCompania = _dr("IDCompania")
            _IDTipoSalida = _dr("IDTipoSalida")
            ' The log line names the document and type before any check, so a later failure can be
            ' traced to it.
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "... Docto.: " & _IDDocumentoSalida & "; Tipo de Salida: " & _IDTipoSalida)


            '= Valida que el detalle no esté en embarque.....................
            If Not (_detalleSalidaEnEmbarque(_IDDocumentoSalida, _TransaccionDB)) Then
                '= Por tipo de salida identifica el almacen...........
                _IDBodega = Persistencia_Class._LeerConfiguracion(_IDProyecto, "Pedidos" & Trim(_IDTipoSalida))

                ' The warehouse comes from the configuration key Pedidos followed by the outbound
                ' type, under the section named by InterfazConfig. Example: type 4 reads Pedidos4.
                ' The header row supplies no warehouse here.
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Bodega: " & _IDBodega)

                ' A null IDOrigen and an empty one both end up as Null.
                _IDOrigen = IIf(_dr.IsNull("IDOrigen") = True, "Null", _dr("IDOrigen"))
                If _IDOrigen = "" Then
                    _IDOrigen = "Null"
                End If

                _IDDestino = _dr("IDDestino")

                ' The quoted form of an empty product is two quote marks, which is why '' is
                ' tested along with empty and blank; all three become Null.
                _IDProducto = IIf(_dr.IsNull("IDProducto") = True, "Null", "'" & _dr("IDProducto") & "'")

                If _IDProducto = "" Or _IDProducto = " " Or _IDProducto = "''" Then
                    _IDProducto = "Null"
                End If

                ' IDPrioridad stays an unquoted number, or Null.
                _IDPrioridad = IIf(_dr.IsNull("IDPrioridad") = True, "Null", _dr("IDPrioridad"))

                ' When PedBackOrderAuto is configured as True, the backorder type comes from
                ' PedBackOrderAutoTipo instead of the incoming row.
                If Persistencia_Class._LeerConfiguracion(_IDProyecto, "PedBackOrderAuto") = "True" Then
                    _IDTipoBackOrder = Persistencia_Class._LeerConfiguracion(_IDProyecto, "PedBackOrderAutoTipo")
                Else
                    _IDTipoBackOrder = _dr("IDTipoBackOrder")
                End If

                ' A missing DocumentoReferencia falls back to the document's own id, so the header
                ' always has a reference.
                _DocumentoReferencia = IIf(_dr.IsNull("DocumentoReferencia") = True, "'" & _IDDocumentoSalida & "'", "'" & _dr("DocumentoReferencia") & "'")
                _DocumentoAlternativo = IIf(_dr.IsNull("DocumentoAlternativo") = True, "Null", "'" & _dr("DocumentoAlternativo") & "'")

                ' The time is grafted onto the formatted date: the last character of
                ' FormateaFecha's result is cut, then a space, the hour, a colon, the minute and a
                ' closing quote are appended. DatePart returns plain integers, so 9:05 is written
                ' as 9:5.
                _FechaDocumento = FormateaFecha(_dr("FechaDocumento"))
                'Agregar Fecha y Hora.............
                _FechaDocumento = Mid(_FechaDocumento, 1, Len(_FechaDocumento) - 1) & " " & DatePart(DateInterval.Hour, _dr("FechaDocumento")) & ":" & DatePart(DateInterval.Minute, _dr("FechaDocumento")) & "'"

                ' FechaInicio is formatted or Null. The end date below may depend on it.
                If _dr.IsNull("FechaInicio") = True Then
                    _FechaInicio = "Null"
                Else
                    _FechaInicio = FormateaFecha(_dr("FechaInicio"))
                End If

                Dim _FecFinAddDays As String
                ' PedFecFinAddDays chooses the end date. The value 0 keeps the row's FechaFin; any
                ' other value is added as days to FechaInicio. Example: a start on the 10th with
                ' the setting 3 gives an end on the 13th. With a non-zero setting, a null
                ' FechaInicio cannot be assigned to the Date variable, and the exception rolls the
                ' document back.
                _FecFinAddDays = Persistencia_Class._LeerConfiguracion(_IDProyecto, "PedFecFinAddDays")
                If _FecFinAddDays = "0" Then
                    If _dr.IsNull("FechaFin") = True Then
                        _FechaFin = "Null"
                    Else
                        _FechaFin = FormateaFecha(_dr("FechaFin"))
                    End If
                Else
                    Dim _FechaFinAux As Date
                    _FechaFinAux = _dr("FechaInicio")
                    _FechaFin = FormateaFecha(_FechaFinAux.AddDays(_FecFinAddDays))
                End If

                ' The header Cantidad is taken as it arrives, or Null.
                _Cantidad = IIf(_dr.IsNull("Cantidad") = True, "Null", _dr("Cantidad"))

                If _dr.IsNull("FechaCaducidad") = True Then
                    _FechaCaducidad = "Null"
                Else
                    _FechaCaducidad = FormateaFecha(_dr("FechaCaducidad"))
                End If

                ' Single quotes inside the text are doubled so that each value stays one SQL
                ' literal. The header and line texts in this method are all treated this way.
                _Observacion = IIf(_dr.IsNull("Observacion") = True, "Null", "'" & _dr("Observacion").ToString.Replace("'", "''") & "'")
                _Nota1 = IIf(_dr.IsNull("Nota1") = True, "Null", "'" & _dr("Nota1").ToString.Replace("'", "''") & "'")
                _Nota2 = IIf(_dr.IsNull("Nota2") = True, "Null", "'" & _dr("Nota2").ToString.Replace("'", "''") & "'")

                ' The existence check runs on the same transaction, so it reads the main database
                ' as this transaction sees it.
                If _existeDoctoSalida(_IDDocumentoSalida, _TransaccionDB) Then
                    '= Si el documento de salida ya existe no lo duplica
                    _BuscaDetalle = False
                    _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Docto Preexistente")
                    ' Only these five columns change for an existing document. Warehouse, type,
                    ' destination, priority and the rest keep their stored values.
                    _cmdText = "Update DocumentoSalida Set " & _
                               "   FechaFin = " & _FechaFin & ", " & _
                               "   FechaCaducidad = " & _FechaCaducidad & ", " & _
                               "   Observacion = " & _Observacion & ", " & _
                               "   Nota1 = " & _Nota1 & ", " & _
                               "   Nota2 = " & _Nota2 & " " & _
                               "Where IDDocumentoSalida = '" & _IDDocumentoSalida & "'"
                Else
                    _BuscaDetalle = True
                    ' A new document is inserted with every header field, including the configured
                    ' warehouse and backorder type.
                    _cmdText = "Insert Into DocumentoSalida " & _
                               "(IDDocumentoSalida, IDBodega, IDCompania, IDTipoSalida, IDOrigen, IDDestino, IDProducto, IDPrioridad, IDTipoBackorder, " & _
                               "DocumentoReferencia, DocumentoAlternativo, FechaDocumento, FechaInicio, FechaFin, Cantidad, FechaCaducidad, Observacion, Nota1, Nota2) " & _
                               "Values("
                    _cmdText = _cmdText & "'" & _IDDocumentoSalida.ToString & "', "
                    _cmdText = _cmdText & _IDBodega.ToString & ", "
                    _cmdText = _cmdText & _IDCompania.ToString & ", "
                    _cmdText = _cmdText & _IDTipoSalida.ToString & ", "
                    _cmdText = _cmdText & _IDOrigen.ToString & ", "
                    _cmdText = _cmdText & "'" & _IDDestino.ToString & "', "
                    _cmdText = _cmdText & _IDProducto.ToString & ", "
                    _cmdText = _cmdText & _IDPrioridad.ToString & ", "
                    _cmdText = _cmdText & _IDTipoBackOrder.ToString & ", "
                    _cmdText = _cmdText & _DocumentoReferencia & ", "
                    _cmdText = _cmdText & _DocumentoAlternativo & ", "
                    _cmdText = _cmdText & _FechaDocumento & ", "
                    _cmdText = _cmdText & _FechaInicio & ", "
                    _cmdText = _cmdText & _FechaFin & ", "
                    _cmdText = _cmdText & _Cantidad & ", "
                    _cmdText = _cmdText & _FechaCaducidad & ", "
                    _cmdText = _cmdText & _Observacion & ", "
                    _cmdText = _cmdText & _Nota1 & ", "
                    _cmdText = _cmdText & _Nota2 & ")"
                End If


                ' The header goes first, so the line inserts below always refer to a document that
                ' exists in this transaction.
                _TransaccionDB.cmd.CommandText = _cmdText
                _TransaccionDB.cmd.ExecuteNonQuery()

                ' From here on, a failure is logged with the product instead of the header fields.
                _Paso = "Detalle"


                Dim _dtDetalleSalida As DataTable
                ' Reads the document's lines still in state 1 from the interface database.
                ' Distinct collapses lines delivered twice with identical values.
                _dtDetalleSalida = _DBSQL.SeleccionaDB("Select Distinct " & _
                                                       "idDocumentoSalida, idDetalleSalida, idSubdetalleSalida, idCompania, idProducto, " & _
                                                       "idTipoContenedor, Lote, idTipoLote, UnidadXCaja, CajaXConjunto, " & _
                                                       "idMotivoCancelacion, idEstadoCalidad, idProcedencia, CantidadImportada, CantidadRequerida, " & _
                                                       "Observacion, Nota1, Nota2, FacturaCliente, idEstadoInterfaz " & _
                                                       "from DetalleSalidaImportacion " & _
                                                       "Where IDDocumentoSalida = '" & _IDDocumentoSalida.ToString & "' and IDEstadoInterfaz = 1", "detalleSalida").Tables("detalleSalida")

                Dim _cancela As Boolean

                For Each drDetalleSalida As DataRow In _dtDetalleSalida.Rows
                    ' _IDDocumentoSalida is re-read from each line, and the query filter makes it
                    ' the same document.
                    _IDDocumentoSalida = drDetalleSalida("IDDocumentoSalida")
                    _IDDetalleSalida = drDetalleSalida("IDDetalleSalida")
                    _IDSubDetalleSalida = drDetalleSalida("IDSubDetalleSalida")
                    _IDCompania = drDetalleSalida("IDCompania")
                    ' _IDProducto now holds the unquoted product id, replacing the header's quoted
                    ' value. It is quoted again when written below.
                    _IDProducto = drDetalleSalida("IDProducto")
                    _IDTipoContenedor = IIf(drDetalleSalida.IsNull("IDTipoContenedor") = True, "Null", drDetalleSalida("IDTipoContenedor"))
                    _Lote = IIf(drDetalleSalida.IsNull("Lote") = True, "Null", "'" & drDetalleSalida("Lote") & "'")
                    _IDTipoLote = IIf(drDetalleSalida.IsNull("IDTipoLote") = True, "Null", "'" & drDetalleSalida("IDTipoLote") & "'")
                    _UnidadXCaja = IIf(drDetalleSalida.IsNull("UnidadXCaja") = True, "Null", drDetalleSalida("UnidadXCaja"))
                    _CajaXConjunto = IIf(drDetalleSalida.IsNull("CajaXConjunto") = True, "Null", drDetalleSalida("CajaXConjunto"))
                    ' A cancellation reason delivered on the line is kept; otherwise the line is
                    ' inserted as active.
                    _IDMotivoCancelacion = IIf(drDetalleSalida.IsNull("IDMotivoCancelacion") = True, "Null", drDetalleSalida("IDMotivoCancelacion"))
                    _IDEstadoCalidad = drDetalleSalida("IDEstadoCalidad")
                    ' Imported lines always get IDProcedencia 1 and no shipment, and
                    ' CantidadCargada is written as Null.
                    _IDProcedencia = 1
                    _IDEmbarque = "Null"
                    _IDDetalleEmbarque = "Null"

                    _CantidadImportada = IIf(drDetalleSalida.IsNull("CantidadImportada") = True, "Null", drDetalleSalida("CantidadImportada"))
                    _CantidadRequerida = IIf(drDetalleSalida.IsNull("CantidadRequerida") = True, "Null", drDetalleSalida("CantidadRequerida"))
                    _Cantidad = "Null"
                    _Observacion = IIf(drDetalleSalida.IsNull("Observacion") = True, "Null", "'" & drDetalleSalida("Observacion").ToString.Replace("'", "''") & "'")
                    _Nota1 = IIf(drDetalleSalida.IsNull("Nota1") = True, "Null", "'" & drDetalleSalida("Nota1").ToString.Replace("'", "''") & "'")
                    _Nota2 = IIf(drDetalleSalida.IsNull("Nota2") = True, "Null", "'" & drDetalleSalida("Nota2").ToString.Replace("'", "''") & "'")

                    ' Existing documents place each line as follows. With PedBuscaDetalle True,
                    ' the line is matched by product: a product with no subdetail-1 line gets the
                    ' next detail number and subdetail 1, and a known product gets that line's
                    ' next subdetail. Otherwise the line keeps its incoming detail number when
                    ' that exact line exists and takes the next subdetail; if the line does not
                    ' exist, it gets the next detail number and that number's next subdetail.
                    If Not _BuscaDetalle Then
                        If Persistencia_Class._LeerConfiguracion(_IDProyecto, "PedBuscaDetalle") = "True" Then
                            _IDDetalleSalida = _buscaDetalleSalida(_IDDocumentoSalida, _IDProducto, _TransaccionDB)
                            If _IDDetalleSalida = 0 Then
                                _IDDetalleSalida = _nextDetalleSalida(_IDDocumentoSalida, _TransaccionDB)
                                _IDSubDetalleSalida = 1
                                ' _cancela True means there is nothing to cancel because the line
                                ' is new. False means an older version of the line exists and must
                                ' be cancelled first.
                                _cancela = True
                            Else
                                _IDSubDetalleSalida = _nextSubDetalleSalida(_IDDocumentoSalida, _IDDetalleSalida, _TransaccionDB)
                                _cancela = False
                            End If
                        Else
                            If _existeDetalleSalida(_IDDocumentoSalida, _IDDetalleSalida, _IDSubDetalleSalida, _IDProducto, _TransaccionDB) Then
                                _IDSubDetalleSalida = _nextSubDetalleSalida(_IDDocumentoSalida, _IDDetalleSalida, _TransaccionDB)
                                _cancela = False
                            Else
                                _IDDetalleSalida = _nextDetalleSalida(_IDDocumentoSalida, _TransaccionDB)
                                _IDSubDetalleSalida = _nextSubDetalleSalida(_IDDocumentoSalida, _IDDetalleSalida, _TransaccionDB)
                                _cancela = True
                            End If
                        End If
                    Else
                        ' Lines of a new document keep the detail and subdetail numbers they
                        ' arrived with and cancel nothing.
                        _cancela = True
                    End If

                    ' When the line supersedes an older one, the older subdetails are released and
                    ' cancelled before the new subdetail is inserted. Example: detail 3 has an
                    ' active subdetail 1 with stock assigned. A new version arrives and gets
                    ' subdetail 2; subdetail 1 has its stock released and reason 2 set, and then
                    ' subdetail 2 is inserted.
                    If Not _cancela Then
                        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, _
                                          "...... Actualiza detalle: " & _
                                          _IDProducto & "(" & _
                                          _CantidadImportada & "/" & _
                                          _CantidadRequerida & ")")
                        ' A failed release aborts the whole document through the Catch, which also
                        ' undoes the header change.
                        If Not _cancelacionDePartidas(_TransaccionDB, _IDDocumentoSalida, _IDDetalleSalida) Then
                            Throw New Exception("Error al desasignar las partidas del detalle")
                        End If
                    End If

                    ' The line is inserted with the numbers chosen above, on the same transaction
                    ' as the header.
                    _cmdText = "Insert Into DetalleSalida " & _
                               "(IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDCompania, IDProducto, IDTipoContenedor, " & _
                               "Lote, IDTipoLote, UnidadXCaja, CajaXConjunto, IDMotivoCancelacion, IDEstadoCalidad, IDProcedencia, " & _
                               "IDEmbarque, IDDEtalleEmbarque, CantidadImportada, CantidadRequerida, CantidadCargada, " & _
                               "Observacion, Nota1, Nota2) " & _
                               "Values("
                    _cmdText = _cmdText & "'" & _IDDocumentoSalida & "', "
                    _cmdText = _cmdText & _IDDetalleSalida.ToString & ", "
                    _cmdText = _cmdText & _IDSubDetalleSalida.ToString & ", "
                    _cmdText = _cmdText & _IDCompania.ToString & ", "
                    _cmdText = _cmdText & "'" & _IDProducto & "', "
                    _cmdText = _cmdText & _IDTipoContenedor.ToString & ", "
                    _cmdText = _cmdText & _Lote & ", "
                    _cmdText = _cmdText & _IDTipoLote.ToString & ", "
                    _cmdText = _cmdText & _UnidadXCaja.ToString & ", "
                    _cmdText = _cmdText & _CajaXConjunto.ToString & ", "
                    _cmdText = _cmdText & _IDMotivoCancelacion.ToString & ", "
                    _cmdText = _cmdText & "'" & _IDEstadoCalidad & "', "
                    _cmdText = _cmdText & _IDProcedencia.ToString & ", "
                    _cmdText = _cmdText & _IDEmbarque & ", "
                    _cmdText = _cmdText & _IDDetalleEmbarque.ToString & ", "
                    _cmdText = _cmdText & _CantidadImportada.ToString & ", "
                    _cmdText = _cmdText & _CantidadRequerida.ToString & ", "
                    _cmdText = _cmdText & _Cantidad.ToString & ", "
                    _cmdText = _cmdText & _Observacion & ", "
                    _cmdText = _cmdText & _Nota1 & ", "
                    _cmdText = _cmdText & _Nota2 & ")"
                    _TransaccionDB.cmd.CommandText = _cmdText
                    _TransaccionDB.cmd.ExecuteNonQuery()

                Next
                ' Commit comes only after all lines, so a document is imported completely or not
                ' at all.
                _TransaccionDB.commit()
                _registraDoctoSalidaImportacion = True

            Else

                ' Skipped documents are neither committed nor stamped 4. _Reproceso routes them to
                ' quarantine in the Finally block.
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... El Documento se encuentra dentro de un embarque y por lo tanto no podrá ser interfazado")
                _Reproceso = True

            End If

        Catch ex As Exception


            ' Rolls back the header and any lines written so far.
            _TransaccionDB.rollback()

            ' The log shows the header fields or the product, depending on the step that failed,
            ' followed by the exception message.
            If _Paso = "Encabezado" Then
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Compañia: " & _IDCompania & " TipoSalida: " & _IDTipoSalida & " Bodega: " & _IDBodega & " Origen: " & _IDOrigen & " Destino: " & _IDDestino)
            Else
                _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... Produto: " & _IDProducto)
            End If
            _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "...... " & ex.Message.ToString)
            ' False here makes the Finally block stamp the interface rows with 4, which queues
            ' them for the next reprocess.
            _registraDoctoSalidaImportacion = False
        Finally
            _TransaccionDB.Dispose()

            If Not (_Reproceso) Then
                ' The stamp runs on every path after the main transaction is disposed: success
                ' sets the interface rows to 2, failure to 4, and a skipped document goes to 9. It
                ' uses its own interface connection, so the rollback above does not undo it.
                _marcaDoctoSalidaImportacion(_IDDocumentoSalida, _registraDoctoSalidaImportacion)
            Else
                _cuarentenaDoctoSalidaImportacion(_IDDocumentoSalida)
            End If
        End Try

    End Function

    '|  Function:  _documentoSalidaImportacion
    '|  Purpose:   Integra la tabla de documento de salida, de acuerdo  a la configuración 
    '|  Date:      2014.Julio.17
    Private Sub _documentoSalidaImportacion()
        ' Runs one import pass. It starts a new log, resets failed documents for another attempt,
        ' then imports every state-1 header one at a time. Each document commits or fails on its
        ' own, so one failure does not stop the rest; results show only in the log and in the
        ' IDEstadoInterfaz stamps.
        Dim _DBSQL As New DBSql_Class("strConnInterfaz")

        _InicializaBitacora(TipoIntercambio.DocumentoSalidaImportacion)
        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "//Reprocesos anteriores//")
        ' The reprocess step must run before the selection, so the documents it sets back to 1 are
        ' imported in this same pass.
        _reprocesoDoctoSalidaImportacion()

        Dim _dtImportacion As DataTable

        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "Inicia la Interfaz")

        ' Headers are read once up front; stamps written while processing do not change this
        ' in-memory table.
        _dtImportacion = _DBSQL.SeleccionaDB("Select * From DocumentoSalidaImportacion Where IDEstadoInterfaz = 1", "documentoIngreso").Tables("documentoIngreso")

        For Each drDocumentoIngreso As DataRow In _dtImportacion.Rows
            _registraDoctoSalidaImportacion(drDocumentoIngreso)
        Next

        _RegistraBitacora(TipoIntercambio.DocumentoSalidaImportacion, "Termina la Interfaz")

    End Sub

    '|  Function:  _EliminaInterfazSalida
    '|  Purpose:   Descarta los documentos de salida de importación con error (estado 4)
    '|  Date:      2014.Julio.17
    Private Sub _EliminaInterfazSalida()
        ' Sets every header and detail import row in state 4 to 9, in one transaction on
        ' strConnInterfaz. This keeps those rows out of the retry done by
        ' _reprocesoDoctoSalidaImportacion. A failure rolls back both updates with no log entry.
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")

        Try
            _InicializaBitacora(TipoIntercambio.DocumentoSalidaImportacion)
            _TransaccionDB.cmd.CommandText = "Update DocumentoSalidaImportacion Set IDEstadoInterfaz = 9 Where IDEstadoInterfaz in (4)"
            _TransaccionDB.cmd.ExecuteNonQuery()
            _TransaccionDB.cmd.CommandText = "Update DetalleSalidaImportacion Set IDEstadoInterfaz = 9 Where IDEstadoInterfaz in (4)"
            _TransaccionDB.cmd.ExecuteNonQuery()

            _TransaccionDB.commit()
        Catch ex As Exception
            _TransaccionDB.rollback()
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Sub


    '|  Function:  _conversionUnidadDeMedida
    '|  Purpose:   Recupera los factores de conversión por producto para realizar la conversión
    '|  Date:      2014.Julio.17

    Private Function _conversionUnidadDeMedida(_IDProducto As String, _Cantidad As Double, Optional _ingreso As Boolean = True) As Double

        ' Converts a quantity with the product's unit factors. With _ingreso True the result is
        ' quantity * FactorSalidaAlmacen / FactorIngresoAlmacen; with False it is quantity *
        ' FactorIngresoAlmacen / FactorSalidaAlmacen. Example: factors 12 for ingreso and 1 for
        ' salida with 24 units give 24 * 1 / 12 = 2 for True and 24 * 12 / 1 = 288 for False. The
        ' result is 0 when the product is missing, has no unit or the unit configured as
        ' IngUnidadproductoNull, a factor is 0 or null, or the query fails.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        Dim _DBSQL As New DBSql_Class

        Dim _dsUnidades As DataSet
        Dim _dtUnidades As DataTable
        Dim _drUnidades As DataRow

        Dim _Result As Double

        Dim _Query As String
        Dim _FactorIngreso As Double
        Dim _FactorEgreso As Double
        ' The configured null unit is converted with CDbl, so a non-numeric setting throws before
        ' the query runs.
        Dim _IDUnidadNula As Double = CDbl(Persistencia_Class._LeerConfiguracion(_IDProyecto, "IngUnidadproductoNull"))

        ' The left join keeps the product row even when its unit has no factors row. That case
        ' then reads both factors as 0 and returns 0.
        _Query = " SELECT " & _
                 "	A.IDProducto, " & _
                 "	A.IDUnidadProducto, " & _
                 "	B.FactorIngresoAlmacen, " & _
                 "	B.FactorSalidaAlmacen " & _
                 " FROM dbo.Producto AS A " & _
                 " LEFT OUTER JOIN dbo.UnidadProducto AS B " & _
                 "	ON A.IDUnidadProducto = B.IDUnidadProducto " & _
                 " WHERE (A.IDProducto = '" & _IDProducto & "')"

        _dsUnidades = _DBSQL.SeleccionaDB(_Query, "Unidades")

        If Not _DBSQL.Err Then

            _dtUnidades = _dsUnidades.Tables("Unidades")

            ' When the query returns several rows, each overwrites _Result and the last one wins.
            For Each _drUnidades In _dtUnidades.Rows
                If Not _drUnidades.IsNull("IDUnidadProducto") Then
                    If Not (_drUnidades("IDUnidadProducto") = _IDUnidadNula) Then
                        _FactorIngreso = IIf(_drUnidades.IsNull("FactorIngresoAlmacen") = True, 0, _drUnidades("FactorIngresoAlmacen"))
                        _FactorEgreso = IIf(_drUnidades.IsNull("FactorSalidaAlmacen") = True, 0, _drUnidades("FactorSalidaAlmacen"))
                        ' Both factors must be positive, which also rules out a division by zero
                        ' in either direction.
                        If (_FactorIngreso > 0) And (_FactorEgreso > 0) Then
                            If _ingreso Then
                                _Result = _Cantidad * _FactorEgreso / _FactorIngreso
                            Else
                                _Result = _Cantidad * _FactorIngreso / _FactorEgreso
                            End If
                        Else
                            _Result = 0
                        End If
                    Else
                        _Result = 0
                    End If
                Else
                    _Result = 0
                End If
            Next

        Else
            _Result = 0
        End If

        Return _Result

    End Function


    '|  Function:  _registraDoctoEntradaExportacion
    '|  Purpose:   Registra el documento de ingreso en el lugar de extracción 
    '|  Date:      2014.Julio.17
    Private Function _registraDoctoEntradaExportacion(_dr As DataRow, _IDRecepcionTransporte As String, Optional _Cancelacion As Boolean = False) As Boolean

        ' Exports one DocumentoIngreso row into DocumentoIngresoExportacion and
        ' DetalleIngresoExportacion on strConnInterfaz. Configured receipt types are skipped,
        ' diverted to the internal-movement export, or relabelled as type 1. The rest replace any
        ' earlier state-1 export rows and insert the header plus one line per row of a query
        ' chosen by cancellation, company subproject and reception transport. When distribution is
        ' configured, each line also runs DatosDistribucionIngreso on the inherited
        ' _TransaccionDB, and an error there rolls both sides back.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        ' strProyecto feeds the project literal test on type 5, and InterfazConfig names the
        ' section holding the receipt-type lists.
        Dim _IDProyectoExp As String = ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)

        '= Cadena de conexión
        Dim _TransaccionInterfaz As New DBSQLTransaccion_Class("strConnInterfaz")
        ' _TransaccionDB is not declared in this method. It is the inherited field, obtained from
        ' TipoTransaccionDB for strConnInterfaz and handed to _Procesa or _Rollback at the end.
        _TransaccionDB = TipoTransaccionDB("strConnInterfaz")
        Dim _DBSQL As New DBSql_Class
        Dim _cmdText As String

        '= Detalle de ingresos
        Dim _dtDetallesIngreso As DataTable
        Dim _drDetallesIngreso As DataRow

        Dim _Query As String

        '= Tipo de Ingresos INTERNOS
        Dim _Flujo0 As String = "," & Persistencia_Class._LeerConfiguracion(_IDProyectoExp, "IngNoInterfaz") & ","      '-- OTROS - No incluir en la Interfaz
        ' IngNoInterfaz lists types to skip, IngToMovInv types exported as internal movements, and
        ' IngXToIng1 types written as type 1. Each list is wrapped in commas so that InStr matches
        ' whole ids only. Example: the list 3,17 becomes ,3,17, and type 17 finds ,17, while type
        ' 7 looks for ,7, and does not match.
        Dim _IngToInMov As String = "," & Persistencia_Class._LeerConfiguracion(_IDProyectoExp, "IngToMovInv") & ","
        Dim _IngToXtoI1 As String = "," & Persistencia_Class._LeerConfiguracion(_IDProyectoExp, "IngXToIng1") & ","

        '= Campos para el almacenamiento
        Dim _IDDocumentoIngreso
        Dim _IDTipoIngreso As String
        Dim _IDBodega
        Dim _IDCompania
        Dim _DocumentoReferencia
        Dim _DocumentoAlternativo
        Dim _IDOrigen
        Dim _IDDestino
        Dim _FechaDocumento
        Dim _FechaInicio
        Dim _FechaFin
        Dim _IDCondicionIngreso

        Dim _IDProducto
        Dim _IDEstadoCalidad
        Dim _IDDetalleIngreso
        Dim _LoteProveedor
        Dim _LoteFabricante
        Dim _Costo
        Dim _Observacion
        Dim _Nota1
        Dim _Nota2
        Dim _CantidadPedida
        Dim _CantidadPedidaUMB
        Dim _CantidadRecibida
        Dim _CantidadAuduana
        Dim _CantidadPedidaOri
        Dim _CantidadRecibidaOri
        Dim _FacturaOriginal
        Dim _NumeroPartidaOriginal
        Dim _FechaFactura

        Dim _IDEstadoInterfaz

        Dim _FechaCadInterfaz

        Dim _IDClaseMotivoAjuste As String
        Dim _IDMotivoAjuste As String

        Dim _Precio
        Dim _Importe

        ' _DatosDistribucion is created for every receipt. Its Err flag decides between commit and
        ' rollback after the loop, even when distribution is off.
        Dim _DatosDistribucion As New InterfazDocumentoIngresoExportacion_Class
        Dim _DistribucionIngreso As Boolean = False

        Try
            _IDDocumentoIngreso = _dr("IDDocumentoIngreso")
            _IDTipoIngreso = _dr("IDTipoIngreso")
            'Identifica Ingresos que no se interfazarán............
            If InStr(_Flujo0, "," & _IDTipoIngreso & ",") > 0 Then
                ' Skipped types leave at once with a False result. The Finally block still
                ' disposes the interface transaction, but the closing log line is not written.
                Exit Function
            Else
                ' Split keeps the empty items produced by the surrounding commas, and they match
                ' only an empty type id. A type found in IngToMovInv is exported as an internal
                ' movement, and the method returns True without writing a receipt header.
                Dim _Flujo2 As Object = Split(_IngToInMov, ",")
                For Each w As Object In _Flujo2
                    If w = _IDTipoIngreso Then
                        '============================================================================
                        ' Procesa	MovimientoInterno----------------------------------------------------
                        '============================================================================
                        _registraDocumentoIngresoMovimientoInternoExportacion(_IDDocumentoIngreso)
                        _registraDoctoEntradaExportacion = True
                        Exit Function
                    End If
                Next
                ' Listed types become type 1. The check in the header block below leaves this
                ' relabelling in place and restores the row's own type for every other receipt.
                If InStr(_IngToXtoI1, "," & _IDTipoIngreso & ",") > 0 Then
                    _IDTipoIngreso = 1
                End If

                ' From here on, the receipt is exported as a regular receipt, and the log marks
                ' its start.
                _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "... Inicia docto.: " & _IDDocumentoIngreso)

                'Limpia las interfaces anteriores (no integradas)......
                If Not _Cancelacion Then
                    ' Earlier state-1 export rows for the receipt are removed so this run replaces
                    ' them. With a reception transport, only that transport's lines are deleted,
                    ' while the header delete always covers the whole receipt. Comparing the
                    ' String to Nothing is also True for an empty string, so an empty transport id
                    ' counts as none. Cancellation runs skip both deletes.
                    If _IDRecepcionTransporte = Nothing Then
                        _TransaccionInterfaz.cmd.CommandText = "DELETE FROM DetalleIngresoExportacion " & _
                                                               " WHERE IDDocumentoIngreso = '" & _IDDocumentoIngreso & "'" & _
                                                               " AND IDEstadoInterfaz = 1"
                    Else
                        _TransaccionInterfaz.cmd.CommandText = "DELETE FROM DetalleIngresoExportacion " & _
                                                               " WHERE IDDocumentoIngreso = '" & _IDDocumentoIngreso & "'" & _
                                                               " AND IDRecepcionTransporte = '" & _IDRecepcionTransporte & "'" & _
                                                               " AND IDEstadoInterfaz = 1"
                    End If

                    _TransaccionInterfaz.cmd.ExecuteNonQuery()
                    _TransaccionInterfaz.cmd.CommandText = "Delete From DocumentoIngresoExportacion Where IDDocumentoIngreso = '" & _IDDocumentoIngreso & "' and IDEstadoInterfaz = 1"
                    _TransaccionInterfaz.cmd.ExecuteNonQuery()
                End If

                '= Almacena en la tabla principal.................
                _IDBodega = _dr("IDBodega")
                _IDCompania = _dr("IDCompania")
                '= Revisa si tiene documento de referencia -no nulo- . . . . 
                _DocumentoReferencia = IIf(_dr.IsNull("DocumentoReferencia") = True, "'" & _IDDocumentoIngreso.ToString & "'", "'" & _dr("DocumentoReferencia") & "'")
                _DocumentoAlternativo = IIf(_dr.IsNull("DocumentoAlternativo") = True, "NULL", "'" & _dr("DocumentoAlternativo") & "'")

                ' Types not in IngXToIng1 take the row's own value again; relabelled types keep 1.
                If InStr(_IngToXtoI1, "," & _dr("IDTipoIngreso") & ",") = 0 Then
                    _IDTipoIngreso = _dr("IDTipoIngreso")
                End If
                ' A null IDOrigen gives an empty string here, which the header then stores as ''.
                _IDOrigen = _dr("IDOrigen").ToString()
                _IDDestino = IIf(_dr.IsNull("IDDestino") = True, "Null", _dr("IDDestino"))

                ' For receipt type 5 under the project literal, the origin takes the destination's
                ' value and the destination becomes Null. The header does not include IDDestino,
                ' so only the swapped origin reaches the table.
                If _IDProyecto = "SERVICIAL" Then
                    If _IDTipoIngreso = 5 Then
                        _IDOrigen = _IDDestino
                        _IDDestino = "Null"
                    End If
                End If

                ' GetDate() is written as a SQL function call, so the header date is the server
                ' time of the export, not the receipt's own date.
                _FechaDocumento = "GetDate()"

                If _dr.IsNull("FechaInicio") = True Then
                    _FechaInicio = "Null"
                Else
                    _FechaInicio = FormateaFecha(_dr("FechaInicio"))
                End If
                If _dr.IsNull("FechaFin") = True Then
                    _FechaFin = "Null"
                Else
                    _FechaFin = FormateaFecha(_dr("FechaFin"))
                End If
                ' IDCondicionIngreso is concatenated unquoted and without a null check.
                _IDCondicionIngreso = _dr("IDCondicionIngreso")
                _Observacion = IIf(_dr.IsNull("Observacion") = True, "Null", "'" & _dr("Observacion") & "'")
                _Nota1 = IIf(_dr.IsNull("Nota1") = True, "Null", "'" & _dr("Nota1") & "'")
                _Nota2 = IIf(_dr.IsNull("Nota2") = True, "Null", "'" & _dr("Nota2") & "'")

                ' The adjustment class and reason are stored in String variables and become NULL
                ' when missing.
                _IDClaseMotivoAjuste = IIf(_dr.IsNull("IDClaseMotivoAjuste") = True, "NULL", _dr("IDClaseMotivoAjuste"))
                _IDMotivoAjuste = IIf(_dr.IsNull("IDMotivoAjuste") = True, "NULL", _dr("IDMotivoAjuste"))

                _IDEstadoInterfaz = 1

                '= Agrega el documento...
                _cmdText = "Insert Into DocumentoIngresoExportacion (IDDocumentoIngreso, IDBodega, IDCompania, DocumentoReferencia, DocumentoAlternativo,"
                _cmdText = _cmdText & " IDTipoIngreso, IDOrigen, FechaDocumento, FechaInicio, FechaFin,"
                _cmdText = _cmdText & " IDEstadoInterfaz, IDCondicionIngreso, Observacion, Nota1, Nota2, IDClaseMotivoAjuste, IDMotivoAjuste) Values("
                _cmdText = _cmdText & "'" & _IDDocumentoIngreso.ToString & "', "
                _cmdText = _cmdText & _IDBodega.ToString & ", "
                _cmdText = _cmdText & _IDCompania.ToString & ", "
                _cmdText = _cmdText & _DocumentoReferencia & ", "
                _cmdText = _cmdText & _DocumentoAlternativo & ", "
                _cmdText = _cmdText & _IDTipoIngreso.ToString & ", "
                _cmdText = _cmdText & "'" & _IDOrigen.ToString & "', "
                _cmdText = _cmdText & _FechaDocumento & ", "
                _cmdText = _cmdText & _FechaInicio & ", "
                _cmdText = _cmdText & _FechaFin & ", "
                _cmdText = _cmdText & _IDEstadoInterfaz.ToString & ", "
                _cmdText = _cmdText & _IDCondicionIngreso & ","

                ' A cancellation run replaces the header observation with the text CANCELADO.
                If _Cancelacion Then
                    _cmdText = _cmdText & "'CANCELADO',"
                Else
                    _cmdText = _cmdText & _Observacion & ","
                End If

                _cmdText = _cmdText & _Nota1 & ","
                _cmdText = _cmdText & _Nota2 & ","
                _cmdText = _cmdText & _IDClaseMotivoAjuste & ","
                _cmdText = _cmdText & _IDMotivoAjuste & ")"

                _TransaccionInterfaz.cmd.CommandText = _cmdText
                _TransaccionInterfaz.cmd.ExecuteNonQuery()

                '= Query principal. . . . . 
                '= A cambiar dependiendo del cliente. . . . . 
                If _Cancelacion Then
                    ' Cancellation takes every receipt line whose customs quantity, with null read
                    ' as 0, is below the ordered quantity. It forces CantidadAduana to 0 and the
                    ' observation to CANCELADO.
                    _Query = "SELECT A.IDDocumentoIngreso, A.IDDetalleIngreso, B.IDBodega, A.CantidadImportada,A.CantidadPedida, " & _
                             "A.CantidadRecibida,0 CantidadAduana, A.IDEstadoCalidad, A.NumeroPartidaOriginal, A.FacturaOriginal, " & _
                             "A.FechaFactura, A.IDCompania, A.IDProducto, A.LoteProveedor, A.LoteFabricante, A.Costo,'CANCELADO' Observacion, " & _
                             "A.Nota1, A.Nota2, NULL FechaCaducidad, A.Precio, A.Importe " & _
                             " FROM DetalleIngreso A, DocumentoIngreso B" & _
                             " WHERE A.IDDocumentoIngreso = B.IDDocumentoIngreso" & _
                             " AND A.IDDocumentoIngreso = '" & _IDDocumentoIngreso.ToString & "'" & _
                             " AND isnull(A.CantidadAduana,0) < A.CantidadPedida " & _
                             " ORDER BY A.IDDetalleIngreso "
                ElseIf ObtieneSubProyecto(_IDCompania) = "Nordelor" Then
                    ' For the subproject tested in this branch, lines come from type-2
                    ' transactions after a fixed cutoff timestamp. The left join to
                    ' DetalleIngresoExportacion in another database, together with HAVING
                    ' X.IDDocumentoIngreso IS NULL, keeps only rows not already exported with the
                    ' same values, so repeated runs add only new units. The timestamps are
                    ' compared as text in style 120, which sorts in date order.
                    _Query = "SELECT A.IDDocumentoIngreso, A.IDDetalleIngreso, A.IDBodega, A.IDCompania, A.IDProducto, " & _
                             " C.CantidadImportada,C.CantidadPedida, A.Cantidad CantidadRecibida, A.Cantidad CantidadAduana, A.IDEstadoCalidad, " & _
                             " C.NumeroPartidaOriginal, C.FacturaOriginal, CONVERT(nvarchar(30), A.FechaHora, 120) FechaFactura, " & _
                             " A.LoteProveedor, A.LoteFabricante, C.Costo, A.Observacion, C.nota1, A.Nota2, A.FechaCaducidad, X.IDDocumentoIngreso 'COMPARA', C.Precio, C.Importe " & _
                             " FROM DetalleIngreso C " & _
                             " LEFT JOIN TransConjunto A ON A.IDDocumentoIngreso = C.IDDocumentoIngreso AND A.IDDetalleIngreso = C.IDDetalleIngreso " & _
                             " LEFT JOIN NordelorInterfaz ..DetalleIngresoExportacion X ON  A.IDDocumentoIngreso = X.IDDocumentoIngreso AND A.IDDetalleIngreso = X.IDDetalleIngreso AND A.IDBodega = X.IDBodega" & _
                             " AND A.IDCompania = X.IDCompania  AND A.IDProducto = X.IDProducto AND C.CantidadImportada = X.CantidadImportada AND C.CantidadPedida = X.CantidadPedida AND A.Cantidad = X.CantidadRecibida " & _
                             " AND A.Cantidad = X.CantidadAduana AND A.IDEstadoCalidad = X.IDEstadoCalidad AND ISNULL(C.NumeroPartidaOriginal, 0) = ISNULL( X.NumeroPartidaOriginal, 0) " & _
                             " AND ISNULL(A.FechaHora, '') = ISNULL(X.FechaFactura, '') AND ISNULL(A.LoteProveedor, '') = ISNULL(X.LoteProveedor, '') AND ISNULL(A.LoteFabricante, '') = ISNULL(X.LoteFabricante, '')" & _
                             " AND ISNULL(A.FechaCaducidad, '') = ISNULL(X.FechaCaducidad, '')" & _
                             "  WHERE A.IDDocumentoIngreso = '" & _IDDocumentoIngreso.ToString & "' and A.IDTipoTransaccion = 2 AND CONVERT(nvarchar(30), A.FechaHora, 120) > CONVERT(nvarchar(30), '2014-08-27 00:00:00', 120) " & _
                             " GROUP BY A.IDDocumentoIngreso, A.IDDetalleIngreso, A.IDBodega, A.IDCompania, A.IDProducto, " & _
                             " C.CantidadImportada,C.CantidadPedida, A.Cantidad, A.Cantidad, A.IDEstadoCalidad, " & _
                             " C.NumeroPartidaOriginal, C.FacturaOriginal, A.FechaHora, " & _
                             " A.LoteProveedor, A.LoteFabricante, C.Costo, A.Observacion, C.nota1, A.Nota2, A.FechaCaducidad, X.IDDocumentoIngreso, C.Precio, C.Importe " & _
                             " HAVING X.IDDocumentoIngreso IS NULL " & _
                             " ORDER BY A.IDDetalleIngreso, A.IDEstadoCalidad  "
                ElseIf _IDRecepcionTransporte = Nothing Or ObtieneSubProyecto(_IDCompania) = "SolmeFen" Then  '-- Ventas --
                    ' Without a reception transport, or for the other subproject named in the
                    ' condition, each receipt line is paired with its DetalleIngresoRecibido rows.
                    ' This gives one export line per line and quality state received.
                    _Query = "SELECT A.IDDocumentoIngreso, A.IDDetalleIngreso, B.IDBodega, A.CantidadImportada,A.CantidadPedida, " & _
                             "B.CantidadRecibida, B.CantidadAduana, B.IDEstadoCalidad, A.NumeroPartidaOriginal, A.FacturaOriginal, " & _
                             "A.FechaFactura, A.IDCompania, A.IDProducto, A.LoteProveedor, A.LoteFabricante, A.Costo, A.Observacion, " & _
                             "A.Nota1, A.Nota2, NULL FechaCaducidad, A.Precio, A.Importe " & _
                             " FROM DetalleIngreso A, DetalleIngresoRecibido B" & _
                             " WHERE A.IDDocumentoIngreso = B.IDDocumentoIngreso" & _
                             " AND A.IDDetalleIngreso = B.IDDetalleIngreso" & _
                             " AND A.IDDocumentoIngreso = '" & _IDDocumentoIngreso.ToString & "'" & _
                             " ORDER BY A.IDDetalleIngreso, B.IDEstadoCalidad "
                Else
                    ' Otherwise only the given reception transport's quantities are used, taken
                    ' from RecepcionDetIngreso and its history table combined with Union All.
                    _Query = "SELECT A.IDDocumentoIngreso, A.IDDetalleIngreso, B.IDBodega, A.CantidadImportada, A.CantidadPedida, " & _
                             "C.CantidadRecibida, C.CantidadAduana, B.IDEstadoCalidad, A.NumeroPartidaOriginal, A.FacturaOriginal, " & _
                             "A.FechaFactura, A.IDCompania, A.IDProducto, A.LoteProveedor, A.LoteFabricante, A.Costo, A.Observacion, " & _
                             "A.Nota1, A.Nota2, NULL FechaCaducidad, A.Precio, A.Importe " & _
                             " FROM DetalleIngreso A inner join  DetalleIngresoRecibido B on A.IDDocumentoIngreso = B.IDDocumentoIngreso AND A.IDDetalleIngreso = B.IDDetalleIngreso " & _
                             "inner join (Select * from RecepcionDetIngreso union all select * from HistRecepcionDetIngreso) C on  A.IDDocumentoIngreso = C.IDDocumentoIngreso " & _
                             "AND A.IDDetalleIngreso = C.IDDetalleIngreso " & _
                             "WHERE C.IDDocumentoIngreso = '" & _IDDocumentoIngreso.ToString & "' " & _
                             "AND C.IDRecepcionTransporte = '" & _IDRecepcionTransporte.ToString & "' " & _
                             "ORDER BY A.IDDetalleIngreso, B.IDEstadoCalidad "
                End If
                ' The line query runs through _DBSQL on the default connection, separate from both
                ' transactions.
                _dtDetallesIngreso = _DBSQL.SeleccionaDB(_Query, "detalleIngreso").Tables("detalleIngreso")


                ' Whether to distribute is decided once per receipt from the company, the
                ' warehouse and the possibly relabelled type.
                _DistribucionIngreso = HayDistribucionIngreso(_IDCompania, _IDBodega, _IDTipoIngreso)
                For Each _drDetallesIngreso In _dtDetallesIngreso.Rows
                    '= Agrega el detalle.........
                    _cmdText = "Insert Into DetalleIngresoExportacion (IDDocumentoIngreso, IDDetalleIngreso, IDEstadoCalidad, IDBodega, " & _
                               "NumeroPartidaOriginal, FechaFactura, IDCompania, IDProducto, CantidadImportada, CantidadPedida, CantidadRecibida, " & _
                               "CantidadAduana, CantidadPedidaOri, CantidadRecibidaOri, LoteProveedor, LoteFabricante, Costo, Precio, Importe, Observacion, Nota1, Nota2, " & _
                               "IDEstadoInterfaz, FacturaOriginal, FechaCaducidad, IDRecepcionTransporte) Values("

                    ' _IDDocumentoIngreso, _IDBodega and _IDCompania are overwritten for each
                    ' line, and the closing log line prints the last value read.
                    _IDDocumentoIngreso = _drDetallesIngreso("IDDocumentoIngreso")
                    _IDDetalleIngreso = _drDetallesIngreso("IDDetalleIngreso")
                    _IDBodega = _drDetallesIngreso("IDBodega")

                    If _drDetallesIngreso.IsNull("IDEstadoCalidad") = True Then
                        _IDEstadoCalidad = "NULL"
                    Else
                        _IDEstadoCalidad = UCase(_drDetallesIngreso("IDEstadoCalidad"))
                    End If

                    ' A missing partida number is exported as 0.
                    _NumeroPartidaOriginal = IIf(_drDetallesIngreso.IsNull("NumeroPartidaOriginal") = True, 0, _drDetallesIngreso("NumeroPartidaOriginal"))

                    If _drDetallesIngreso.IsNull("FechaFactura") = True Then
                        _FechaFactura = "Null"
                    Else
                        _FechaFactura = FormateaFecha(_drDetallesIngreso("FechaFactura"))
                    End If

                    If _drDetallesIngreso.IsNull("FechaCaducidad") = True Then
                        _FechaCadInterfaz = "Null"
                    Else
                        _FechaCadInterfaz = FormateaFecha(_drDetallesIngreso("FechaCaducidad"))
                    End If

                    _IDCompania = _drDetallesIngreso("IDCompania")
                    _IDProducto = _drDetallesIngreso("IDProducto")
                    ' Despite the variable names, each quantity lands in the column of the same
                    ' name: _CantidadPedida carries CantidadImportada (0 when null) and
                    ' _CantidadPedidaUMB carries CantidadPedida.
                    _CantidadPedida = IIf(_drDetallesIngreso.IsNull("CantidadImportada") = True, "0", _drDetallesIngreso("CantidadImportada"))
                    _CantidadPedidaUMB = _drDetallesIngreso("CantidadPedida")
                    _CantidadRecibida = IIf(_drDetallesIngreso.IsNull("CantidadRecibida") = True, "0", _drDetallesIngreso("CantidadRecibida"))
                    _CantidadAuduana = _drDetallesIngreso("CantidadAduana")
                    ' The Ori columns hold the line quantities converted in the False direction.
                    ' Example: CantidadPedida 24 with factors 12 for ingreso and 1 for salida
                    ' gives 288; a product without usable factors gives 0.
                    _CantidadPedidaOri = _conversionUnidadDeMedida(_IDProducto, _drDetallesIngreso("CantidadPedida"), False)
                    If _drDetallesIngreso.IsNull("CantidadRecibida") = True Then
                        _CantidadRecibidaOri = "0"
                    Else
                        _CantidadRecibidaOri = _conversionUnidadDeMedida(_IDProducto, _drDetallesIngreso("CantidadRecibida"), False)
                    End If
                    _LoteProveedor = _drDetallesIngreso("LoteProveedor")
                    _LoteFabricante = _drDetallesIngreso("LoteFabricante")
                    ' Money values stay unquoted numbers, or NULL.
                    _Costo = IIf(_drDetallesIngreso.IsNull("Costo") = True, "NULL", _drDetallesIngreso("Costo"))
                    _Precio = IIf(_drDetallesIngreso.IsNull("Precio") = True, "NULL", _drDetallesIngreso("Precio"))
                    _Importe = IIf(_drDetallesIngreso.IsNull("Importe") = True, "NULL", _drDetallesIngreso("Importe"))
                    ' FacturaOriginal and the notes are quoted here and become Null when missing.
                    _FacturaOriginal = IIf(_drDetallesIngreso.IsNull("FacturaOriginal") = True, "Null", "'" & _drDetallesIngreso("FacturaOriginal") & "'")
                    _Observacion = IIf(_drDetallesIngreso.IsNull("Observacion") = True, "Null", "'" & _drDetallesIngreso("Observacion") & "'")
                    _Nota1 = IIf(_drDetallesIngreso.IsNull("Nota1") = True, "Null", "'" & _drDetallesIngreso("Nota1") & "'")
                    _Nota2 = IIf(_drDetallesIngreso.IsNull("Nota2") = True, "Null", "'" & _drDetallesIngreso("Nota2") & "'")

                    _IDEstadoInterfaz = 1

                    _cmdText = _cmdText & "'" & _IDDocumentoIngreso & "', "
                    _cmdText = _cmdText & _IDDetalleIngreso & ", "
                    _cmdText = _cmdText & "'" & _IDEstadoCalidad & "', "
                    _cmdText = _cmdText & _IDBodega & ", "
                    _cmdText = _cmdText & _NumeroPartidaOriginal & ", "
                    _cmdText = _cmdText & _FechaFactura & ", "
                    _cmdText = _cmdText & _IDCompania & ", "
                    _cmdText = _cmdText & "'" & _IDProducto & "', "
                    _cmdText = _cmdText & _CantidadPedida & ","
                    _cmdText = _cmdText & _CantidadPedidaUMB & ", "
                    _cmdText = _cmdText & _CantidadRecibida & ", "
                    _cmdText = _cmdText & _CantidadAuduana & ", "
                    _cmdText = _cmdText & _CantidadPedidaOri & ", "
                    _cmdText = _cmdText & _CantidadRecibidaOri & ", "
                    _cmdText = _cmdText & "'" & _LoteProveedor & "', "
                    _cmdText = _cmdText & "'" & _LoteFabricante & "', "
                    _cmdText = _cmdText & _Costo & ", "
                    _cmdText = _cmdText & _Precio & ", "
                    _cmdText = _cmdText & _Importe & ", "
                    _cmdText = _cmdText & _Observacion & ", "
                    _cmdText = _cmdText & _Nota1 & ", "
                    _cmdText = _cmdText & _Nota2 & ", "
                    _cmdText = _cmdText & _IDEstadoInterfaz & ","
                    _cmdText = _cmdText & _FacturaOriginal & ","
                    _cmdText = _cmdText & _FechaCadInterfaz & ","
                    ' The reception transport is written only when one was given; otherwise the
                    ' column is Null.
                    _cmdText = _cmdText & IIf(_IDRecepcionTransporte = Nothing, "Null", "'" & _IDRecepcionTransporte & "'") & ")"

                    _TransaccionInterfaz.cmd.CommandText = _cmdText
                    _TransaccionInterfaz.cmd.ExecuteNonQuery()

                    ' Distribution uses the inherited _TransaccionDB command, so its writes belong
                    ' to the main-side transaction that _Procesa or _Rollback finishes after the
                    ' loop. The first error stops the loop.
                    If _DistribucionIngreso Then
                        _DatosDistribucion.Comando = _TransaccionDB.cmd
                        _DatosDistribucion.DatosDistribucionIngreso(_IDDocumentoIngreso, _IDDetalleIngreso)
                        If _DatosDistribucion.Err Then
                            Exit For
                        End If
                    End If

                Next

                ' Both sides finish together. Either the interface transaction commits and
                ' _Procesa completes the main one, or both are rolled back and the distribution
                ' error is logged.
                If Not _DatosDistribucion.Err Then
                    _TransaccionInterfaz.commit()
                    _Procesa(_TransaccionDB)
                Else
                    _TransaccionInterfaz.rollback()
                    _Rollback(_TransaccionDB)
                    _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & _DatosDistribucion.ErrorStr)
                End If

            End If

        Catch ex As Exception
            ' An exception rolls back the interface writes and logs the message.
            _TransaccionInterfaz.rollback()
            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "...... " & ex.Message.ToString)
        Finally
            _TransaccionDB = Nothing
            _DatosDistribucion = Nothing
            _TransaccionInterfaz.Dispose()
        End Try
        ' This closing line runs after the Try on every path except the early exits above.
        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "... Termina docto.: " & _IDDocumentoIngreso)
    End Function

    ''' <summary>
    ''' Reads the receipt configuration for the company, warehouse and type through
    ''' ConfiguracionIngreso_Class.SeleccionaProceso. It returns True only when DistribucionIngreso
    ''' is the text SI. On a lookup error it copies Err and ErrorStr into the inherited fields, logs
    ''' the message and returns False, so distribution is skipped.
    ''' </summary>
    Private Function HayDistribucionIngreso(_IDCompania As Long, _IDBodega As Long, _IDTipoIngreso As String) As Boolean

        Dim _ConfiguracionIngreso As New ConfiguracionIngreso_Class

        _ConfiguracionIngreso.IDBodega = _IDBodega
        _ConfiguracionIngreso.IDCompania = _IDCompania
        _ConfiguracionIngreso.IDTipoIngreso = _IDTipoIngreso

        _ConfiguracionIngreso.SeleccionaProceso()

        If Not _ConfiguracionIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
            If _ConfiguracionIngreso.DistribucionIngreso = "SI" Then
                HayDistribucionIngreso = True
            Else
                HayDistribucionIngreso = False
            End If
        Else
            _Err = _ConfiguracionIngreso.Err
            _ErrorStr = _ConfiguracionIngreso.ErrorStr
            _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, _ErrorStr)
        End If

        _ConfiguracionIngreso = Nothing

    End Function

    '|  Sub:      _documentoEntradaExportacion
    '|  Purpose:  Registra el documento de ingreso en el lugar de extracción
    '|  Date:     2014.Julio.17
    Private Sub _documentoEntradaExportacion(_IDDocumentoIngreso As String, _IDRecepcionTransporte As String, Optional _Cancelacion As Boolean = False)

        ' Starts a fresh log for receipt exports and runs _registraDoctoEntradaExportacion on each
        ' DocumentoIngreso row with the given id. An unknown id writes only the two log lines. The
        ' Boolean results are discarded.
        Dim _DBSQL As New DBSql_Class

        _InicializaBitacora(TipoIntercambio.DocumentoIngresoExportacion)
        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "Inicia la Interfaz")

        Dim _dtDocumentosIngresos As DataTable = _DBSQL.SeleccionaDB("Select * From DocumentoIngreso Where IDDocumentoIngreso = '" & _IDDocumentoIngreso & "'", "documentoIngreso").Tables("documentoIngreso")

        For Each drDocumentoIngreso As DataRow In _dtDocumentosIngresos.Rows
            _registraDoctoEntradaExportacion(drDocumentoIngreso, _IDRecepcionTransporte, _Cancelacion)
        Next


        _RegistraBitacora(TipoIntercambio.DocumentoIngresoExportacion, "Termina la Interfaz")

    End Sub

    ''' <summary>
    ''' Exports a receipt's type-21 transactions as internal movements into
    ''' MovimientoInternoExportacion. The receipt id serves as the movement document id, and the
    ''' query supplies the fixed values 6 for IDMotivoAjuste and 9 for IDTipoTransaccion. Rows come
    ''' from TransConjunto and HistTransConjunto joined with Union, which drops exact duplicates
    ''' across the two tables. All inserts share one interface transaction; any error rolls back and
    ''' returns False without a log entry.
    ''' </summary>
    Private Function _registraDocumentoIngresoMovimientoInternoExportacion(_DocumentoIngresoID As String) As Boolean

        Dim _IDDocumentoMovimientoInterno
        Dim _IDBodega
        Dim _IDCompania
        Dim _IDProducto
        Dim _FechaHora
        Dim _IDTipoTransaccion
        Dim _IDMotivoAjuste
        Dim _Cantidad
        Dim _IDEstadoCalidad
        Dim _IDEstadoInterfaz
        Dim _LoteProveedor As String
        Dim _LoteFabricante As String

        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        Dim _DBSQL As New DBSql_Class

        '= Detalle 
        Dim _dtDocumentoMovimientoInterno As DataTable
        Dim _drDocumentoMovimientoInterno As DataRow

        Dim _cmdText As String
        Dim _Query As String

        Try

            _Query = "Select " & _
                     "   IDDocumentoMovimientoInterno, IDBodega, IDCompania, 6 as IDMotivoAjuste, " & _
                     "   IDProducto, FechaHora, 9 as IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante " & _
                     "From  " & _
                     " (Select IDBodega, IDCompania, IDProducto, FechaHora, IDDocumentoMovimientoInterno, IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante From HistTransConjunto " & _
                     "Where IDTipoTransaccion = 21 and " & _
                     "IDDocumentoIngreso = '" & _DocumentoIngresoID & "' " & _
                     "Union " & _
                     "   Select IDBodega, IDCompania, IDProducto, FechaHora, IDDocumentoMovimientoInterno, IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante From TransConjunto " & _
                     "Where IDTipoTransaccion = 21 and " & _
                     "IDDocumentoIngreso = '" & _DocumentoIngresoID & "') as A "

            _dtDocumentoMovimientoInterno = _DBSQL.SeleccionaDB(_Query, "documentoMovimientoInterno").Tables("documentoMovimientoInterno")

            For Each _drDocumentoMovimientoInterno In _dtDocumentoMovimientoInterno.Rows

                'Consulta el detalle del conjunto ......... (Facturas, lotes y detalles de ingreso)
                _IDDocumentoMovimientoInterno = "'" & _DocumentoIngresoID & "'"
                _IDBodega = _drDocumentoMovimientoInterno("IDBodega")
                _IDCompania = _drDocumentoMovimientoInterno("IDCompania")
                _IDProducto = "'" & _drDocumentoMovimientoInterno("IDProducto") & "'"
                _FechaHora = FormateaFecha(_drDocumentoMovimientoInterno("FechaHora"))
                ' Both columns come from constants in the query, so their null branches are never
                ' taken.
                _IDTipoTransaccion = IIf(_drDocumentoMovimientoInterno.IsNull("IDTipoTransaccion") = True, "Null", _drDocumentoMovimientoInterno("IDTipoTransaccion"))
                _IDMotivoAjuste = IIf(_drDocumentoMovimientoInterno.IsNull("IDMotivoAjuste") = True, "Null", _drDocumentoMovimientoInterno("IDMotivoAjuste"))
                _Cantidad = _drDocumentoMovimientoInterno("Cantidad")
                _IDEstadoCalidad = "'" & _drDocumentoMovimientoInterno("IDEstadoCalidad") & "'"
                _IDEstadoInterfaz = "1"
                _LoteProveedor = IIf(_drDocumentoMovimientoInterno.IsNull("LoteProveedor") = True, "NULL", "'" & _drDocumentoMovimientoInterno("LoteProveedor") & "'")
                _LoteFabricante = IIf(_drDocumentoMovimientoInterno.IsNull("LoteFabricante") = True, "NULL", "'" & _drDocumentoMovimientoInterno("LoteFabricante") & "'")

                _cmdText = "Insert Into MovimientoInternoExportacion (IDDocumentoMovimientoInterno, IDBodega, IDCompania, IDProducto, FechaHora, IDTipoTransaccion, IDMotivoAjuste, Cantidad, IDEstadoCalidad, IDEstadoInterfaz, LoteProveedor, LoteFabricante) Values ("
                _cmdText = _cmdText & _IDDocumentoMovimientoInterno & ", "
                _cmdText = _cmdText & _IDBodega & ", "
                _cmdText = _cmdText & _IDCompania & ", "
                _cmdText = _cmdText & _IDProducto & ", "
                _cmdText = _cmdText & _FechaHora & ", "
                _cmdText = _cmdText & _IDTipoTransaccion & ", "
                _cmdText = _cmdText & _IDMotivoAjuste & ", "
                _cmdText = _cmdText & _Cantidad & ", "
                _cmdText = _cmdText & _IDEstadoCalidad & ", "
                _cmdText = _cmdText & _IDEstadoInterfaz & ","
                _cmdText = _cmdText & _LoteProveedor & ","
                _cmdText = _cmdText & _LoteFabricante & ")"

                _TransaccionDB.cmd.CommandText = _cmdText
                ' Each row is inserted on the shared transaction and committed only after the
                ' loop.
                _TransaccionDB.cmd.ExecuteNonQuery()

            Next

            _TransaccionDB.commit()
            _registraDocumentoIngresoMovimientoInternoExportacion = True

        Catch ex As Exception
            _TransaccionDB.rollback()
            _registraDocumentoIngresoMovimientoInternoExportacion = False
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Function


    '|  Function: _registraDocumentoMovimientoInternoExportacion
    '|  Purpose:  Bitácora de movimientos internos que almacena la tabla de inventarios
    '|  Date:     2014.Julio.17

    Private Function _registraDocumentoMovimientoInternoExportacion(_DocumentoInternoID As String) As Boolean

        '= Las variables
        Dim _IDDocumentoMovimientoInterno
        ' Exports every transaction of one internal movement document into
        ' MovimientoInternoExportacion. It joins the DocumentoMovimientoInterno header, which
        ' supplies warehouse, company and adjustment reason, with the transaction rows from
        ' TransConjunto and HistTransConjunto. Each row is written with IDDetalleMovimientoInterno
        ' 1, IDEstadoInterfaz 1 and the server time inside one interface transaction. Any error
        ' rolls everything back and returns False.
        Dim _IDBodega
        Dim _IDCompania           '= Compañía
        Dim _IDProducto
        Dim _FechaHora            '= Fecha de la Actualización
        Dim _IDTipoTransaccion
        Dim _IDMotivoAjuste
        Dim _Cantidad
        Dim _IDEstadoCalidad
        Dim _IDEstadoInterfaz
        Dim _LoteProveedor As String
        Dim _LoteFabricante As String
        Dim _FechaCaducidad

        '= Transacciones de Bases de datos
        Dim _TransaccionDB As New DBSQLTransaccion_Class("strConnInterfaz")
        Dim _DBSQL As New DBSql_Class

        '= Detalle 
        Dim _dtDocumentoMovimientoInterno As DataTable
        Dim _drDocumentoMovimientoInterno As DataRow

        Dim _cmdText As String

        '= Query principal. . . . . 
        '= A cambiar dependiendo del cliente. . . . . 
        Dim _Query As String

        Try

            _Query = "Select " & _
                     "   A.IDDocumentoMovimientoInterno, A.IDBodega, A.IDCompania, A.IDMotivoAjuste, " & _
                     "   B.IDProducto, B.FechaHora, IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante, B.FechaCaducidad " & _
                     "From " & _
                     "   DocumentoMovimientoInterno A, " & _
                     "  (Select IDProducto, FechaHora, IDDocumentoMovimientoInterno, IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante, FechaCaducidad From HistTransConjunto " & _
                     "Where IDDocumentoMovimientoInterno = '" & _DocumentoInternoID & "' " & _
                     "Union " & _
                     "   Select IDProducto, FechaHora, IDDocumentoMovimientoInterno, IDTipoTransaccion, Cantidad, IDEstadoCalidad, LoteProveedor, LoteFabricante, FechaCaducidad From TransConjunto " & _
                     "Where IDDocumentoMovimientoInterno = '" & _DocumentoInternoID & "') B " & _
                     "Where " & _
                     "   A.IDDocumentoMovimientoInterno = B.IDDocumentoMovimientoInterno and " & _
                     "   A.IDDocumentoMovimientoInterno = '" & _DocumentoInternoID & "'"

            ' The query runs on the default connection, and only the inserts use the interface
            ' transaction.
            _dtDocumentoMovimientoInterno = _DBSQL.SeleccionaDB(_Query, "documentoMovimientoInterno").Tables("documentoMovimientoInterno")

            For Each _drDocumentoMovimientoInterno In _dtDocumentoMovimientoInterno.Rows

                '= Consulta el detalle del conjunto ......... (Facturas, lotes y detalles de ingreso)
                _IDDocumentoMovimientoInterno = "'" & _drDocumentoMovimientoInterno("IDDocumentoMovimientoInterno") & "'"
                _IDBodega = _drDocumentoMovimientoInterno("IDBodega")
                _IDCompania = _drDocumentoMovimientoInterno("IDCompania")
                _IDProducto = "'" & _drDocumentoMovimientoInterno("IDProducto") & "'"
                _FechaHora = FormateaFecha(_drDocumentoMovimientoInterno("FechaHora"))
                _IDTipoTransaccion = IIf(_drDocumentoMovimientoInterno.IsNull("IDTipoTransaccion") = True, "Null", _drDocumentoMovimientoInterno("IDTipoTransaccion"))
                _IDMotivoAjuste = IIf(_drDocumentoMovimientoInterno.IsNull("IDMotivoAjuste") = True, "Null", _drDocumentoMovimientoInterno("IDMotivoAjuste"))
                _Cantidad = _drDocumentoMovimientoInterno("Cantidad")
                _IDEstadoCalidad = "'" & _drDocumentoMovimientoInterno("IDEstadoCalidad") & "'"
                _IDEstadoInterfaz = "1"
                ' Missing lots and expiry dates are held as Nothing and turned into NULL when the
                ' text is built. A present value is already quoted, so it never compares equal to
                ' Nothing.
                _LoteProveedor = IIf(_drDocumentoMovimientoInterno.IsNull("LoteProveedor") = True, Nothing, "'" & _drDocumentoMovimientoInterno("LoteProveedor") & "'")
                _LoteFabricante = IIf(_drDocumentoMovimientoInterno.IsNull("LoteFabricante") = True, Nothing, "'" & _drDocumentoMovimientoInterno("LoteFabricante") & "'")
                _FechaCaducidad = IIf(_drDocumentoMovimientoInterno.IsNull("FechaCaducidad") = True, Nothing, FormateaFecha(_drDocumentoMovimientoInterno("FechaCaducidad")))

                _cmdText = "Insert Into MovimientoInternoExportacion (IDDocumentoMovimientoInterno, IDDetalleMovimientoInterno, IDBodega, IDCompania, IDProducto, FechaHora, IDTipoTransaccion, IDMotivoAjuste, Cantidad, IDEstadoCalidad, IDEstadoInterfaz, DateTime, LoteProveedor, LoteFabricante, FechaCaducidad) Values ("
                ' IDDetalleMovimientoInterno is the constant 1 for every row, so rows of one
                ' document differ only in the other columns.
                _cmdText = _cmdText & _IDDocumentoMovimientoInterno & ", 1,"
                _cmdText = _cmdText & _IDBodega & ", "
                _cmdText = _cmdText & _IDCompania & ", "
                _cmdText = _cmdText & _IDProducto & ", "
                _cmdText = _cmdText & _FechaHora & ", "
                _cmdText = _cmdText & _IDTipoTransaccion & ", "
                _cmdText = _cmdText & _IDMotivoAjuste & ", "
                _cmdText = _cmdText & _Cantidad & ", "
                _cmdText = _cmdText & _IDEstadoCalidad & ", "
                _cmdText = _cmdText & _IDEstadoInterfaz & ", "
                _cmdText = _cmdText & "GETDATE(), "
                _cmdText = _cmdText & IIf(_LoteProveedor = Nothing, "NULL", _LoteProveedor) & ", "
                _cmdText = _cmdText & IIf(_LoteFabricante = Nothing, "NULL", _LoteFabricante) & ", "
                _cmdText = _cmdText & IIf(_FechaCaducidad = Nothing, "NULL", _FechaCaducidad) & ") "

                _TransaccionDB.cmd.CommandText = _cmdText
                _TransaccionDB.cmd.ExecuteNonQuery()

            Next

            ' All rows commit together, so a partial export of a movement is never committed.
            _TransaccionDB.commit()
            _registraDocumentoMovimientoInternoExportacion = True

        Catch ex As Exception
            _TransaccionDB.rollback()
            _registraDocumentoMovimientoInternoExportacion = False
        Finally
            _TransaccionDB.Dispose()
        End Try

    End Function

    '|  Sub:      _movimientoInternoExportacion
    '|  Purpose:  Registra el movimiento interno en el lugar de extracción
    '|  Date:     2014.Julio.17
    Private Sub _movimientoInternoExportacion(_DocumentoInternoID As String)

        ' Wraps the internal-movement export with start and end log lines. The Boolean result is
        ' discarded, and the export itself writes no log, so a failure is not recorded here.
        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "Inicia la Interfaz; Docto.: " & _DocumentoInternoID)
        _registraDocumentoMovimientoInternoExportacion(_DocumentoInternoID)
        _RegistraBitacora(TipoIntercambio.MovimientoInternoExportacion, "Termina la Interfaz")

    End Sub


    '|  Sub:      _IniciaInventarioCiclicoImportacion
    '|  Purpose:  Inventario Ciclico de importación
    '|  Date:     2014.Julio.17

    Private Sub _IniciaInventarioCiclicoImportacion()

        ' Each _Inicia* routine creates its helper class, runs the helper's start method, and
        ' copies the helper's Err and ErrorStr into the inherited fields, clearing ErrorStr on
        ' success. Callers read those fields afterwards.
        Dim _InventarioCiclico As New InterfazInventarioCiclicoImportacion_Class

        _InventarioCiclico.IniciaInterfazInventarioCiclicoImportacion()

        If (Not _InventarioCiclico.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _InventarioCiclico.Err
            _ErrorStr = _InventarioCiclico.ErrorStr
        End If

        _InventarioCiclico = Nothing

    End Sub

    '|  Sub:      _IniciaPasilloSurtidoImportacion
    '|  Purpose:  Pasillo de surtido de importación
    '|  Date:     2014.Julio.17

    Private Sub _IniciaPasilloSurtidoImportacion()

        ' The pick-aisle start follows the same pattern; only the helper class and the method
        ' differ.
        Dim _PasilloSurtido As New InterfazPasilloSurtidoImportacion_Class

        _PasilloSurtido.IniciaInterfazPasilloSurtidoImportacion()

        If (Not _PasilloSurtido.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _PasilloSurtido.Err
            _ErrorStr = _PasilloSurtido.ErrorStr
        End If

        _PasilloSurtido = Nothing

    End Sub

    '|  Sub:      _IniciaInventarioBodegaExportacion
    '|  Purpose:  Verificación de inventario de la bodega real contra la lógica - Reportes bodega de cuarentena por daño
    '|  Date:     2014.Julio.17

    Private Sub _IniciaInventarioBodegaExportacion()

        Dim _InventarioBodega As New InterfazInventarioBodegaExportacion_Class

        _InventarioBodega.IniciaInterfazInventarioBodegaExportacion()

        If (Not _InventarioBodega.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _InventarioBodega.Err
            _ErrorStr = _InventarioBodega.ErrorStr
        End If

        _InventarioBodega = Nothing

    End Sub

    '|  Sub:      _IniciaDestinoImportacion
    '|  Purpose:  Inserta y/o actualiza un destino de importación
    '|  Date:     2014.Julio.17

    Private Sub _IniciaDestinoImportacion()

        Dim _CatalogoDestino As New InterfazDestinoImportacion_Class

        _CatalogoDestino.IniciaInterfazDestinoImportacion()

        If (Not _CatalogoDestino.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoDestino.Err
            _ErrorStr = _CatalogoDestino.ErrorStr
        End If

        _CatalogoDestino = Nothing

    End Sub


    '|  Sub:      _IniciaOrigenImportacion
    '|  Purpose:  Inserta y/o actualiza un origen de importación
    '|  Date:     2014.Julio.17

    Private Sub _IniciaOrigenImportacion()

        Dim _CatalogoOrigen As New InterfazOrigenImportacion_Class

        _CatalogoOrigen.IniciaInterfazOrigenImportacion()

        If (Not _CatalogoOrigen.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoOrigen.Err
            _ErrorStr = _CatalogoOrigen.ErrorStr
        End If

        _CatalogoOrigen = Nothing

    End Sub

    '|  Sub:      _IniciaProductoImportacion
    '|  Purpose:  Inserta y/o actualiza un producto de importación
    '|  Date:     2014.Julio.17

    Private Sub _IniciaProductoImportacion()

        Dim _CatalogoProducto As New InterfazProductoImportacion_Class

        _CatalogoProducto.IniciaInterfazProductoImportacion()

        If (Not _CatalogoProducto.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoProducto.Err
            _ErrorStr = _CatalogoProducto.ErrorStr
        End If

        _CatalogoProducto = Nothing

    End Sub

    '|  Sub:      _IniciaMovimientoInternoExportacion
    '|  Purpose:  Inicia la interfaz de movimientos internos de exportación
    '|  Date:     2014.Octubre.08

    Private Sub _IniciaMovimientoInternoExportacion()

        ' This start routine uses the helper's IniciaInterfazMovimientoInternoExportacion and none
        ' of the local movement routines above.
        Dim _MovimientoInternoExportacion As New InterfazMovimientoInternoExportacion_Class

        _MovimientoInternoExportacion.IniciaInterfazMovimientoInternoExportacion()

        If (Not _MovimientoInternoExportacion.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _MovimientoInternoExportacion.Err
            _ErrorStr = _MovimientoInternoExportacion.ErrorStr
        End If

        _MovimientoInternoExportacion = Nothing

    End Sub

    '|  Sub:      _IniciaDocumentoSalidaImportacion
    '|  Purpose:  Inserta y/o actualiza un documento de salida de importación en LORSANIX con información proveniente de diferentes sistemas
    '|  Date:     2014.Septiembre.18

    Private Sub _IniciaDocumentoSalidaImportacion()

        ' Starting the outbound import always uses the helper class, whereas
        ' _InterfazDocumentoSalidaImportacion switches to the local import for one project.
        Dim _DocumentoSalida As New InterfazDocumentoSalidaImportacion_Class

        _DocumentoSalida.IniciaInterfazSalidaImportacion()

        If (Not _DocumentoSalida.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DocumentoSalida.Err
            _ErrorStr = _DocumentoSalida.ErrorStr
        End If

        _DocumentoSalida = Nothing

    End Sub

    '|  Sub:      _IniciaDocumentoSalidaExportacion
    '|  Purpose:  Inserta y/o actualiza un documento de salida de exportación en el lugar de extracción
    '|  Date:     2014.10.08

    Private Sub _IniciaDocumentoSalidaExportacion()

        ' On this start path, OpcionExportacionEmbarque is not passed to the helper before it
        ' runs.
        Dim _DocumentoSalida As New InterfazDocumentoSalidaExportacion_Class

        _DocumentoSalida.IniciaInterfazSalidaExportacion()

        If (Not _DocumentoSalida.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DocumentoSalida.Err
            _ErrorStr = _DocumentoSalida.ErrorStr
        End If

        _DocumentoSalida = Nothing

    End Sub


    '|  Sub:      _IniciaDocumentoIngresoImportacion
    '|  Purpose:  Inicia el fitlro de los documentos de ingreso para la inserción a las tablas temporales de ingresos de Importación
    '|  Date:     2015.Marzo.4

    Private Sub _IniciaDocumentoIngresoImportacion()

        ' Receipt import start; the result is copied into the inherited fields in the same way as
        ' the other helpers.
        Dim _IngresoImportacion As New InterfazDocumentoIngresoImportacion_Class

        _IngresoImportacion.IniciaInterfazIngresoImportacion()

        If Not _IngresoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _IngresoImportacion.Err
            _ErrorStr = _IngresoImportacion.ErrorStr
        End If

        _IngresoImportacion = Nothing


    End Sub

    '|  Sub:      _IniciaDocumentoIngresoExportacion
    '|  Purpose:  Inicia la inserción de los documentos de ingreso a las tablas temporales de ingreso de Exportación
    '|  Date:     2015.Marzo.4

    Private Sub _IniciaDocumentoIngresoExportacion()

        Dim _IngresoExportacion As New InterfazDocumentoIngresoExportacion_Class

        _IngresoExportacion.IniciaInterfazIngresoExportacion()
        If Not _IngresoExportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _IngresoExportacion.Err
            _ErrorStr = _IngresoExportacion.ErrorStr
        End If

        _IngresoExportacion = Nothing

    End Sub

    '|  Sub:      _IniciaInterfazPredeterminada
    '|  Purpose:  Ejecuta la interfaz de tablas temporales de Importación y Exportación
    '|  Date:     2014.Julio.23
    '|
    Private Sub _IniciaInterfazPredeterminada(_TipoIntercambio As TipoIntercambio)

        ' Dispatches a start request to the matching _Inicia* routine. For a TipoIntercambio with
        ' no case here nothing runs, and the check below reads whatever _Err already held. When
        ' _Err is set, ErrorStr is logged under the same exchange type.
        Select Case _TipoIntercambio

            Case TipoIntercambio.CatalogoDestinoImportacion
                _IniciaDestinoImportacion()
            Case TipoIntercambio.CatalogoOrigenImportacion
                _IniciaOrigenImportacion()
            Case TipoIntercambio.CatalogoProductoImportacion
                _IniciaProductoImportacion()
            Case TipoIntercambio.DocumentoIngresoExportacion
                _IniciaDocumentoIngresoExportacion()
            Case TipoIntercambio.DocumentoIngresoImportacion
                _IniciaDocumentoIngresoImportacion()
            Case TipoIntercambio.MovimientoInternoExportacion
                _IniciaMovimientoInternoExportacion()
            Case TipoIntercambio.DocumentoSalidaExportacion
                _IniciaDocumentoSalidaExportacion()
            Case TipoIntercambio.DocumentoSalidaImportacion
                _IniciaDocumentoSalidaImportacion()
            Case TipoIntercambio.InventarioBodegaExportacion
                _IniciaInventarioBodegaExportacion()
            Case TipoIntercambio.PasilloSurtidoImportacion
                _IniciaPasilloSurtidoImportacion()
            Case TipoIntercambio.InventarioCiclicoImportacion
                _IniciaInventarioCiclicoImportacion()
        End Select

        If Not (_Err) Then
            _ErrorStr = Nothing
        Else
            _RegistraBitacora(_TipoIntercambio, "...... " & _ErrorStr)
        End If

    End Sub

    '|  Sub:      _InterfazInventarioCiclicoImportacion
    '|  Purpose:  Inventario Ciclico de que realiza en el lugar de extracción
    '|  Date:     2014.Julio.17
    Private Sub _InterfazInventarioCiclicoImportacion()

        ' Unlike _IniciaInventarioCiclicoImportacion, this calls the helper's
        ' InventarioCiclicoImportacion method; the error copy is the same.
        Dim _InventarioCiclico As New InterfazInventarioCiclicoImportacion_Class

        _InventarioCiclico.InventarioCiclicoImportacion()

        If (Not _InventarioCiclico.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _InventarioCiclico.Err
            _ErrorStr = _InventarioCiclico.ErrorStr
        End If

        _InventarioCiclico = Nothing

    End Sub

    '|  Sub:      _InterfazPasilloSurtidoImportacion
    '|  Purpose:  Pasillo de surtido que se realiza en el lugar de extracción
    '|  Date:     2014.Julio.17
    Private Sub _InterfazPasilloSurtidoImportacion()

        Dim _PasilloSurtido As New InterfazPasilloSurtidoImportacion_Class

        _PasilloSurtido.PasilloSurtidoImportacion()

        If (Not _PasilloSurtido.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _PasilloSurtido.Err
            _ErrorStr = _PasilloSurtido.ErrorStr
        End If

        _PasilloSurtido = Nothing

    End Sub

    '|  Sub:      _InterfazInventarioBodegaExportacion
    '|  Purpose:  Verificación de inventario de la bodega real contra la lógica - Reportes bodega de cuarentena por daño
    '|  Date:     2014.Julio.17
    Private Sub _InterfazInventarioBodegaExportacion()

        Dim _InventarioBodega As New InterfazInventarioBodegaExportacion_Class

        _InventarioBodega.InventarioBodegaExportacion()

        If (Not _InventarioBodega.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _InventarioBodega.Err
            _ErrorStr = _InventarioBodega.ErrorStr
        End If

        _InventarioBodega = Nothing

    End Sub

    '|  Sub:      _InterfazDestinoImportacion
    '|  Purpose:  Inserta y/o actualiza un destino de importación
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDestinoImportacion()

        ' The catalogue runs call the helper's Catalogo* methods rather than its Inicia* methods.
        Dim _CatalogoDestino As New InterfazDestinoImportacion_Class

        _CatalogoDestino.CatalogoDestino()

        If (Not _CatalogoDestino.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoDestino.Err
            _ErrorStr = _CatalogoDestino.ErrorStr
        End If

        _CatalogoDestino = Nothing

    End Sub

    '|  Sub:      _InterfazOrigenImportacion
    '|  Purpose:  Inserta y/o actualiza un origen de importación
    '|  Date:     2014.Julio.17
    Private Sub _InterfazOrigenImportacion()

        Dim _CatalogoOrigen As New InterfazOrigenImportacion_Class

        _CatalogoOrigen.CatalogoOrigen()

        If (Not _CatalogoOrigen.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoOrigen.Err
            _ErrorStr = _CatalogoOrigen.ErrorStr
        End If

        _CatalogoOrigen = Nothing

    End Sub

    '|  Sub:      _InterfazProductoImportacion
    '|  Purpose:  Inserta y/o actualiza un producto de importación
    '|  Date:     2014.Julio.17
    Private Sub _InterfazProductoImportacion()

        Dim _CatalogoProducto As New InterfazProductoImportacion_Class

        _CatalogoProducto.CatalogoProducto()

        If (Not _CatalogoProducto.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatalogoProducto.Err
            _ErrorStr = _CatalogoProducto.ErrorStr
        End If

        _CatalogoProducto = Nothing

    End Sub

    '|  Sub:      _InterfazMovimientoInternoExportacion
    '|  Purpose:  Registra los movimientos internos de exportación
    '|  Date:     2014.Julio.17
    Private Sub _InterfazMovimientoInternoExportacion(_IDDocumentoMovimientoInterno As String)

        ' Runs two exports for the same movement document: first the local
        ' _movimientoInternoExportacion, then the helper's MovimientoInternoExportacion. Only the
        ' helper's outcome is copied into _Err and _ErrorStr; the local result is not checked.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Dim _MovimientoInterno As New InterfazMovimientoInternoExportacion_Class

        _movimientoInternoExportacion(_IDDocumentoMovimientoInterno)

        _MovimientoInterno.MovimientoInternoExportacion(_IDDocumentoMovimientoInterno)

        If (Not _MovimientoInterno.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _MovimientoInterno.Err
            _ErrorStr = _MovimientoInterno.ErrorStr
        End If

        _MovimientoInterno = Nothing

    End Sub

    '|  Sub:      _InterfazDocumentoSalidaImportacion
    '|  Purpose:  Inicia el proceso que lee el documento de salida de la tabla regional y lo inserta en la Lógica
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDocumentoSalidaImportacion()

        ' When strProyecto differs from the project literal tested here, the helper imports the
        ' outbound documents and its errors are copied. Otherwise the local
        ' _documentoSalidaImportacion runs and _Err keeps its previous value.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Dim _SalidaImportacion As New InterfazDocumentoSalidaImportacion_Class

        If _IDProyecto <> "SERVICIAL" Then
            _SalidaImportacion.DocumentoSalidaImportacion()
            If (Not _SalidaImportacion.Err) Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = _SalidaImportacion.Err
                _ErrorStr = _SalidaImportacion.ErrorStr
            End If
        Else
            _documentoSalidaImportacion()
        End If

        _SalidaImportacion = Nothing

    End Sub

    '|  Sub:      _InterfazDocumentoSalidaExportacion
    '|  Purpose:  Genera el ciclo o carril de salida de exportación en turno
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDocumentoSalidaExportacion(_IDEmbarque As String, _IDDetalleEmbarque As Integer)

        'Obtiene el parametro de Proyecto....
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        ' Before its run, the helper receives the export option, so its rows are tagged and
        ' filtered like the local path's. The local path reads OpcionExportacionEmbarque directly
        ' and does not use _IDDetalleEmbarque.
        Dim _SalidaExportacion As New InterfazDocumentoSalidaExportacion_Class

        If _IDProyecto <> "SERVICIAL" Then
            _SalidaExportacion.OpcionExportacionEmbarque = OpcionExportacionEmbarque
            _SalidaExportacion.DocumentoSalidaExportacion(_IDEmbarque, _IDDetalleEmbarque)
            If (Not _SalidaExportacion.Err) Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = _SalidaExportacion.Err
                _ErrorStr = _SalidaExportacion.ErrorStr
            End If
        Else
            _documentoSalidaExportacion(_IDEmbarque)
        End If

        _SalidaExportacion = Nothing

    End Sub

    '|  Sub:      _InterfazDocumentoIngresoImportacion
    '|  Purpose:  Inicia el proceso que lee el documento de ingreso de la tabla regional y lo inserta en la Lógica
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDocumentoIngresoImportacion()

        Dim _IngresoImportacion As New InterfazDocumentoIngresoImportacion_Class

        _IngresoImportacion.DocumentoIngresoImportacion()

        If (Not _IngresoImportacion.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _IngresoImportacion.Err
            _ErrorStr = _IngresoImportacion.ErrorStr
        End If

        _IngresoImportacion = Nothing

    End Sub

    '|  Sub:      _InterfazDocumentoIngresoExportacion
    '|  Purpose:  Genera el ciclo o carril de ingreso de la exportación en turno
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDocumentoIngresoExportacion(_IDDocumentoIngreso As String, _IDRecepcionTransporte As String, Optional _Cancelacion As Boolean = False)

        ' Always runs the local receipt export, whatever the project. Its outcome is not copied
        ' into _Err or _ErrorStr, so callers see results only in the log.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Dim _IngresoExportacion As New InterfazDocumentoIngresoExportacion_Class

        _documentoEntradaExportacion(_IDDocumentoIngreso, _IDRecepcionTransporte, _Cancelacion)

    End Sub


    '|  Sub:      _InterfazDocumentoIngresoInventarioCiclico
    '|  Purpose:  Genera el ciclo o carril de ingreso de la exportación en turno
    '|  Date:     2014.Julio.17
    Private Sub _InterfazDocumentoIngresoInventarioCiclico(_IDDocumentoIngreso As String, _IDRecepcionTransporte As String)

        ' The cycle-count flag is set before the call, so the helper already holds it during
        ' DocumentoIngresoExportacion.
        Dim _IDProyecto As String = ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)

        Dim _IngresoExportacion As New InterfazDocumentoIngresoExportacion_Class

        _IngresoExportacion.BanderaInventarioCiclico = True
        _IngresoExportacion.DocumentoIngresoExportacion(_IDDocumentoIngreso, _IDRecepcionTransporte)

        If (Not _IngresoExportacion.Err) Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _IngresoExportacion.Err
            _ErrorStr = _IngresoExportacion.ErrorStr
        End If

        _IngresoExportacion = Nothing
        _IngresoExportacion = Nothing

    End Sub


    '|  Sub:      _InterfazPredeterminada
    '|  Purpose:  Ejecuta la interfaz de tablas temporales de Importación y Exportación
    '|  Date:     2014.Julio.23
    Private Sub _InterfazPredeterminada(_TipoIntercambio As TipoIntercambio, _
                                        _Condicion1 As String, _
                                        _Condicion2 As String)

        ' Routes a run request by TipoIntercambio. _Condicion1 and _Condicion2 mean different
        ' things per type: receipt id and reception transport for receipt exports, shipment id and
        ' shipment line for the outbound export, and movement document id for internal movements.
        ' Imports and catalogues ignore them. For the outbound export _Condicion2 is converted to
        ' Integer, and a missing value becomes 0.
        Select Case _TipoIntercambio


            ' Cancellation shares the receipt export path with the cancellation flag set. The
            ' header and lines are then written with CANCELADO, and earlier state-1 rows are kept.
            Case TipoIntercambio.DocumentoIngresoExportacionCancelacion
                _InterfazDocumentoIngresoExportacion(_Condicion1, _Condicion2, True)

            Case TipoIntercambio.DocumentoIngresoExportacion
                _InterfazDocumentoIngresoExportacion(_Condicion1, _Condicion2)
            Case TipoIntercambio.DocumentoIngresoImportacion
                _InterfazDocumentoIngresoImportacion()
            Case TipoIntercambio.DocumentoSalidaExportacion
                _InterfazDocumentoSalidaExportacion(_Condicion1, _Condicion2)
            Case TipoIntercambio.DocumentoSalidaImportacion
                _InterfazDocumentoSalidaImportacion()
            Case TipoIntercambio.MovimientoInternoExportacion
                _InterfazMovimientoInternoExportacion(_Condicion1)
            Case TipoIntercambio.CatalogoProductoImportacion
                _InterfazProductoImportacion()
            Case TipoIntercambio.CatalogoOrigenImportacion
                _InterfazOrigenImportacion()
            Case TipoIntercambio.CatalogoDestinoImportacion
                _InterfazDestinoImportacion()
            Case TipoIntercambio.InventarioBodegaExportacion
                _InterfazInventarioBodegaExportacion()
            Case TipoIntercambio.PasilloSurtidoImportacion
                _InterfazPasilloSurtidoImportacion()
            Case TipoIntercambio.InventarioCiclicoImportacion
                _InterfazInventarioCiclicoImportacion()
            Case TipoIntercambio.DocumentoIngresoInventarioCiclico
                _InterfazDocumentoIngresoInventarioCiclico(_Condicion1, _Condicion2)
            ' DetallePresentaciones matches a case but runs nothing.
            Case TipoIntercambio.DetallePresentaciones

        End Select

    End Sub

    '|  Function: Selecciona
    '|  Purpose:  Selecciona el detalle de las peticiones realizadas 
    '|  Date:     2014.Julio.23
    Public Function Selecciona(_TipoIntercambio As TipoIntercambio) As DataSet
        ' Returns the log entries for one exchange type between FechaInicial and FechaFinal, as
        ' read by BitacoraInterfaz_Class. On error the inherited Err and ErrorStr are set, and the
        ' returned data set is whatever the helper produced.
        Dim _dsBitacora As DataSet
        Dim _BitacoraInterfaz As New BitacoraInterfaz_Class

        _BitacoraInterfaz.FechaInicial = Me.FechaInicial
        _BitacoraInterfaz.FechaFinal = Me.FechaFinal

        _BitacoraInterfaz.IDTipoInterfaz = _TipoIntercambio
        _dsBitacora = _BitacoraInterfaz.Selecciona()

        If Not _BitacoraInterfaz.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _BitacoraInterfaz.Err
            _ErrorStr = _BitacoraInterfaz.ErrorStr
        End If

        _BitacoraInterfaz = Nothing
        Return _dsBitacora

    End Function

    '|  Sub:      LlenaComboInterfaz
    '|  Purpose:  Llena el combo con los tipos de interfaz
    '|  Date:     2014.Julio.23
    Public Sub LlenaComboInterfaz(ByRef ObjDDL As System.Web.UI.WebControls.DropDownList)

        ' Fills the given drop-down with the interface types through TipoInterfaz_Class and
        ' mirrors its error state into the inherited fields.
        Dim _CatTipoInterfaz As New TipoInterfaz_Class

        _CatTipoInterfaz.CargaComboDB(ObjDDL)

        If Not _CatTipoInterfaz.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _CatTipoInterfaz.Err
            _ErrorStr = _CatTipoInterfaz.ErrorStr
        End If

        _CatTipoInterfaz = Nothing

    End Sub

    '|  Sub:      InterfazPredeterminada
    '|  Purpose:  Ejecuta la interfaz de tablas temporales de Importación y Exportación
    '|  Date:     2014.Julio.23
    Public Sub InterfazPredeterminada(_TipoIntercambio As TipoIntercambio, _
                                      _Condicion1 As String, _
                                      Optional _Condicion2 As String = Nothing)

        ' The public entry forwards to the private dispatcher; _Condicion2 defaults to Nothing for
        ' types that need only one condition.
        _InterfazPredeterminada(_TipoIntercambio, _Condicion1, _Condicion2)

    End Sub

    Public Sub AgregaDocumentoRemision(IdDocumentoSalida As String, IDEmbarque As String)

    End Sub


    '|  Sub:      IniciaInterfazPredeterminada
    '|  Purpose:  Ejecuta la interfaz de tablas temporales de Importación y Exportación
    '|  Date:     2014.Julio.23
    Public Sub IniciaInterfazPredeterminada(_TipoIntercambio As TipoIntercambio)

        ' The public start entry forwards to the private start dispatcher.
        _IniciaInterfazPredeterminada(_TipoIntercambio)

    End Sub

    '|  Sub:      New
    '|  Purpose:  Inicializa el objeto de la interfaz
    '|  Date:     2015.01.02
    '|
    Public Sub New()

        ' The parameterless and TipoIntercambio constructors start the export option at 2; the
        ' other two constructors leave it at 0 unless it is set later through
        ' OpcionExportacionEmbarque.
        _OpcionExportacionEmbarque = 2

    End Sub


    '|  Sub:      New
    '|  Purpose:  Inicializa el objeto de la interfaz
    '|  Date:     2015.Enero.02

    Public Sub New(_Fuente As String, _Destino As String)

        ' Values are assigned through the properties, whose setters copy them straight into the
        ' backing fields.
        Fuente = _Fuente
        Destino = _Destino

    End Sub

    '|  Sub:      New
    '|  Purpose:  Inicializa el objeto de la interfaz
    '|  Date:     2015.Enero.02

    Public Sub New(_Fuente As String, _Destino As String, _Condicion As String, _OpcionTransferencia As OptionTranfer)

        Fuente = _Fuente
        Destino = _Destino
        Condicion = _Condicion
        ' The enum passes through the Object property and is stored back in _OpcionTransferencia.
        OpcionTransferencia = _OpcionTransferencia

    End Sub

    '|  Sub:      New
    '|  Purpose:  Inicializa el objeto de la interfaz
    '|  Date:     2014.Julio.23
    '|
    Public Sub New(_TipoIntercambio As TipoIntercambio, _
                   Optional _Condicion1 As String = Nothing, _
                   Optional _Condicion2 As String = Nothing)


        ' The option must be set before the dispatch, because the outbound export reads it. This
        ' constructor runs the requested interface immediately, so creating the object performs
        ' the run and leaves its outcome in Err and ErrorStr.
        _OpcionExportacionEmbarque = 2
        _InterfazPredeterminada(_TipoIntercambio, _Condicion1, _Condicion2)

    End Sub

End Class
