' Maps rows of the DistribucionIngresoExportacion table to properties and builds SQL text for them
' by string concatenation, running it through the object returned by TipoDB("strConnInterfaz").
' Callers fill the key, quantity, state and date properties, then call Agrega, Elimina, Modifica,
' Selecciona or CuentaPorCondicion. Each public method delegates to a private twin that builds the
' statement, executes it and copies conn.Err and conn.ErrorStr into _Err and _ErrorStr. Setting
' Comando first makes every later statement run with that command, so several objects can share
' one transaction. The enumerations choose which properties become WHERE filters.
Imports Microsoft.VisualBasic
Imports System.Data

Public Class DistribucionIngresoExportacion_Class
    Inherits EntidadGenerica_Class

#Region " PROPIEDADES "

    'Variable que guarda el comando de actualizacion de una tabla ( Para transacciones)
    Private _Comando As Object
    ''' <summary>
    ''' Assigning a command also switches the object into transaction mode; nothing in this class
    ''' sets _EsTransaccion back to False, so it stays on for every later call on the same instance.
    ''' </summary>
    Property Comando() As Object
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
        Get
            Return _Comando
        End Get
    End Property
    'Variable que determina si se va a utilizar un bloque de transaccion o no
    Private _EsTransaccion As Boolean = False

    Private _IDDocumentoIngreso As String
    Property IDDocumentoIngreso() As String
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
        Get
            Return _IDDocumentoIngreso
        End Get
    End Property

    Private _IDDetalleIngreso As Integer
    Property IDDetalleIngreso() As Integer
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
        Get
            Return _IDDetalleIngreso
        End Get
    End Property

    Private _IDDestino As String
    Property IDDestino() As String
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
        Get
            Return _IDDestino
        End Get
    End Property

    Private _IDBodega As Long
    Property IDBodega() As Long
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
        Get
            Return _IDBodega
        End Get
    End Property

    Private _LoteFabricante As String
    Property LoteFabricante() As String
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
        Get
            Return _LoteFabricante
        End Get
    End Property

    Private _LoteProveedor As String
    Property LoteProveedor() As String
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
        Get
            Return _LoteProveedor
        End Get
    End Property

    ''' <summary>
    ''' This field backs CantidadRecibida, while _CantidadPedida declared below backs
    ''' CantidadPedida.
    ''' </summary>
    Private _CantidadRecibida As Double
    ''' <summary>
    ''' The value is rounded to nDECIMALES places when stored and again when read.
    ''' </summary>
    Property CantidadPedida() As Double
        Set(ByVal Value As Double)
            _CantidadPedida = Math.Round(Value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadPedida, nDECIMALES)
        End Get
    End Property

    Private _CantidadPedida As Double
    Property CantidadRecibida() As Double
        Set(ByVal Value As Double)
            _CantidadRecibida = Math.Round(Value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadRecibida, nDECIMALES)
        End Get
    End Property

    Private _CantidadAduana As Double
    Property CantidadAduana() As Double
        Set(ByVal Value As Double)
            _CantidadAduana = Math.Round(Value, nDECIMALES)
        End Set
        Get
            Return Math.Round(_CantidadAduana, nDECIMALES)
        End Get
    End Property

    Private _IDEstadoInterfaz As Integer
    Property IDEstadoInterfaz() As Integer
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
        Get
            Return _IDEstadoInterfaz
        End Get
    End Property

    ''' <summary>
    ''' Kept apart from IDEstadoInterfaz so an update can filter on the old state (this value) while
    ''' writing the new one (IDEstadoInterfaz).
    ''' </summary>
    Private _IDEstadoInterfazCondicion As Integer
    Property IDEstadoInterfazCondicion() As Integer
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
        Get
            Return _IDEstadoInterfazCondicion
        End Get
    End Property

    ''' <summary>
    ''' Written to the DateTime column and used as a date filter; left unset it equals Nothing
    ''' (DateTime.MinValue), which several builders test to skip the date condition.
    ''' </summary>
    Private _FechaHora As DateTime
    Property FechaHora() As DateTime
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
        Get
            Return _FechaHora
        End Get
    End Property

    Private _FechaHoraInicial As DateTime
    Property FechaHoraInicial() As DateTime
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
        Get
            Return _FechaHoraInicial
        End Get
    End Property

    Private _FechaHoraFinal As DateTime
    Property FechaHoraFinal() As DateTime
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
        Get
            Return _FechaHoraFinal
        End Get
    End Property
#End Region

#Region "ENUMERACIONES"
    ''' <summary>
    ''' Each member picks the WHERE clause built in _CreaCadenaEliminacion: by document and state,
    ''' by document, detail line and state, or by rows dated before FechaHora.
    ''' </summary>
    Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionPorDocumentoDetEstado
        CondicionFecha
    End Enum
    ''' <summary>
    ''' Selects how _CreaCadenaModificacion filters the rows whose IDEstadoInterfaz it overwrites.
    ''' </summary>
    Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum
    Enum OpcionCuenta
        CuentaPorDocumentoEstado
    End Enum

