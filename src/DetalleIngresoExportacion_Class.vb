' Reads and writes rows of the DetalleIngresoExportacion table through the strConnInterfaz
' connection; each public method forwards to a private one that builds a SQL string from the
' object's properties and runs it through the late-bound database object returned by TipoDB.
' Callers fill the properties first, and the same properties serve both as values to insert and as
' filter conditions, with an empty string or Date.MinValue leaving a filter out. Assigning Comando
' makes every later statement run on that command, so a series of calls can share one transaction.
' After each call the database object's error flag and message are copied into _Err and _ErrorStr,
' which callers read to detect failure.
Option Strict Off
Option Explicit On


Public Class DetalleIngresoExportacion_Class
    Inherits DetalleIngresoGenerica_Class

    ''' <summary>
    ''' Chooses the WHERE clause built by _CreaCadenaEliminacion: one document's rows in a given
    ''' interface state, or rows of any document older than a date.
    ''' </summary>
    Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum

    ''' <summary>
    ''' Chooses the UPDATE built by _CreaCadenaModificacion; both set IDEstadoInterfaz on rows
    ''' matched by IDEstadoInterfazCondicion, the second also by document with a DateTime lower
    ''' bound.
    ''' </summary>
    Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum

    ''' <summary>
    ''' Chooses the count query; the second adds a match on IDEstadoInterfaz itself, not on
    ''' IDEstadoInterfazCondicion.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorDocumento
        CuentaPorDocumentoEstado
    End Enum


#Region "Atributos"
    'Variables
    Private _Comando As Object

    ''' <summary>
    ''' Turns True once Comando is assigned and is never reset, so every later statement of this
    ''' instance goes through that command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDEstadoCalidad As String
    Private _IDRecepcionTransporte As String
    Private _DocumentoReferencia As String
    Private _CantidadPedidaOri As Double
    Private _CantidadRecibidaOri As Double
    ''' <summary>
    ''' IDEstadoInterfaz is the value written by Agrega and Modifica, while
    ''' IDEstadoInterfazCondicion is the state rows must already have to be matched by the delete,
    ''' update and select filters.
    ''' </summary>
    Private _IDEstadoInterfaz As Integer
    Private _IDEstadoInterfazCondicion As Integer
    ''' <summary>
    ''' FechaHora is the DateTime stored on insert and, when not Date.MinValue, a filter whose
    ''' operator differs by query: equals for counts and document deletes, less than for date
    ''' deletes, at least for updates and selects.
    ''' </summary>
    Private _FechaHora As Date
    ''' <summary>
    ''' Optional inclusive range used only by Selecciona; Date.MinValue leaves that end open.
    ''' </summary>
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

#End Region


#Region "Propiedades"

    Property Comando() As Object
        Get
            Comando = _Comando
        End Get

        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get

        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get

        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Property IDRecepcionTransporte() As String
        Get
            IDRecepcionTransporte = _IDRecepcionTransporte
        End Get

        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property

    Property DocumentoReferencia() As String
        Get
            DocumentoReferencia = _DocumentoReferencia
        End Get

        Set(ByVal Value As String)
            _DocumentoReferencia = Value
        End Set
    End Property

    Property CantidadPedidaOri() As Double
        Get
            ' Rounded to nDECIMALES places both on set and on get, so the value Agrega writes
            ' carries that precision.
            CantidadPedidaOri = System.Math.Round(_CantidadPedidaOri, nDECIMALES)
        End Get

        Set(ByVal Value As Double)
            _CantidadPedidaOri = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Property CantidadRecibidaOri() As Double
        Get
            CantidadRecibidaOri = System.Math.Round(_CantidadRecibidaOri, nDECIMALES)
        End Get

        Set(ByVal Value As Double)
            _CantidadRecibidaOri = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Property IDEstadoInterfaz() As Integer
        Get
            IDEstadoInterfaz = _IDEstadoInterfaz
        End Get

        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Property IDEstadoInterfazCondicion() As Integer
        Get
            IDEstadoInterfazCondicion = _IDEstadoInterfazCondicion
        End Get

        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    Property FechaHora() As Date
        Get
            FechaHora = _FechaHora
        End Get

        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Property FechaHoraInicial() As Date
        Get
            FechaHoraInicial = _FechaHoraInicial
        End Get

        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Property FechaHoraFinal() As Date
        Get
            FechaHoraFinal = _FechaHoraFinal
        End Get

        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property


