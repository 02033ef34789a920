' Builds and runs SQL against the PasilloSurtidoImportacion table in the interface database,
' following the same set-properties-then-call pattern: Elimina, Modifica and Selecciona each
' delegate to a private method that builds the statement and copies the connection's Err and
' ErrorStr into inherited fields. Assigning Comando switches the instance into transactional mode.
' From then on, updates and selects pass that command to the connection, while deletes do not.
' Selecciona always filters on FechaHora and adds further filters only for non-zero values.
Imports System.Text.RegularExpressions

Public Class PasilloSurtidoImportacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' _Comando holds the command handed to the connection. _EsTransaccion becomes True the first
    ''' time Comando is assigned, even if Nothing is assigned, and nothing in this class sets it
    ''' back to False.
    ''' </summary>
    Private _Comando As Object
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDUbicacion As Long
    Private _IDCompania As Long
    Private _IDProducto As String
    Private _IDEstadoInventario As Integer
    Private _Cantidad As Double
    Private _IDEstadoInterfaz As Integer
    Private _IDEstadoInterfazCondicion As Integer
    Private _FechaHora As Date
    Private _FechaHoraInicial As Date
    Private _FechaHoraFinal As Date

    Public Sub New()
    End Sub

    Public Enum TipoEliminacion
        CondicionEstadoInterfaz
        CondicionFecha
    End Enum

    Public Enum TipoModificacion
        CancelaDoctoAntiguo
        CondicionEstadoInterfaz
        CondicionUbicaProdEdoIntFecha
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment switches later Modifica and Selecciona calls to the transactional
            ' overloads of EjecutaDB and SeleccionaDB.
            _EsTransaccion = True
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

    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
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

    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded on both set and get, so a stored value never carries more than nDECIMALES decimals.
    ''' If nDECIMALES were 2, setting 3.14159 would store 3.14.
    ''' </summary>
    Public Property Cantidad() As Double
        Get
            Return Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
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

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            Return _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
        End Set
    End Property

    ''' <summary>
    ''' Cut-off for deletion, cancellation and the Selecciona lower bound. It is also the new
    ''' DateTime that CondicionUbicaProdEdoIntFecha writes.
    ''' </summary>
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Public Property FechaHoraInicial() As Date
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the update builder: a bare DELETE, with one WHERE condition appended for
    ''' each defined enum value.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String

        Dim strCadena As String

        strCadena = "DELETE FROM PasilloSurtidoImportacion"
        Select Case TipoEliminacion

            Case TipoEliminacion.CondicionEstadoInterfaz
                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString

            Case TipoEliminacion.CondicionFecha
                strCadena = strCadena & " WHERE DateTime < " & FormateaFecha(FechaHora)

        End Select

        Return strCadena
    End Function

    ''' <summary>
    ''' Always runs on its own connection call; unlike _Modifica and _Selecciona, it does not
    ''' consult _EsTransaccion.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)

        Dim objConn As Object
        Dim strCadena As String

        objConn = TipoDB("strConnInterfaz")
        strCadena = _CreaCadenaEliminacion(TipoEliminacion)
        objConn.EjecutaDB(strCadena)
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr

    End Sub

    Private Function _CreaCadenaModificacion(ByVal TipoModificacion As TipoModificacion) As String

        Dim strCadena As String

        strCadena = "UPDATE PasilloSurtidoImportacion SET "
        Select Case TipoModificacion

            ' Writes IDEstadoInterfaz to every row in state 1 or 4 whose DateTime is earlier than
            ' FechaHora.
            Case TipoModificacion.CancelaDoctoAntiguo
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCadena = strCadena & " WHERE IDEstadoInterfaz IN (1,4)"
                strCadena = strCadena & " AND DateTime < " & FormateaFecha(FechaHora)

            Case TipoModificacion.CondicionEstadoInterfaz
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString
                strCadena = strCadena & " WHERE IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' FechaHora is optional here. A Date left at its default compares equal to
                ' Nothing, and then no lower bound is added.
                If FechaHora <> Nothing Then strCadena = strCadena & " AND DateTime >= " & FormateaFecha(FechaHora)

            ' Targets one warehouse, location, company and product row in the condition state
            ' whose DateTime is at or after FechaHoraInicial. It sets the new state and restamps
            ' DateTime with FechaHora.
            Case TipoModificacion.CondicionUbicaProdEdoIntFecha
                strCadena = strCadena & " IDEstadoInterfaz = " & IDEstadoInterfaz.ToString & ","
                strCadena = strCadena & " DateTime = " & FormateaFechaHora(FechaHora)
                strCadena = strCadena & " WHERE IDBodega = " & IDBodega.ToString
                strCadena = strCadena & " AND IDUbicacion = " & IDUbicacion.ToString
                strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
                strCadena = strCadena & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
                strCadena = strCadena & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                strCadena = strCadena & " AND DateTime >= " & FormateaFechaHora(FechaHoraInicial)

        End Select

        Return strCadena

    End Function

    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)

        Dim objConn As Object
        Dim strCadena As String

        objConn = TipoDB("strConnInterfaz")
        strCadena = _CreaCadenaModificacion(OpcionModifica)
        ' Passing Comando lets the update run inside the caller's transaction, so it commits or
        ' rolls back together with the caller's other statements.
        If _EsTransaccion Then
            objConn.EjecutaDB(strCadena, Comando)
        Else
            objConn.EjecutaDB(strCadena)
        End If
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet

        Dim objConn As Object
        Dim dtsTabla As DataSet
        Dim strCadena As String

        objConn = TipoDB("strConnInterfaz")
        strCadena = "SELECT IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDEstadoInterfaz, DateTime"
        strCadena = strCadena & " FROM PasilloSurtidoImportacion"
        ' The date filter is always present, so FechaHora must be set before Selecciona is called.
        strCadena = strCadena & " WHERE DateTime >= " & FormateaFecha(FechaHora)
        ' Warehouse, company and state filters are skipped when their value is 0, which is how a
        ' Long or Integer compares with Nothing.
        If IDBodega <> Nothing Then strCadena = strCadena & " AND IDBodega = " & IDBodega.ToString
        If IDCompania <> Nothing Then strCadena = strCadena & " AND IDCompania = " & IDCompania.ToString
        If IDEstadoInterfazCondicion <> Nothing Then strCadena = strCadena & " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
        ' A sort pair that is missing or fails the pattern check falls back to warehouse,
        ' location, company and product order.
        If (CampoOrdena = Nothing Or TipoOrdena = Nothing) OrElse Not _OrdenValido(CampoOrdena, TipoOrdena) Then
            strCadena = strCadena & " ORDER BY IDBodega, IDUbicacion, IDCompania, IDProducto"
        Else
            strCadena = strCadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        ' Uses the same command as _Modifica when one was assigned, so the read can see that
        ' transaction's uncommitted changes.
        If _EsTransaccion Then
            dtsTabla = objConn.SeleccionaDB(strCadena, "PasilloSurtidoImportacion", Comando)
        Else
            dtsTabla = objConn.SeleccionaDB(strCadena, "PasilloSurtidoImportacion")
        End If
        _Err = objConn.Err
        _ErrorStr = objConn.ErrorStr
        Return dtsTabla

    End Function

    ''' <summary>
    ''' Same check as in OrigenImportacion_Class: comma-separated word identifiers with optional
    ''' brackets and ASC/DESC in Campo, and exactly ASC or DESC in Tipo.
    ''' </summary>
    Private Shared Function _OrdenValido(ByVal Campo As String, ByVal Tipo As String) As Boolean
        Return Regex.IsMatch(Campo, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) _
            AndAlso Regex.IsMatch(Tipo, "^\s*(ASC|DESC)\s*$", RegexOptions.IgnoreCase)
    End Function

    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica(ByVal TipoModificacion As TipoModificacion)
        _Modifica(TipoModificacion)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function


End Class