#End Region
#Region "METODOS PRIVADOS"
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function _Escapa(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Checks a caller-supplied sort before it is spliced into ORDER BY: every comma-separated
    ''' name, trimmed, must match a listed column ignoring case, and the direction must be ASC or
    ''' DESC after trimming. "idbodega, DateTime" with " desc" returns True; "IDBodega Precio" fails
    ''' because the whole piece must equal a column name.
    ''' </summary>
    Private Shared Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        Dim columnas() As String = {"IDDocumentoIngreso", "IDDetalleIngreso", "IDDestino", "IDBodega", "LoteFabricante", _
                                    "LoteProveedor", "CantidadPedida", "CantidadRecibida", "CantidadAduana", "IDEstadoInterfaz", "DateTime"}
        If String.IsNullOrEmpty(Campo) OrElse String.IsNullOrEmpty(Tipo) Then Return False
        Dim direccion As String = Tipo.Trim().ToUpperInvariant()
        If direccion <> "ASC" AndAlso direccion <> "DESC" Then Return False
        For Each parte As String In Campo.Split(","c)
            Dim nombre As String = parte.Trim()
            If Not Array.Exists(columnas, Function(c) String.Equals(c, nombre, StringComparison.OrdinalIgnoreCase)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds one INSERT from the current properties and runs it, inside Comando's transaction when
    ''' one was set.
    ''' </summary>
    Private Sub _Agrega()
        Dim conn As Object = TipoDB("strConnInterfaz")
        Dim cSQL As String

        cSQL = "INSERT INTO DistribucionIngresoExportacion (IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega,"
        cSQL = cSQL & " LoteFabricante,LoteProveedor, CantidadPedida, CantidadRecibida, CantidadAduana,IDEstadoInterfaz,DateTime)"
        cSQL = cSQL & " VALUES ('" & _Escapa(IDDocumentoIngreso) & "',"
        cSQL = cSQL & IDDetalleIngreso.ToString & ",'"
        cSQL = cSQL & _Escapa(IDDestino) & "',"
        cSQL = cSQL & IDBodega.ToString & ","
        ' A lot equal to Nothing is written as SQL NULL instead of a quoted literal.
        cSQL = cSQL & IIf(LoteFabricante = Nothing, "NULL", "'" & _Escapa(LoteFabricante) & "'") & ","
        cSQL = cSQL & IIf(LoteProveedor = Nothing, "NULL", "'" & _Escapa(LoteProveedor) & "'") & ","
        cSQL = cSQL & CantidadPedida.ToString & ","
        ' For a Double, Nothing compares equal to 0, so a received or customs quantity of 0 is
        ' stored as NULL, while CantidadPedida is always written as a number.
        cSQL = cSQL & IIf(CantidadRecibida = Nothing, "NULL", CantidadRecibida.ToString) & ","
        cSQL = cSQL & IIf(CantidadAduana = Nothing, "NULL", CantidadAduana.ToString) & ","
        cSQL = cSQL & IDEstadoInterfaz.ToString & ","
        cSQL = cSQL & FormateaFechaHora(FechaHora) & ")"

        ' Same pattern in every executor: with a transaction command the statement joins it,
        ' otherwise the connection object runs it alone; the error state is copied afterwards
        ' either way.
        If _EsTransaccion = True Then
            conn.EjecutaDB(cSQL, Comando)
        Else
            conn.EjecutaDB(cSQL)
        End If

        _Err = conn.Err
        _ErrorStr = conn.ErrorStr
    End Sub

    ''' <summary>
    ''' Only builds the DELETE text; the chosen case decides which properties must be set
    ''' beforehand.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim cSQL As String = "DELETE FROM DistribucionIngresoExportacion"

        Select Case TipoEliminacion
            Case DistribucionIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoEstado

                cSQL = cSQL & " WHERE IDDocumentoIngreso = '" & _Escapa(IDDocumentoIngreso) & "'"
                cSQL = cSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' FechaHora left at its default adds no time filter, so all rows of that document
                ' in that state are deleted.
                If FechaHora <> Nothing Then
                    cSQL = cSQL & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If
            Case DistribucionIngresoExportacion_Class.TipoEliminacion.CondicionPorDocumentoDetEstado
                cSQL = cSQL & " WHERE IDDocumentoIngreso = '" & _Escapa(IDDocumentoIngreso) & "'"
                cSQL = cSQL & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                cSQL = cSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                If FechaHora <> Nothing Then
                    cSQL = cSQL & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If

            ' Uses FormateaFecha rather than FormateaFechaHora and a strict less-than, so rows
            ' dated before FechaHora go regardless of document or state.
            Case DistribucionIngresoExportacion_Class.TipoEliminacion.CondicionFecha
                cSQL = cSQL & " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        Return cSQL
    End Function

    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim conn As Object = TipoDB("strConnInterfaz")
        Dim cSQL As String

        cSQL = _CreaCadenaEliminacion(TipoEliminacion)
        If _EsTransaccion = True Then
            conn.EjecutaDB(cSQL, Comando)
        Else
            conn.EjecutaDB(cSQL)
        End If

        _Err = conn.Err
        _ErrorStr = conn.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites IDEstadoInterfaz on rows matching IDEstadoInterfazCondicion; with condition 1 and
    ''' IDEstadoInterfaz 2, matching rows in state 1 become state 2.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String
        Dim cSQL As String = "UPDATE DistribucionIngresoExportacion SET "

        Select Case TipoModificacion

            Case DistribucionIngresoExportacion_Class.TipoModificacion.CondicionEstadoInterfaz
                cSQL = cSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                cSQL = cSQL & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' The date bound is optional here, but CondicionDoctoEdoIntFecha always adds it,
                ' so that case needs FechaHora set.
                If FechaHora <> Nothing Then
                    cSQL = cSQL & " AND DateTime >= " & FormateaFecha(FechaHora)
                End If
            Case DistribucionIngresoExportacion_Class.TipoModificacion.CondicionDoctoEdoIntFecha
                cSQL = cSQL & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                cSQL = cSQL & " WHERE IDDocumentoIngreso = '" & _Escapa(IDDocumentoIngreso) & "'"
                cSQL = cSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                cSQL = cSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        End Select
        Return cSQL
    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim conn As Object = TipoDB("strConnInterfaz")
        Dim cSQL As String

        cSQL = _CreaCadenaModificacion(OpcionModifica)
        If _EsTransaccion = True Then
            conn.EjecutaDB(cSQL, Comando)
        Else
            conn.EjecutaDB(cSQL)

        End If


        _Err = conn.Err
        _ErrorStr = conn.ErrorStr
    End Sub


    ''' <summary>
    ''' Reads the rows of one document detail line from FechaHora onward; the DateTime bound is
    ''' always applied, so an unset FechaHora compares against the minimum date.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim conn As Object = TipoDB("strConnInterfaz")
        Dim cSQL As String

        cSQL = "SELECT IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, LoteFabricante, LoteProveedor,"
        cSQL = cSQL & " CantidadPedida, CantidadRecibida, CantidadAduana, IDEstadoInterfaz, DateTime"
        cSQL = cSQL & " FROM DistribucionIngresoExportacion"
        cSQL = cSQL & " WHERE IDDocumentoIngreso = '" & _Escapa(IDDocumentoIngreso) & "'"
        cSQL = cSQL & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
        cSQL = cSQL & " AND DateTime >= " & FormateaFechaHora(FechaHora)
        ' An Integer equal to Nothing is 0, so a condition state of 0 adds no state filter and
        ' rows in every state are returned.
        If IDEstadoInterfazCondicion <> Nothing Then
            cSQL = cSQL & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        End If

        ' The default order applies when either sort property is empty or fails _OrdenValido; only
        ' a validated pair is concatenated.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            cSQL = cSQL & " ORDER BY IDDocumentoIngreso, IDDetalleIngreso, IDDestino, IDBodega, DateTime"
        Else
            cSQL = cSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion = True Then
            _Selecciona = conn.SeleccionaDB(cSQL, "DistribucionIngresoExportacion", Comando)
        Else
            _Selecciona = conn.SeleccionaDB(cSQL, "DistribucionIngresoExportacion")
        End If
        _Err = conn.Err
        _ErrorStr = conn.ErrorStr
    End Function

    ''' <summary>
    ''' Only CuentaPorDocumentoEstado has a query; any other value yields Nothing. This case filters
    ''' on IDEstadoInterfaz itself, not on IDEstadoInterfazCondicion.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Select Case OpcionCuenta
            Case DistribucionIngresoExportacion_Class.OpcionCuenta.CuentaPorDocumentoEstado
                Dim ssql As String
                ssql = "SELECT Count(*) AS nRegistros"
                ssql = ssql & " FROM DistribucionIngresoExportacion"
                ssql = ssql & " WHERE IDDocumentoIngreso = '" & _Escapa(IDDocumentoIngreso) & "'"
                ssql = ssql & " AND IDDetalleIngreso = " & IDDetalleIngreso.ToString
                ssql = ssql & " AND IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                If FechaHora <> Nothing Then
                    ssql = ssql & " AND DateTime = " & FormateaFechaHora(FechaHora)
                End If
                Return ssql
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the count query and reads nRegistros from the first row; a NULL value, no rows or a
    ''' failed query all leave the result at 0, and the error is recorded only in the failure
    ''' branch.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim mRegistros As Integer = 0
        Dim conn As Object = TipoDB("strConnInterfaz")

        Dim cSQL As String
        cSQL += _CreaCuentaCondicion(OpcionCuenta)

        Dim dsDatos As DataSet
        Dim dtDatos As DataTable
        If _EsTransaccion Then
            dsDatos = conn.SeleccionaDB(cSQL, "DistribucionIngresoExportacion", Comando)
        Else
            dsDatos = conn.SeleccionaDB(cSQL, "DistribucionIngresoExportacion")
        End If
        If Not conn.err Then
            dtDatos = dsDatos.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which converts to 0 when stored in the Integer.
                mRegistros = IIf(dtDatos.Rows(0).IsNull("nRegistros"), Nothing, dtDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = conn.Err
            _ErrorStr = conn.ErrorStr
        End If

        ' The DataSet and its table are disposed here because only the count leaves the method.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        If Not dtDatos Is Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

        Return mRegistros

    End Function

#End Region

#Region "METODOS PUBLICOS"
    ''' <summary>
    ''' Public methods only forward to the private implementations, so the SQL rules live in the
    ''' matching private method.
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
        Selecciona = _Selecciona()
    End Function

    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        CuentaPorCondicion = _CuentaPorCondicion(OpcionCuenta)
    End Function

#End Region
End Class