#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Builds one INSERT whose column list and VALUES list must stay in the same order; text passes
    ''' through _Texto, and numbers use the invariant culture so a decimal point, not a comma,
    ''' reaches SQL.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim sSQL As String

        sSQL = "INSERT INTO DetalleIngresoExportacion (IDDocumentoIngreso,IDDetalleIngreso,IDCompania,IDProducto,"
        sSQL = sSQL & " IDEstadoIngreso,IDBodega,IDEstadoCalidad,IDRecepcionTransporte,DocumentoReferencia, DocumentoAlternativo,"
        sSQL = sSQL & " LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,"
        sSQL = sSQL & " FechaCaducidad,CantidadImportada,CantidadPedida,CantidadRecibida,CantidadAduana,"
        sSQL = sSQL & " CantidadPedidaOri,CantidadRecibidaOri,Precio,Costo,"
        sSQL = sSQL & " Importe,IVA,IEPS,Observacion,Nota1,Nota2, IDEstadoInterfaz, DateTime)"
        sSQL = sSQL & " VALUES ("
        sSQL = sSQL & _Texto(IDDocumentoIngreso) & ","
        sSQL = sSQL & IDDetalleIngreso.ToString & ","
        sSQL = sSQL & IDCompania.ToString & ","
        sSQL = sSQL & _Texto(IDProducto) & ","
        sSQL = sSQL & IDEstadoIngreso.ToString & ","
        sSQL = sSQL & IDBodega.ToString & ","
        sSQL = sSQL & _Texto(IDEstadoCalidad) & ","
        ' Comparing a String to Nothing in VB is also true for an empty string, so both unset and
        ' empty text are written as NULL.
        sSQL = sSQL & IIf(IDRecepcionTransporte = Nothing, "NULL", _Texto(IDRecepcionTransporte)) + ","
        sSQL = sSQL & IIf(DocumentoReferencia = Nothing, "NULL", _Texto(DocumentoReferencia)) + ","
        sSQL = sSQL & IIf(DocumentoAlternativo = Nothing, "NULL", _Texto(DocumentoAlternativo)) + ","
        sSQL = sSQL & IIf(LoteFabricante = Nothing, "NULL", _Texto(LoteFabricante)) + ","
        sSQL = sSQL & IIf(LoteProveedor = Nothing, "NULL", _Texto(LoteProveedor)) + ","
        sSQL = sSQL & IIf(FacturaOriginal = Nothing, "NULL", _Texto(FacturaOriginal)) + ","
        ' For numbers and dates Nothing means 0 or Date.MinValue, so a zero amount or an unset
        ' date is stored as NULL; for example Precio 0 writes NULL, not 0.
        sSQL = sSQL & IIf(NumeroPartidaOriginal = Nothing, "NULL", NumeroPartidaOriginal.ToString) + ","
        sSQL = sSQL & IIf(FechaFactura = Nothing, "NULL", FormateaFecha(FechaFactura)) + ","
        sSQL = sSQL & IIf(FechaCaducidad = Nothing, "NULL", FormateaFecha(FechaCaducidad)) + ","
        sSQL = sSQL & IIf(CantidadImportada = Nothing, "NULL", CantidadImportada.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & CantidadPedida.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        ' Unlike the other quantities, a zero received or customs quantity is written as 0 rather
        ' than NULL, and CantidadPedida is always written as its number.
        sSQL = sSQL & IIf(CantidadRecibida = Nothing, "0", CantidadRecibida.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(CantidadAduana = Nothing, "0", CantidadAduana.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(CantidadPedidaOri = Nothing, "NULL", CantidadPedidaOri.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(CantidadRecibidaOri = Nothing, "NULL", CantidadRecibidaOri.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(Precio = Nothing, "NULL", Precio.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(Costo = Nothing, "NULL", Costo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(Importe = Nothing, "NULL", Importe.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(IVA = Nothing, "NULL", IVA.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(IEPS = Nothing, "NULL", IEPS.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        sSQL = sSQL & IIf(Observacion = Nothing, "NULL", _Texto(Observacion)) + ","
        sSQL = sSQL & IIf(Nota1 = Nothing, "NULL", _Texto(Nota1)) + ","
        sSQL = sSQL & IIf(Nota2 = Nothing, "NULL", _Texto(Nota2)) + ","
        sSQL = sSQL & IDEstadoInterfaz.ToString & ","
        sSQL = sSQL & FormateaFechaHora(FechaHora) & ")"

        'Ejecuta la instrucción SQL
        If _EsTransaccion Then
            ' With a Comando assigned the statement joins that command; otherwise the database
            ' object runs it on its own.
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Wraps text in single quotes and doubles any embedded ones, so it's becomes 'it''s'.
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        Return "'" & Replace(Valor, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Accepts the requested sort only when TipoOrdena is ASC or DESC in any letter case and every
    ''' comma-separated, trimmed name in CampoOrdena is one of the table's columns; "Precio, Costo"
    ''' with "desc" passes, while "Precio," fails because its blank second entry matches no column.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim Campos() As String = {"IDDocumentoIngreso", "IDDetalleIngreso", "IDCompania", "IDProducto", _
            "IDEstadoIngreso", "IDBodega", "IDEstadoCalidad", "IDRecepcionTransporte", "DocumentoReferencia", "DocumentoAlternativo", _
            "LoteFabricante", "LoteProveedor", "FacturaOriginal", "NumeroPartidaOriginal", "FechaFactura", _
            "FechaCaducidad", "CantidadImportada", "CantidadPedida", "CantidadRecibida", "CantidadAduana", _
            "CantidadPedidaOri", "CantidadRecibidaOri", "Precio", "Costo", _
            "Importe", "IVA", "IEPS", "Observacion", "Nota1", "Nota2", "IDEstadoInterfaz", "DateTime"}
        Dim Tipo As String = CStr(TipoOrdena).Trim()

        If Not (String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            Return False
        End If
        For Each Campo As String In CStr(CampoOrdena).Split(","c)
            Dim Encontrado As Boolean = False
            For Each Nombre As String In Campos
                If String.Equals(Campo.Trim(), Nombre, StringComparison.OrdinalIgnoreCase) Then
                    Encontrado = True
                End If
            Next
            If Not Encontrado Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns the DELETE text for the chosen mode; a value matching neither Case leaves the
    ''' statement with no WHERE clause, covering the whole table.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim sSQL As String

        sSQL = "DELETE FROM DetalleIngresoExportacion"

        Select Case TipoEliminacion
            Case DetalleIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado
                sSQL = sSQL & " WHERE IDDocumentoIngreso = " & _Texto(IDDocumentoIngreso)
                sSQL = sSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Transport reception and exact DateTime narrow the delete only when they are set.
                If IDRecepcionTransporte <> Nothing Then
                    sSQL = sSQL & " AND IDRecepcionTransporte = " & _Texto(IDRecepcionTransporte)
                End If
                If FechaHora <> System.DateTime.MinValue Then
                    sSQL = sSQL & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

            Case DetalleIngresoExportacion_Class.TipoEliminacion.CondicionFecha
                ' Removes rows of every document whose DateTime is earlier than FechaHora,
                ' formatted here by FormateaFecha rather than FormateaFechaHora.
                sSQL = sSQL & " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        _CreaCadenaEliminacion = sSQL
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim sSQL As String

        sSQL = _CreaCadenaEliminacion(TipoEliminacion)

        'Ejecuta la instrucción SQL
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Both modes move rows currently in IDEstadoInterfazCondicion to the state in
    ''' IDEstadoInterfaz.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim sSQL As String

        sSQL = "UPDATE DetalleIngresoExportacion SET "
        Select Case TipoModificacion
            Case DetalleIngresoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz
                sSQL = sSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                ' This mode has no document filter, so it updates matching rows across all
                ' documents; FechaHora, when set, keeps only rows on or after it.
                sSQL = sSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                If FechaHora <> System.DateTime.MinValue Then
                    sSQL = sSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If

            Case DetalleIngresoExportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha
                sSQL = sSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                sSQL = sSQL & " WHERE IDDocumentoIngreso = " & _Texto(IDDocumentoIngreso)
                sSQL = sSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Here the DateTime bound is always added, even when FechaHora is Date.MinValue.
                sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End Select

        _CreaCadenaModificacion = sSQL
    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim sSQL As String

        sSQL = _CreaCadenaModificacion(OpcionModifica)

        'Ejecuta la instrucción SQL
        If _EsTransaccion Then
            DB.EjecutaDB(sSQL, Comando)
        Else
            DB.EjecutaDB(sSQL)
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds a SELECT of one document's rows, adding each optional filter only when its property
    ''' is set, then an ORDER BY, and returns the DataSet whose table is named
    ''' DetalleIngresoExportacion.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object = TipoDB("strConnInterfaz")
        Dim sSQL As String

        sSQL = "SELECT  IDDocumentoIngreso,IDDetalleIngreso,IDCompania,IDProducto,"
        sSQL = sSQL & " IDEstadoIngreso,IDBodega,IDEstadoCalidad,IDRecepcionTransporte,DocumentoReferencia, DocumentoAlternativo,"
        sSQL = sSQL & " LoteFabricante,LoteProveedor,FacturaOriginal,NumeroPartidaOriginal,FechaFactura,"
        sSQL = sSQL & " FechaCaducidad,CantidadImportada,CantidadPedida,CantidadRecibida,CantidadAduana,"
        sSQL = sSQL & " CantidadPedidaOri,CantidadRecibidaOri,Precio, Costo,"
        sSQL = sSQL & " Importe, IVA, IEPS, Observacion, Nota1, Nota2, IDEstadoInterfaz, DateTime"
        sSQL = sSQL & " FROM DetalleIngresoExportacion"

        sSQL = sSQL & " WHERE IDDocumentoIngreso = " & _Texto(IDDocumentoIngreso)
        If IDRecepcionTransporte <> Nothing Then
            sSQL = sSQL & " AND IDRecepcionTransporte = " & _Texto(IDRecepcionTransporte)
        End If
        ' With Option Strict Off the Integer converts to Boolean, so any nonzero state adds the
        ' filter and 0 means no state filter.
        If IDEstadoInterfazCondicion Then
            sSQL = sSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If
        ' FechaHora and FechaHoraInicial both add a lower bound; when both are set, the later one
        ' decides.
        If FechaHora <> System.DateTime.MinValue Then
            sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End If
        If FechaHoraInicial <> System.DateTime.MinValue Then
            sSQL = sSQL & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)
        End If
        If FechaHoraFinal <> System.DateTime.MinValue Then
            sSQL = sSQL & " AND DateTime <= " & FormateaFechaHora(FechaHoraFinal)
        End If

        ' Or evaluates both emptiness checks, then OrElse skips _OrdenValido when either is empty;
        ' a missing or rejected sort falls back to document, detail and DateTime. Only validated
        ' text reaches the concatenation below: "Precio, Costo" with "DESC" gives ORDER BY Precio,
        ' Costo DESC, where SQL applies DESC only to Costo.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido() Then
            sSQL = sSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, DateTime"
        Else
            sSQL = sSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        'Trae el DataSet
        If _EsTransaccion Then
            _Selecciona = DB.SeleccionaDB(sSQL, "DetalleIngresoExportacion", Comando)
        Else
            _Selecciona = DB.SeleccionaDB(sSQL, "DetalleIngresoExportacion")
        End If
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Function

    ''' <summary>
    ''' Loads into this object the IDDocumentoIngreso, IDDetalleIngreso and DateTime of the first
    ''' row Selecciona returns under the current filters and order; with the default order that is
    ''' the lowest detail and earliest DateTime. Because FechaHora is overwritten, a later
    ''' Selecciona on the same instance filters from that DateTime onward.
    ''' </summary>
    Private Sub _SeleccionaFechaHora()
        Dim DataSet As DataSet
        Dim DataTable As DataTable

        DataSet = _Selecciona()
        If Not _Err Then
            DataTable = DataSet.Tables(0)
            If DataTable.Rows.Count > 0 Then
                IDDocumentoIngreso = DataTable.Rows(0).Item("IDDocumentoIngreso")
                IDDetalleIngreso = DataTable.Rows(0).Item("IDDetalleIngreso")
                FechaHora = DataTable.Rows(0).Item("DateTime")
            Else
                ' An empty result is reported through _Err and _ErrorStr and leaves the properties
                ' unchanged.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngresoExportacion para el IDDocumentoIngreso " & IDDocumentoIngreso & " y IDDetalleIngreso " & IDDetalleIngreso.ToString
            End If
        End If
        ' DataTable stays Nothing when the query failed, which these checks allow for.
        If DataSet IsNot Nothing Then
            DataSet.Dispose()
            DataSet = Nothing
        End If
        If DataTable IsNot Nothing Then
            DataTable.Dispose()
            DataTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Both modes count one document's rows, narrowed by transport reception and exact DateTime
    ''' when set; the second also requires IDEstadoInterfaz itself, not the condition property.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim sSQL As String

        Select Case OpcionCuenta
            Case DetalleIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumento
                sSQL = "SELECT Count(*) AS nRegistros"
                sSQL = sSQL & " FROM DetalleIngresoExportacion"
                sSQL = sSQL & " WHERE IDDocumentoIngreso = " & _Texto(IDDocumentoIngreso)
                If IDRecepcionTransporte <> Nothing Then
                    sSQL = sSQL & " AND IDRecepcionTransporte = " & _Texto(IDRecepcionTransporte)
                End If
                If FechaHora <> System.DateTime.MinValue Then
                    sSQL = sSQL & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

            Case DetalleIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado
                sSQL = "SELECT Count(*) AS nRegistros"
                sSQL = sSQL & " FROM DetalleIngresoExportacion"
                sSQL = sSQL & " WHERE IDDocumentoIngreso = " & _Texto(IDDocumentoIngreso)
                sSQL = sSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                If IDRecepcionTransporte <> Nothing Then
                    sSQL = sSQL & " AND IDRecepcionTransporte = " & _Texto(IDRecepcionTransporte)
                End If
                If FechaHora <> System.DateTime.MinValue Then
                    sSQL = sSQL & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

        End Select

        _CreaCuentaCondicion = sSQL
    End Function

    ''' <summary>
    ''' Returns 0 when the query fails or the count is NULL.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim DB As Object
        Dim CuentaDataSet As DataSet
        Dim CuentaDataTable As DataTable
        Dim nRegistros As Integer = 0
        Dim sSQL As String

        DB = TipoDB("strConnInterfaz")

        ' sSQL starts as Nothing, which concatenates as an empty string, so this is just the built
        ' query.
        sSQL = sSQL & _CreaCuentaCondicion(OpcionCuenta)

        'Trae el DataSet
        If _EsTransaccion Then
            CuentaDataSet = DB.SeleccionaDB(sSQL, "DetalleIngresoExportacion", Comando)
        Else
            CuentaDataSet = DB.SeleccionaDB(sSQL, "DetalleIngresoExportacion")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not DB.err Then
            CuentaDataTable = CuentaDataSet.Tables(0)
            If CuentaDataTable.Rows.Count > 0 Then
                ' A NULL count goes through IIf as Nothing, which becomes 0 in the Integer.
                nRegistros = IIf(CuentaDataTable.Rows(0).IsNull("nRegistros"), Nothing, CuentaDataTable.Rows(0).Item("nRegistros"))
            End If
        End If
        If CuentaDataSet IsNot Nothing Then
            CuentaDataSet.Dispose()
            CuentaDataSet = Nothing
        End If
        If CuentaDataTable IsNot Nothing Then
            CuentaDataTable.Dispose()
            CuentaDataTable = Nothing
        End If
        ' The Integer count is widened to the Double return type.
        _CuentaPorCondicion = nRegistros
    End Function


#End Region

#Region "Metodos Publicos"

    ''' <summary>
    ''' Public members only forward to their private counterparts, where the SQL, the transaction
    ''' choice and the error copying happen.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' After a success FechaHora holds the found row's DateTime, so a following Elimina with
    ''' CondicionPorDocumentoEstado matches that exact moment.
    ''' </summary>
    Public Sub SeleccionaFechaHora()
        _SeleccionaFechaHora()
    End Sub

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
#End Region


End Class
