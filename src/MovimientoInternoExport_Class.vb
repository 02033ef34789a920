''' <summary>
''' Holds one pending internal inventory movement from the interface database's
''' MovimientoInternoExportacion table, and also runs the queries that fetch such rows. A caller
''' sets filter properties on an instance. It then calls SeleccionaTipoTransaccion for the distinct
''' pending transaction types, or Selecciona for full rows; each returns a list of newly built
''' instances. CambiaEstadoInterfaz then moves the listed documents from interface state 1 to 2, so
''' later reads skip them. Every query or update records its outcome in _Err and _ErrorStr, exposed
''' through Err and ErrorStr, and a list result of Nothing comes with _Err set.
''' </summary>
Public Class MovimientoInternoExport_Class

    ''' <summary>
    ''' Backing fields for one row's columns; IDDocumentoMovimientoInterno, IDBodega, IDCompania and
    ''' IDTipoTransaccion also serve as filters when this instance runs a query, so they must be set
    ''' before Selecciona or SeleccionaTipoTransaccion.
    ''' </summary>
    Private _IDDocumentoMovimientoInterno As String
    Private _IDDetalleMovimientoInterno As Integer
    Private _IDBodega As String
    Private _IDCompania As String
    Private _IDProducto As String
    Private _IDMotivoAjuste As String
    Private _IDClaseMotivoAjuste As Integer
    Private _IDCentroCosto As String
    Private _IDFilial As String
    Private _IDMotivoControlCalidad As Integer
    Private _IDEstadoCalidad As String
    Private _IDTipoTransaccion As Integer
    Private _Cantidad As Double
    Private _FechaHora As Date
    Private _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' No shown read fills this field, so it keeps the Date default unless a caller sets it.
    ''' </summary>
    Private _FechaHoraInterfaz As Date
    Private _LoteProveedor As String
    Private _LoteFabricante As String
    Private _IDEstadoCalidadEntra As String
    Private _IDEstadoCalidadSale As String
    Private _CuentaContable As String

    ''' <summary>
    ''' Outcome of the last operation on this instance; each database call overwrites both, and the
    ''' list builders also set _Err on an empty result or an exception.
    ''' </summary>
    Protected _Err As Boolean
    Protected _ErrorStr As String


    Public Property IDDocumentoMovimientoInterno() As String
        Get
            IDDocumentoMovimientoInterno = _IDDocumentoMovimientoInterno
        End Get
        Set(ByVal Value As String)
            _IDDocumentoMovimientoInterno = Value
        End Set
    End Property

    Public Property IDDetalleMovimientoInterno() As Integer
        Get
            IDDetalleMovimientoInterno = _IDDetalleMovimientoInterno
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleMovimientoInterno = Value
        End Set
    End Property

    Public Property IDBodega() As String
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As String)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As String
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDMotivoAjuste() As String
        Get
            IDMotivoAjuste = _IDMotivoAjuste
        End Get
        Set(ByVal Value As String)
            _IDMotivoAjuste = Value
        End Set
    End Property

    Public Property IDClaseMotivoAjuste() As Integer
        Get
            IDClaseMotivoAjuste = _IDClaseMotivoAjuste
        End Get
        Set(ByVal Value As Integer)
            _IDClaseMotivoAjuste = Value
        End Set
    End Property

    Public Property IDCentroCosto() As String
        Get
            IDCentroCosto = _IDCentroCosto
        End Get
        Set(ByVal Value As String)
            _IDCentroCosto = Value
        End Set
    End Property

    Public Property IDFilial() As String
        Get
            IDFilial = _IDFilial
        End Get
        Set(ByVal Value As String)
            _IDFilial = Value
        End Set
    End Property

    Public Property IDMotivoControlCalidad() As Integer
        Get
            IDMotivoControlCalidad = _IDMotivoControlCalidad
        End Get
        Set(ByVal Value As Integer)
            _IDMotivoControlCalidad = Value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Public Property IDEstadoCalidadEntra() As String
        Get
            IDEstadoCalidadEntra = _IDEstadoCalidadEntra
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadEntra = Value
        End Set
    End Property

    Public Property IDEstadoCalidadSale() As String
        Get
            IDEstadoCalidadSale = _IDEstadoCalidadSale
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadSale = Value
        End Set
    End Property

    Public Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounds to 2 decimals on both set and get with Math.Round's default round-half-to-even rule,
    ''' so 3.456 becomes 3.46 and 0.125 becomes 0.12.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Cantidad = Math.Round(_Cantidad, 2)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, 2)
        End Set
    End Property

    Public Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Public Property FechaHoraInterfaz() As Date
        Get
            FechaHoraInterfaz = _FechaHoraInterfaz
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInterfaz = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            LoteProveedor = _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            LoteFabricante = _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Public Property CuentaContable() As String
        Get
            CuentaContable = _CuentaContable
        End Get
        Set(ByVal Value As String)
            _CuentaContable = Value
        End Set
    End Property


    ''' <summary>
    ''' Builds one T-SQL query whose derived table unions two shapes of the same table, filters it
    ''' to interface state 1, and returns the DataSet from the interface connection.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cDBNet As New DBNew_ClassWS
        Dim StrSQL As String

        StrSQL = "SELECT IDDocumentoMovimientoInterno,IDDetalleMovimientoInterno,IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,"
        StrSQL = StrSQL & " 	IDFilial,IDMotivoControlCalidad,IDEstadoCalidad,IDTipoTransaccion,Cantidad,FechaHora,IDEstadoInterfaz,DateTime,LoteProveedor,LoteFabricante,"
        StrSQL = StrSQL & "         IDEstadoCalidadEntra, IDEstadoCalidadSale"
        StrSQL = StrSQL & " FROM (SELECT IDDocumentoMovimientoInterno,IDDetalleMovimientoInterno,"
        StrSQL = StrSQL & " 			IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,IDFilial,"
        StrSQL = StrSQL & " 			IDMotivoControlCalidad,IDEstadoCalidad,IDTipoTransaccion,Cantidad,FechaHora,IDEstadoInterfaz,DateTime,LoteProveedor,LoteFabricante,"
        StrSQL = StrSQL & " 			NULL IDEstadoCalidadEntra,NULL IDEstadoCalidadSale"
        StrSQL = StrSQL & "         FROM MovimientoInternoExportacion"
        ' First branch passes through every movement except types 14 and 15 unchanged, with the
        ' two extra quality-state columns set to NULL so both branches have matching columns.
        StrSQL = StrSQL & " 		WHERE IDTipoTransaccion NOT IN (15,14)"
        StrSQL = StrSQL & "         UNION ALL"
        ' Second branch folds the type 14 and 15 rows of a document into one row reported as type
        ' 14, detail 1, with the latest FechaHora and no single IDEstadoCalidad.
        StrSQL = StrSQL & " 		SELECT IDDocumentoMovimientoInterno,1 IDDetalleMovimientoInterno,IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,"
        StrSQL = StrSQL & " 			IDCentroCosto,IDFilial,IDMotivoControlCalidad,NULL IDEstadoCalidad,14 IDTipoTransaccion,Cantidad,MAX(FechaHora)FechaHora,IDEstadoInterfaz,DateTime,"
        StrSQL = StrSQL & " 			LoteProveedor,LoteFabricante,"
        ' IDEstadoCalidadEntra takes a quality state from a type 14 row of the same company,
        ' warehouse and document, and IDEstadoCalidadSale takes one from a type 15 row; TOP 1
        ' without ORDER BY picks an arbitrary one if several exist.
        StrSQL = StrSQL & " 			(SELECT TOP 1 z.IDEstadoCalidad FROM MovimientoInternoExportacion z WHERE z.IDCompania=MIE.IDCompania AND z.IDBodega=MIE.IDBodega "
        StrSQL = StrSQL & " 				AND z.IDDocumentoMovimientoInterno=MIE.IDDocumentoMovimientoInterno AND z.IDTipoTransaccion=14)IDEstadoCalidadEntra,"
        StrSQL = StrSQL & " 			(SELECT TOP 1 z.IDEstadoCalidad FROM MovimientoInternoExportacion z WHERE z.IDCompania=MIE.IDCompania AND z.IDBodega=MIE.IDBodega "
        StrSQL = StrSQL & " 				AND z.IDDocumentoMovimientoInterno=MIE.IDDocumentoMovimientoInterno AND z.IDTipoTransaccion=15)IDEstadoCalidadSale"
        StrSQL = StrSQL & " 		FROM MovimientoInternoExportacion MIE"
        StrSQL = StrSQL & " 		WHERE MIE.IDTipoTransaccion IN (15,14)"
        ' Rows merge only when all these columns match, so a 14 and a 15 row that differ in, for
        ' example, Cantidad or lot stay as two output rows, both labelled 14.
        StrSQL = StrSQL & " 		GROUP BY IDDocumentoMovimientoInterno,IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,IDFilial,"
        StrSQL = StrSQL & " 			IDMotivoControlCalidad,Cantidad,IDEstadoInterfaz,DateTime,LoteProveedor,LoteFabricante)MovimientoInternoExportacion"
        ' The state filter is applied outside the union, after grouping, so merged rows are kept
        ' only if their shared IDEstadoInterfaz is 1.
        StrSQL = StrSQL & " WHERE IDEstadoInterfaz = 1"

        ' In VB a String compared with Nothing is also equal when empty, so both Nothing and ""
        ' skip this filter; quotes are doubled before embedding.
        If IDDocumentoMovimientoInterno <> Nothing Then
            StrSQL = StrSQL & " AND IDDocumentoMovimientoInterno = '" & IDDocumentoMovimientoInterno.Replace("'", "''") & "'"
        End If
        ' The Integer is converted to Boolean, so 0 means no filter and any other value filters; a
        ' value of 15 matches nothing, because the second branch relabels those rows as 14.
        If IDTipoTransaccion Then
            StrSQL = StrSQL & " AND IDTipoTransaccion = '" & IDTipoTransaccion.ToString & "'"
        End If

        ' DateTime is selected only for this ordering; the reader below never maps it.
        StrSQL = StrSQL & " ORDER BY IDDocumentoMovimientoInterno, IDDetalleMovimientoInterno, DateTime"

        ' The connection must be switched to the interface database before ObtienConsulta, since
        ' the query targets that database's tables.
        cDBNet.CambiaCadenaConexionInterfaz()
        _Selecciona = cDBNet.ObtienConsulta(StrSQL)
        ' The error state is copied every time, so it also clears an earlier error.
        _Err = cDBNet.Err
        _ErrorStr = cDBNet.ErrorStr

    End Function


    ''' <summary>
    ''' Lists the distinct transaction types that still have state-1 rows, narrowed by whichever of
    ''' document, warehouse, company and type are set on this instance.
    ''' </summary>
    Private Function _SeleccionaTipoTransaccionPendientes() As DataSet
        Dim cDBNet As New DBNew_ClassWS
        Dim StrSQL As String

        StrSQL = "SELECT DISTINCT IDTipoTransaccion"
        StrSQL = StrSQL & " FROM MovimientoInternoExportacion(NOLOCK)"
        ' Type 15 is excluded so a 14/15 pair reports only 14, matching how _Selecciona merges
        ' them; a document with only type 15 rows therefore yields no type here.
        StrSQL = StrSQL & " WHERE IDEstadoInterfaz = 1 AND IDTipoTransaccion NOT IN (15)"

        If IDDocumentoMovimientoInterno <> Nothing Then
            StrSQL = StrSQL & " AND IDDocumentoMovimientoInterno = '" & IDDocumentoMovimientoInterno.Replace("'", "''") & "'"
        End If
        If IDBodega <> Nothing Then
            StrSQL = StrSQL & " AND IDBodega = '" & IDBodega.ToString.Replace("'", "''") & "'"
        End If
        If IDCompania <> Nothing Then
            StrSQL = StrSQL & " AND IDCompania = '" & IDCompania.ToString.Replace("'", "''") & "'"
        End If
        ' Unlike _Selecciona, the type is embedded here as an unquoted number.
        If IDTipoTransaccion Then
            StrSQL = StrSQL & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If

        cDBNet.CambiaCadenaConexionInterfaz()
        _SeleccionaTipoTransaccionPendientes = cDBNet.ObtienConsulta(StrSQL)
        ' Like _Selecciona, this copies the error state every time, so it also clears an earlier
        ' error.
        _Err = cDBNet.Err
        _ErrorStr = cDBNet.ErrorStr
        cDBNet = Nothing

    End Function


    ''' <summary>
    ''' Turns the distinct types into new instances carrying only IDTipoTransaccion; returns Nothing
    ''' if the query failed, returned no rows or threw.
    ''' </summary>
    Private Function _SeleccionaTipoTransaccion() As List(Of MovimientoInternoExport_Class)
        Dim Movimientos As New List(Of MovimientoInternoExport_Class)

        _SeleccionaTipoTransaccion = Nothing

        Dim oResultDs As DataSet = _SeleccionaTipoTransaccionPendientes()
        Dim oResultTable As DataTable

        Try

            If Not _Err Then

                oResultTable = oResultDs.Tables(0)

                ' No rows counts as an error: _Err is set while _ErrorStr keeps whatever the query
                ' left, so callers must check Err before using the result.
                If oResultTable.Rows.Count > 0 Then

                    Dim i As Integer
                    For i = 0 To oResultTable.Rows.Count - 1

                        Movimientos.Add(New MovimientoInternoExport_Class)

                        Movimientos(i).IDTipoTransaccion = oResultTable.Rows(i).Item("IDTipoTransaccion")

                    Next

                    _SeleccionaTipoTransaccion = Movimientos

                Else

                    _Err = True
                    _ErrorStr = Me._ErrorStr

                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try
        Movimientos = Nothing
        ' Both objects are disposed whether the method succeeded or not; the returned list is
        ' unaffected, because it holds new instances rather than rows.
        If Not oResultDs Is Nothing Then
            oResultDs.Dispose()
            oResultDs = Nothing
        End If
        If Not oResultTable Is Nothing Then
            oResultTable.Dispose()
            oResultTable = Nothing
        End If

        Return _SeleccionaTipoTransaccion

    End Function


    ''' <summary>
    ''' Maps every row from _Selecciona into a new instance, translating some codes through
    ''' ReferenciaValor; any failure leaves the result Nothing with _Err set.
    ''' </summary>
    Private Function _SeleccionaMovimientoInterno() As List(Of MovimientoInternoExport_Class)
        Dim Movimientos As New List(Of MovimientoInternoExport_Class)

        _SeleccionaMovimientoInterno = Nothing

        Dim oResultDs As DataSet = _Selecciona()
        Dim oResultTable As DataTable

        Try
            If Not _Err Then

                oResultTable = oResultDs.Tables(0)

                If oResultTable.Rows.Count > 0 Then

                    Dim i As Integer
                    For i = 0 To oResultTable.Rows.Count - 1

                        Movimientos.Add(New MovimientoInternoExport_Class)

                        'Datos Movimiento Interno
                        Movimientos(i).IDDocumentoMovimientoInterno = oResultTable.Rows(i).Item("IDDocumentoMovimientoInterno")
                        Movimientos(i).IDDetalleMovimientoInterno = oResultTable.Rows(i).Item("IDDetalleMovimientoInterno")
                        ' ReferenciaValor receives the row's untranslated company code, a field
                        ' name and OpcionReferencia.VALORINTERFAZ; the company code is passed
                        ' untranslated for both the warehouse and the company lookups.
                        Movimientos(i).IDBodega = ReferenciaValor(oResultTable.Rows(i).Item("IDCompania"), "IDBodega", oResultTable.Rows(i).Item("IDBodega"), OpcionReferencia.VALORINTERFAZ)
                        Movimientos(i).IDCompania = ReferenciaValor(oResultTable.Rows(i).Item("IDCompania"), "IDCompania", oResultTable.Rows(i).Item("IDCompania"), OpcionReferencia.VALORINTERFAZ)
                        Movimientos(i).IDProducto = oResultTable.Rows(i).Item("IDProducto")
                        ' IIf evaluates both branches, so the Item read runs even for nulls; only
                        ' the selected value is assigned, and a DBNull becomes vbNullString.
                        Movimientos(i).IDEstadoCalidad = IIf(oResultTable.Rows(i).IsNull("IDEstadoCalidad"), vbNullString, oResultTable.Rows(i).Item("IDEstadoCalidad"))
                        Movimientos(i).IDEstadoCalidadEntra = IIf(oResultTable.Rows(i).IsNull("IDEstadoCalidadEntra"), vbNullString, oResultTable.Rows(i).Item("IDEstadoCalidadEntra"))
                        Movimientos(i).IDEstadoCalidadSale = IIf(oResultTable.Rows(i).IsNull("IDEstadoCalidadSale"), vbNullString, oResultTable.Rows(i).Item("IDEstadoCalidadSale"))
                        ' FechaHora, IDTipoTransaccion, and the document, detail, product,
                        ' Cantidad and IDEstadoInterfaz columns have no null check, so a DBNull
                        ' there fails the cast and the catch below discards the whole list.
                        Movimientos(i).FechaHora = oResultTable.Rows(i).Item("FechaHora")
                        Movimientos(i).IDTipoTransaccion = oResultTable.Rows(i).Item("IDTipoTransaccion")

                        ' When IDMotivoAjuste is null, neither it nor CuentaContable is assigned,
                        ' and both stay Nothing on that instance.
                        If Not oResultTable.Rows(i).IsNull("IDMotivoAjuste") Then
                            Movimientos(i).IDMotivoAjuste = IIf(oResultTable.Rows(i).IsNull("IDMotivoAjuste"), vbNullString, ReferenciaValor(oResultTable.Rows(i).Item("IDCompania"), "IDMotivoAjuste", oResultTable.Rows(i).Item("IDMotivoAjuste"), OpcionReferencia.VALORINTERFAZ))
                        End If

                        ' Nothing assigned to an Integer property becomes 0, so a null class or
                        ' quality-control reason reads back as 0.
                        Movimientos(i).IDClaseMotivoAjuste = IIf(oResultTable.Rows(i).IsNull("IDClaseMotivoAjuste"), Nothing, oResultTable.Rows(i).Item("IDClaseMotivoAjuste"))
                        Movimientos(i).IDCentroCosto = IIf(oResultTable.Rows(i).IsNull("IDCentroCosto"), vbNullString, oResultTable.Rows(i).Item("IDCentroCosto"))
                        Movimientos(i).IDFilial = IIf(oResultTable.Rows(i).IsNull("IDFilial"), vbNullString, oResultTable.Rows(i).Item("IDFilial"))
                        Movimientos(i).IDMotivoControlCalidad = IIf(oResultTable.Rows(i).IsNull("IDMotivoControlCalidad"), Nothing, oResultTable.Rows(i).Item("IDMotivoControlCalidad"))
                        Movimientos(i).Cantidad = oResultTable.Rows(i).Item("Cantidad")
                        Movimientos(i).IDEstadoInterfaz = oResultTable.Rows(i).Item("IDEstadoInterfaz")
                        Movimientos(i).LoteProveedor = IIf(oResultTable.Rows(i).IsNull("LoteProveedor"), vbNullString, oResultTable.Rows(i).Item("LoteProveedor"))
                        Movimientos(i).LoteFabricante = IIf(oResultTable.Rows(i).IsNull("LoteFabricante"), vbNullString, oResultTable.Rows(i).Item("LoteFabricante"))
                        If Not oResultTable.Rows(i).IsNull("IDMotivoAjuste") Then
                            ' The ledger account is resolved through the same adjustment-reason
                            ' code, asked for under the "CuentaContable" field name.
                            Movimientos(i).CuentaContable = IIf(oResultTable.Rows(i).IsNull("IDMotivoAjuste"), vbNullString, ReferenciaValor(oResultTable.Rows(i).Item("IDCompania"), "CuentaContable", oResultTable.Rows(i).Item("IDMotivoAjuste"), OpcionReferencia.VALORINTERFAZ))
                        End If

                    Next

                    _SeleccionaMovimientoInterno = Movimientos

                Else

                    ' As in _SeleccionaTipoTransaccion, an empty result sets _Err but leaves
                    ' _ErrorStr as the query set it.
                    _Err = True
                    _ErrorStr = Me._ErrorStr

                End If
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
        End Try

        Movimientos = Nothing
        If Not oResultDs Is Nothing Then
            oResultDs.Dispose()
            oResultDs = Nothing
        End If
        If Not oResultTable Is Nothing Then
            oResultTable.Dispose()
            oResultTable = Nothing
        End If

        Return _SeleccionaMovimientoInterno

    End Function


    ''' <summary>
    ''' Public entry for the full rows; the filters set on this instance shape the query.
    ''' </summary>
    Public Function Selecciona() As List(Of MovimientoInternoExport_Class)
        Return _SeleccionaMovimientoInterno()
    End Function

    ''' <summary>
    ''' Public entry for the pending transaction types under this instance's filters.
    ''' </summary>
    Public Function SeleccionaTipoTransaccion() As List(Of MovimientoInternoExport_Class)
        Return _SeleccionaTipoTransaccion()
    End Function

    ''' <summary>
    ''' Marks every listed document as exported by moving state 1 to 2 in two tables, as one batch
    ''' of statements on the interface connection; the list itself is only read.
    ''' </summary>
    Public Sub CambiaEstadoInterfaz(ByRef _MovimientoInternoExport As List(Of MovimientoInternoExport_Class))
        Dim cDBNet As New DBNew_ClassWS
        Dim StrSQL As String

        StrSQL = ""
        ' An empty list sends an empty statement string, and a repeated document only repeats
        ' updates that then match nothing, because of the IDEstadoInterfaz=1 condition.
        For i As Integer = 0 To _MovimientoInternoExport.Count - 1
            ' Document ids are trimmed and quote-doubled; an item whose id is Nothing makes Trim
            ' throw, and this method has no handler.
            StrSQL = StrSQL & "  UPDATE movimientointernoexportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoMovimientoInterno='" & _MovimientoInternoExport.Item(i).IDDocumentoMovimientoInterno.Trim.Replace("'", "''") & "';" & ChrW(13) & ChrW(10)
            StrSQL = StrSQL & " UPDATE Doctomovtointernoexportacion SET IDEstadoInterfaz=2 WHERE IDEstadoInterfaz=1 AND IDDocumentoMovimientoInterno='" & _MovimientoInternoExport.Item(i).IDDocumentoMovimientoInterno.Trim.Replace("'", "''") & "';" & ChrW(13) & ChrW(10)
        Next

        cDBNet.CambiaCadenaConexionInterfaz()
        cDBNet.EjecutaQuery(StrSQL)
        ' The update outcome replaces any earlier error state, so Err reflects only this batch.
        _Err = cDBNet.Err
        _ErrorStr = cDBNet.ErrorStr
        cDBNet = Nothing
    End Sub

    ''' <summary>
    ''' Read-only views of the last recorded outcome; callers check them after each call, since the
    ''' methods return Nothing rather than throwing.
    ''' </summary>
    Public ReadOnly Property Err() As Boolean
        Get
            Err = _Err
        End Get
    End Property

    Public ReadOnly Property ErrorStr() As String
        Get
            ErrorStr = _ErrorStr
        End Get
    End Property

End Class
