''' <summary>
''' Maps one row of the MovimientoInternoExportacion table onto properties and builds SQL text from
''' them to insert, delete, update, select or count rows. Each public method calls a private one
''' that gets a database object from TipoDB("strConnInterfaz"), builds the statement by
''' concatenating property values, runs it, and copies that object's Err and ErrorStr into _Err and
''' _ErrorStr. Callers set the properties an operation reads before calling it, and the enums choose
''' which WHERE clause is built. Setting Comando switches every later operation to run through that
''' command, and nothing in the class switches it back.
''' </summary>
Public Class MovimientoInternoExportacion_Class
   Inherits EntidadGenerica_Class

   'Property privada para transacciones
   Private _Comando As Object
   ''' <summary>
   ''' Becomes True only in the Comando setter and is never reset here, so the choice between the
   ''' two EjecutaDB and SeleccionaDB forms holds for the rest of the object's life.
   ''' </summary>
   Private _EsTransaccion As Boolean = False

   Private _IDDocumentoMovimientoInterno As String
   Private _IDDetalleMovimientoInterno As Integer
   Private _IDBodega As Long
   Private _IDCompania As Long
   Private _IDProducto As String
   Private _IDMotivoAjuste As Integer
   Private _IDClaseMotivoAjuste As Integer
   Private _IDCentroCosto As String
   Private _IDFilial As String
   Private _IDMotivoControlCalidad As Integer
   Private _IDEstadoCalidad As String
   Private _IDTipoTransaccion As Integer
   Private _Cantidad As Double
   Private _FechaHoraT As Date
   Private _IDEstadoInterfaz As Integer
   Private _IDEstadoInterfazCondicion As Integer
   Private _FechaHora As Date
   Private _FechaHoraInicial As Date
   Private _FechaHoraFinal As Date

   ' Properties para transacciones
   Public Property Comando() As Object
      Get
         Return _Comando
      End Get
      Set(ByVal Value As Object)
         _Comando = Value
         ' Any assignment turns the transaction path on, including assigning Nothing.
         _EsTransaccion = True
      End Set
   End Property

   Public Property IDDocumentoMovimientoInterno() As String
      Get
         Return _IDDocumentoMovimientoInterno
      End Get
      Set(ByVal Value As String)
         _IDDocumentoMovimientoInterno = Value
      End Set
   End Property

   Public Property IDDetalleMovimientoInterno() As Integer
      Get
         Return _IDDetalleMovimientoInterno
      End Get
      Set(ByVal Value As Integer)
         _IDDetalleMovimientoInterno = Value
      End Set
   End Property

   Public Property IDBodega() As Long
      Get
         Return _IDBodega
      End Get
      Set(ByVal Value As Long)
         _IDBodega = Value
      End Set
   End Property

   Public Property IDCompania() As Long
      Get
         Return _IDCompania
      End Get
      Set(ByVal Value As Long)
         _IDCompania = Value
      End Set
   End Property

   Public Property IDProducto() As String
      Get
         Return _IDProducto
      End Get
      Set(ByVal Value As String)
         _IDProducto = Value
      End Set
   End Property

   Public Property IDMotivoAjuste() As Integer
      Get
         Return _IDMotivoAjuste
      End Get
      Set(ByVal Value As Integer)
         _IDMotivoAjuste = Value
      End Set
   End Property

   Public Property IDClaseMotivoAjuste() As Integer
      Get
         Return _IDClaseMotivoAjuste
      End Get
      Set(ByVal Value As Integer)
         _IDClaseMotivoAjuste = Value
      End Set
   End Property

   Public Property IDCentroCosto() As String
      Get
         Return _IDCentroCosto
      End Get
      Set(ByVal Value As String)
         _IDCentroCosto = Value
      End Set
   End Property

   Public Property IDFilial() As String
      Get
         Return _IDFilial
      End Get
      Set(ByVal Value As String)
         _IDFilial = Value
      End Set
   End Property

   Public Property IDMotivoControlCalidad() As Integer
      Get
         Return _IDMotivoControlCalidad
      End Get
      Set(ByVal Value As Integer)
         _IDMotivoControlCalidad = Value
      End Set
   End Property

   Public Property IDEstadoCalidad() As String
      Get
         Return _IDEstadoCalidad
      End Get
      Set(ByVal Value As String)
         _IDEstadoCalidad = Value
      End Set
   End Property

   Public Property IDTipoTransaccion() As Integer
      Get
         Return _IDTipoTransaccion
      End Get
      Set(ByVal Value As Integer)
         _IDTipoTransaccion = Value
      End Set
   End Property

   ''' <summary>
   ''' Rounded to nDECIMALES places on both set and get, so reads always agree with what is
   ''' inserted; with two decimals, setting 3.14159 stores 3.14.
   ''' </summary>
   Public Property Cantidad() As Double
      Get
         Return Math.Round(_Cantidad, nDECIMALES)
      End Get
      Set(ByVal Value As Double)
         _Cantidad = Math.Round(Value, nDECIMALES)
      End Set
   End Property

   ''' <summary>
   ''' Written to the FechaHora column on insert, while the FechaHora property fills the DateTime
   ''' column.
   ''' </summary>
   Public Property FechaHoraT() As Date
      Get
         Return _FechaHoraT
      End Get
      Set(ByVal Value As Date)
         _FechaHoraT = Value
      End Set
   End Property

   Public Property IDEstadoInterfaz() As Integer
      Get
         Return _IDEstadoInterfaz
      End Get
      Set(ByVal Value As Integer)
         _IDEstadoInterfaz = Value
      End Set
   End Property

   ''' <summary>
   ''' Used only to match rows' current IDEstadoInterfaz in deletes, updates and selects; it is
   ''' never inserted.
   ''' </summary>
   Public Property IDEstadoInterfazCondicion() As Integer
      Get
         Return _IDEstadoInterfazCondicion
      End Get
      Set(ByVal Value As Integer)
         _IDEstadoInterfazCondicion = Value
      End Set
   End Property

   ''' <summary>
   ''' Supplies the DateTime column on insert, the lower bound for updates and selects, and the
   ''' exclusive upper bound for date deletion.
   ''' </summary>
   Public Property FechaHora() As Date
      Get
         Return _FechaHora
      End Get
      Set(ByVal Value As Date)
         _FechaHora = Value
      End Set
   End Property

   ''' <summary>
   ''' Lower DateTime bound, read only by Selecciona.
   ''' </summary>
   Public Property FechaHoraInicial() As Date
      Get
         Return _FechaHoraInicial
      End Get
      Set(ByVal Value As Date)
         _FechaHoraInicial = Value
      End Set
   End Property

   ''' <summary>
   ''' Upper DateTime bound, inclusive, read only by Selecciona.
   ''' </summary>
   Public Property FechaHoraFinal() As Date
      Get
         Return _FechaHoraFinal
      End Get
      Set(ByVal Value As Date)
         _FechaHoraFinal = Value
      End Set
   End Property

   Private _LoteProveedor As String
   Public Property LoteProveedor() As String
      Get
         Return _LoteProveedor
      End Get
      Set(ByVal Value As String)
         _LoteProveedor = Value
      End Set
   End Property

   Private _LoteFabricante As String
   Public Property LoteFabricante() As String
      Get
         Return _LoteFabricante
      End Get
      Set(ByVal Value As String)
         _LoteFabricante = Value
      End Set
   End Property

   ''' <summary>
   ''' Inserted but not included in the SELECT column list, so Selecciona does not return it.
   ''' </summary>
   Private _FechaCaducidad As Date
   Public Property FechaCaducidad() As Date
      Get
         Return _FechaCaducidad
      End Get
      Set(ByVal value As Date)
         _FechaCaducidad = value
      End Set
   End Property

   ' Duplica las comillas simples de un texto para la cadena SQL
   Private Function _FormateaTexto(ByVal Valor As String) As String
      ' A value such as a'b becomes a''b, so the quote stays inside the SQL literal instead of
      ' ending it.
      Return Replace(Valor, "'", "''")
   End Function

   ' Verifica que el ordenamiento use columnas de la consulta y un sentido ASC o DESC
   Private Function _OrdenValido(ByVal Campos As String, ByVal Tipo As String) As Boolean
      ' Whitelist of sortable names; FechaCaducidad is absent, so ordering by it falls back to the
      ' default order.
      Dim Columnas() As String = {"IDDocumentoMovimientoInterno", "IDDetalleMovimientoInterno", "IDBodega", "IDCompania", _
         "IDProducto", "IDMotivoAjuste", "IDClaseMotivoAjuste", "IDCentroCosto", "IDFilial", "IDMotivoControlCalidad", _
         "IDEstadoCalidad", "IDTipoTransaccion", "Cantidad", "FechaHora", "IDEstadoInterfaz", "DateTime", _
         "LoteProveedor", "LoteFabricante"}
      Dim sTipo As String = Tipo.Trim()
      ' The direction must be exactly ASC or DESC after trimming, in any letter case; "desc "
      ' passes, "DOWN" fails.
      If Not (String.Equals(sTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse _
              String.Equals(sTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
         Return False
      End If
      ' Every comma-separated name must match a whitelisted column after trimming; "IDBodega,
      ' Cantidad" passes, while "IDBodega;Cantidad" or a trailing comma leaves a segment that
      ' matches nothing and fails.
      For Each sCampo As String In Campos.Split(","c)
         Dim bEncontrado As Boolean = False
         For Each sColumna As String In Columnas
            If String.Equals(sCampo.Trim(), sColumna, StringComparison.OrdinalIgnoreCase) Then
               bEncontrado = True
               Exit For
            End If
         Next
         If Not bEncontrado Then
            Return False
         End If
      Next
      Return True
   End Function

   Private Sub _Agrega()
      Dim sSQL As String
      Dim MiBaseDeDatos As Object

      ' The object is late-bound, so EjecutaDB, Err and ErrorStr are resolved at run time.
      MiBaseDeDatos = TipoDB("strConnInterfaz")

      ' Insert en DB
      sSQL = "INSERT INTO MovimientoInternoExportacion (IDDocumentoMovimientoInterno,IDDetalleMovimientoInterno,"
      sSQL = sSQL & " IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,IDFilial,"
      sSQL = sSQL & " IDMotivoControlCalidad,IDEstadoCalidad,IDTipoTransaccion,Cantidad,FechaHora,IDEstadoInterfaz,DateTime,LoteProveedor,LoteFabricante, FechaCaducidad)"
      sSQL = sSQL & " VALUES ('"
      ' IDDocumentoMovimientoInterno must be set before Agrega, because ToString is called on it.
      sSQL = sSQL & _FormateaTexto(Me.IDDocumentoMovimientoInterno.ToString) & "',"
      sSQL = sSQL & Me.IDDetalleMovimientoInterno.ToString & ","
      sSQL = sSQL & Me.IDBodega.ToString & ","
      sSQL = sSQL & Me.IDCompania.ToString & ",'"
      sSQL = sSQL & _FormateaTexto(Me.IDProducto) & "',"
      ' Zero becomes NULL, so a real ID of 0 cannot be stored; the same holds for
      ' IDClaseMotivoAjuste and IDMotivoControlCalidad.
      sSQL = sSQL & IIf((Me.IDMotivoAjuste = 0), "NULL", Me.IDMotivoAjuste.ToString) + ","
      sSQL = sSQL & IIf((Me.IDClaseMotivoAjuste = 0), "NULL", Me.IDClaseMotivoAjuste.ToString) + ","
      ' In VB a String compared with Nothing is equal when it is Nothing or "", so both store
      ' NULL.
      sSQL = sSQL & IIf((Me.IDCentroCosto = Nothing), "NULL", ("'" & _FormateaTexto(Me.IDCentroCosto) & "'")) + ","
      sSQL = sSQL & IIf((Me.IDFilial = Nothing), "NULL", ("'" & _FormateaTexto(Me.IDFilial) & "'")) + ","
      sSQL = sSQL & IIf((Me.IDMotivoControlCalidad = 0), "NULL", Me.IDMotivoControlCalidad.ToString) + ",'"
      ' Always written as a quoted literal, never as NULL, unlike the other text IDs.
      sSQL = sSQL & _FormateaTexto(Me.IDEstadoCalidad) & "',"
      sSQL = sSQL & Me.IDTipoTransaccion.ToString & ","
      ' Invariant culture keeps the decimal point, so 12.5 is written as 12.5; a comma-decimal
      ' culture would give 12,5 and split it into two values.
      sSQL = sSQL & Me.Cantidad.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
      ' FechaHoraT feeds the FechaHora column, and the next value, FechaHora, feeds DateTime,
      ' matching the column order above.
      sSQL = sSQL & FormateaFechaHora(Me.FechaHoraT) & ","
      sSQL = sSQL & Me.IDEstadoInterfaz.ToString & ","
      sSQL = sSQL & FormateaFechaHora(Me.FechaHora) & ","
      ' Nothing and "" both become NULL here.
      If Me.LoteProveedor = Nothing Then
         sSQL = sSQL + "NULL,"
      Else
         sSQL = sSQL + "'" + _FormateaTexto(Me.LoteProveedor.ToString) + "',"
      End If
      If Me.LoteFabricante = Nothing Then
         sSQL = sSQL + "NULL,"
      Else
         sSQL = sSQL + "'" + _FormateaTexto(Me.LoteFabricante.ToString) + "',"
      End If
      ' An unset FechaCaducidad equals the Date default and is stored as NULL.
      If Me.FechaCaducidad = Nothing Then
         sSQL = sSQL + "NULL)"
      Else
         sSQL = sSQL + FormateaFechaHora(Me.FechaCaducidad) + ")"
      End If

      'Si es transaccion
      If _EsTransaccion Then
         ' Passing Comando makes the insert run through the caller's command, together with its
         ' other statements.
         MiBaseDeDatos.EjecutaDB(sSQL, Me.Comando)
      Else
         MiBaseDeDatos.EjecutaDB(sSQL)
      End If

      ' Error
      _Err = MiBaseDeDatos.Err
      _ErrorStr = MiBaseDeDatos.ErrorStr
   End Sub

   ''' <summary>
   ''' The chosen TipoEliminacion value decides the WHERE clause; only its two members build one.
   ''' </summary>
   Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
      Dim sSQL As String

      sSQL = "DELETE FROM MovimientoInternoExportacion"

      Select Case TipoEliminacion
         Case LORSANIX.MovimientoInternoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado
            ' Matches on IDEstadoInterfazCondicion, not IDEstadoInterfaz, so callers set the state
            ' to remove in the condition property.
            sSQL = sSQL & " WHERE IDDocumentoMovimientoInterno = '" & _FormateaTexto(Me.IDDocumentoMovimientoInterno) & "'"
            sSQL = sSQL & " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString

         Case LORSANIX.MovimientoInternoExportacion_Class.TipoEliminacion.CondicionFecha
            ' Strict less-than: rows whose DateTime equals FechaHora are kept.
            sSQL = sSQL & " WHERE DateTime < " & FormateaFecha(Me.FechaHora)
      End Select

      Return (sSQL)
   End Function

   ''' <summary>
   ''' Builds the DELETE for the given mode, runs it, then copies the error state.
   ''' </summary>
   Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
      Dim MiBaseDeDatos As Object
      Dim sSQL As String

      MiBaseDeDatos = TipoDB("strConnInterfaz")

      sSQL = _CreaCadenaEliminacion(TipoEliminacion)

      ' Once the object has been given a transaction command, deletions run through it.
      If _EsTransaccion Then
         MiBaseDeDatos.EjecutaDB(sSQL, Me.Comando)
      Else
         MiBaseDeDatos.EjecutaDB(sSQL)
      End If

      ' Error
      _Err = MiBaseDeDatos.Err
      _ErrorStr = MiBaseDeDatos.ErrorStr
   End Sub

   ''' <summary>
   ''' Both modes set IDEstadoInterfaz to the new value and filter on the old value held in
   ''' IDEstadoInterfazCondicion.
   ''' </summary>
   Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

      Dim sSQL As String

      sSQL = "UPDATE MovimientoInternoExportacion SET "

      Select Case TipoModificacion
         Case LORSANIX.MovimientoInternoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz
            sSQL = sSQL & " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
            ' With IDEstadoInterfazCondicion 0 and IDEstadoInterfaz 1, every row in state 0 moves
            ' to state 1.
            sSQL = sSQL & " WHERE IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
            ' In this mode the date bound is optional and is added only when FechaHora is set.
            If Me.FechaHora <> Nothing Then
               sSQL = sSQL & " AND DateTime >= " & FormateaFecha(Me.FechaHora)
            End If
         ' Narrows the change to one document, and always adds the DateTime bound regardless of
         ' whether FechaHora is set.
         Case LORSANIX.MovimientoInternoExportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha
            sSQL = sSQL & " IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
            sSQL = sSQL & " WHERE IDDocumentoMovimientoInterno = '" & _FormateaTexto(Me.IDDocumentoMovimientoInterno) & "'"
            sSQL = sSQL & " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
            sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(Me.FechaHora)
      End Select

      Return (sSQL)

   End Function

   ''' <summary>
   ''' Same run-and-copy-errors sequence as _Agrega and _Elimina, with SQL from
   ''' _CreaCadenaModificacion.
   ''' </summary>
   Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
      Dim sSQL As String
      Dim MiBaseDeDatos As Object

      MiBaseDeDatos = TipoDB("strConnInterfaz")

      ' Update en DB
      sSQL = _CreaCadenaModificacion(OpcionModifica)

      If _EsTransaccion Then
         MiBaseDeDatos.EjecutaDB(sSQL, Me.Comando)
      Else
         MiBaseDeDatos.EjecutaDB(sSQL)
      End If

      ' Error
      _Err = MiBaseDeDatos.Err
      _ErrorStr = MiBaseDeDatos.ErrorStr
   End Sub

   ''' <summary>
   ''' Always filters by document, then adds each optional filter only when its property is set;
   ''' every added filter is joined with AND.
   ''' </summary>
   Private Function _Selecciona() As DataSet
      Dim sSQL As String
      Dim MiBaseDeDatos As Object
      Dim MiDataSet As DataSet

      MiBaseDeDatos = TipoDB("strConnInterfaz")

      sSQL = "SELECT IDDocumentoMovimientoInterno,IDDetalleMovimientoInterno,"
      sSQL = sSQL & " IDBodega,IDCompania,IDProducto,IDMotivoAjuste,IDClaseMotivoAjuste,IDCentroCosto,IDFilial,"
      sSQL = sSQL & " IDMotivoControlCalidad,IDEstadoCalidad,IDTipoTransaccion,Cantidad,FechaHora,IDEstadoInterfaz,DateTime,LoteProveedor,LoteFabricante"
      sSQL = sSQL & " FROM MovimientoInternoExportacion"
      sSQL = sSQL & " WHERE IDDocumentoMovimientoInterno = '" & _FormateaTexto(Me.IDDocumentoMovimientoInterno) & "'"
      ' Zero means no state filter here, so rows in state 0 cannot be selected by state, unlike in
      ' updates and deletes, where 0 is used literally.
      If Me.IDEstadoInterfazCondicion <> 0 Then
         sSQL = sSQL & " AND IDEstadoInterfaz = " & Me.IDEstadoInterfazCondicion.ToString
      End If
      ' FechaHora and FechaHoraInicial are both lower bounds; when both are set, the later one
      ' decides the result.
      If Me.FechaHora <> Nothing Then
         sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(Me.FechaHora)
      End If
      If Me.FechaHoraInicial <> Nothing Then
         sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(Me.FechaHoraInicial)
      End If
      If Me.FechaHoraFinal <> Nothing Then
         sSQL = sSQL & " AND DateTime <= " & FormateaFechaHora(Me.FechaHoraFinal)
      End If
      ' Ordena por campos de acuerdo al indice creado.
      If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
         sSQL = sSQL & " ORDER BY IDDocumentoMovimientoInterno, IDDetalleMovimientoInterno, DateTime"
      ElseIf Not _OrdenValido(Me.CampoOrdena, Me.TipoOrdena) Then
         sSQL = sSQL & " ORDER BY IDDocumentoMovimientoInterno, IDDetalleMovimientoInterno, DateTime"
      Else
         ' Appended verbatim only after _OrdenValido passes; the direction binds to the last
         ' listed column, so "IDBodega, Cantidad" with DESC sorts only Cantidad descending.
         sSQL = sSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
      End If
      If _EsTransaccion Then
         ' Result rows come back in a table named MovimientoInternoExportacion inside the DataSet.
         MiDataSet = MiBaseDeDatos.SeleccionaDB(sSQL, "MovimientoInternoExportacion", Me.Comando)
      Else
         MiDataSet = MiBaseDeDatos.SeleccionaDB(sSQL, "MovimientoInternoExportacion")
      End If
      ' Error
      _Err = MiBaseDeDatos.Err
      _ErrorStr = MiBaseDeDatos.ErrorStr

      Return (MiDataSet)
   End Function

   ''' <summary>
   ''' Chooses whether the count is per document or per document and interface state.
   ''' </summary>
   Public Enum OpcionCuenta
      CuentaPorDocumento = 0
      CuentaPorDocumentoEstado = 1
   End Enum

   Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
      Dim sSQL As String

      Select Case OpcionCuenta
         Case OpcionCuenta.CuentaPorDocumento
            sSQL = "SELECT Count(*) AS nRegistros"
            sSQL = sSQL & " FROM MovimientoInternoExportacion"
            sSQL = sSQL & " WHERE IDDocumentoMovimientoInterno = '" & _FormateaTexto(Me.IDDocumentoMovimientoInterno) & "'"

         Case OpcionCuenta.CuentaPorDocumentoEstado
            sSQL = "SELECT Count(*) AS nRegistros"
            sSQL = sSQL & " FROM MovimientoInternoExportacion"
            sSQL = sSQL & " WHERE IDDocumentoMovimientoInterno = '" & _FormateaTexto(Me.IDDocumentoMovimientoInterno) & "'"
            ' Filters on IDEstadoInterfaz itself, not on IDEstadoInterfazCondicion as deletes,
            ' updates and selects do.
            sSQL = sSQL & " AND IDEstadoInterfaz = " & Me.IDEstadoInterfaz.ToString
      End Select

      Return (sSQL)
   End Function

   ''' <summary>
   ''' Runs the count query and returns nRegistros from the first row, or 0 when the query fails or
   ''' returns no rows.
   ''' </summary>
   Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
      Dim MiBaseDeDatos As Object
      Dim ds As DataSet
      Dim dt As DataTable

      Dim nRegistros As Integer = 0
      Dim sSQL As String

      MiBaseDeDatos = TipoDB("strConnInterfaz")
      'Construye query de consulta
      sSQL += _CreaCuentaCondicion(OpcionCuenta)

      If _EsTransaccion Then
         ds = MiBaseDeDatos.SeleccionaDB(sSQL, "DetalleIngresoExportacion", Me.Comando)
      Else
         ds = MiBaseDeDatos.SeleccionaDB(sSQL, "DetalleIngresoExportacion")
      End If

      ' _Err and _ErrorStr are always copied, as in the other operations. A failed query returns 0.
      _Err = MiBaseDeDatos.Err
      _ErrorStr = MiBaseDeDatos.ErrorStr
      ' The result table is read only when no error was reported.
      If Not MiBaseDeDatos.err Then

         dt = ds.Tables(0)

         If dt.Rows.Count > 0 Then
            ' A NULL count yields Nothing, which becomes 0 when assigned to the Integer.
            nRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
         End If
      Else
         _Err = MiBaseDeDatos.Err
         _ErrorStr = MiBaseDeDatos.ErrorStr
      End If

      ' Both objects are disposed once the count has been copied out; only the number is returned.
      If Not (ds Is Nothing) Then
         ds.Dispose()
         ds = Nothing
      End If
      If Not (dt Is Nothing) Then
         dt.Dispose()
         dt = Nothing
      End If

      ' The Integer count widens to the Double return type.
      Return nRegistros
   End Function

   ''' <summary>
   ''' Inserts one row from the current property values; check the copied error state afterwards.
   ''' </summary>
   Public Sub Agrega()
      _Agrega()
   End Sub

   ''' <summary>
   ''' Removes rows matching the chosen mode, reading IDDocumentoMovimientoInterno,
   ''' IDEstadoInterfazCondicion or FechaHora.
   ''' </summary>
   Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
      _Elimina(TipoEliminacion)
   End Sub

   ''' <summary>
   ''' Rewrites IDEstadoInterfaz on the rows matching the chosen mode.
   ''' </summary>
   Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
      _Modifica(TipoModificacion)
   End Sub

   ''' <summary>
   ''' Returns the DataSet built by _Selecciona with the current filters and ordering.
   ''' </summary>
   Public Function Selecciona() As DataSet
      Return _Selecciona()
   End Function

   ''' <summary>
   ''' Counts rows for the current document, optionally limited to IDEstadoInterfaz.
   ''' </summary>
   Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
      Return _CuentaPorCondicion(OpcionCuenta)
   End Function

   ''' <summary>
   ''' Selects the WHERE clause in _CreaCadenaEliminacion: by document and state, or by DateTime
   ''' earlier than FechaHora.
   ''' </summary>
   Public Enum TipoEliminacion
      CondicionPorDocumentoEstado = 0
      CondicionFecha = 1
   End Enum

   ''' <summary>
   ''' Selects the WHERE clause in _CreaCadenaModificacion: by state with an optional date, or by
   ''' document, state and date.
   ''' </summary>
   Public Enum TipoModificacion
      CondicionEstadoInterfaz = 0
      CondicionDoctoEdoIntFecha = 1
   End Enum

End Class
