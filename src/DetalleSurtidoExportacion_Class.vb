' Maps rows of the DetalleSurtidoExportacion table in the interface database: callers fill the
' public properties, then call Agrega to insert one row built from them or Elimina to delete rows
' matching a chosen condition. Both paths build a SQL string by concatenation, doubling single
' quotes inside text values, get a connection from TipoDB("strConnInterfaz") and run the statement
' through EjecutaDB. When a Comando has been assigned, it is passed along so the statement runs
' inside the caller's transaction. Failures are not thrown: after each statement the connection's
' Err and ErrorStr are copied into _Err and _ErrorStr for the caller to inspect. Properties are
' read only when the SQL is built, so they must be set before the call.
Imports System.Web
Imports LORSANIX.General_Module

Public Class DetalleSurtidoExportacion_Class : Inherits EntidadGenerica_Class

    Enum OpcionCuenta
        CuentaPorDocumento
        CuentaPorDocumentoEstado
    End Enum

    ''' <summary>
    ''' Chooses which WHERE clause _CreaCadenaEliminacion appends: a document, shipment and
    ''' interface-state match, or an age cutoff on the DateTime column.
    ''' </summary>
    Enum TipoEliminacion
        CondicionPorDocumentoEstado
        CondicionFecha
    End Enum

    Enum TipoModificacion
        CondicionEstadoInterfaz
        CondicionDoctoEdoIntFecha
    End Enum

    ''' <summary>
    ''' Held as a plain Object and handed unchanged to EjecutaDB as its second argument when
    ''' _EsTransaccion is True.
    ''' </summary>
    Dim _Comando As Object
    ''' <summary>
    ''' Starts False and is set only by the Comando setter; nothing here clears it, so once a
    ''' command is assigned every later Agrega and Elimina on this instance passes that command.
    ''' </summary>
    Dim _EsTransaccion As Boolean = False
    Dim _IDBodega As Long
    Dim _IDCompania As Long
    Dim _IDEmbarque As String
    Dim _IDDetalleEmbarque As Integer

    Dim _IDDocumentoIngreso As String
    Dim _IDDetalleIngreso As Integer

    Dim _IDDocumentoSalida As String
    Dim _IDDetalleSalida As Long
    Dim _IDSubDetalleSalida As Long

    Dim _IDEstadoCalidad As String
    Dim _IDProducto As String
    Dim _LoteInterno As String
    Dim _LoteFabricante As String
    Dim _LoteProveedor As String

    Dim _FechaDocumento As Date
    Dim _FechaInicio As Date
    Dim _FechaFin As Date
    Dim _Cantidad As Double
    Dim _EtiquetaMaestra As String
    Dim _Observacion As String
    Dim _IDOpcionExportacion As Integer
    Dim _IDEstadoInterfaz As Integer
    ''' <summary>
    ''' Filter value used only when deleting with CondicionPorDocumentoEstado, kept apart from
    ''' _IDEstadoInterfaz, which is the value written on insert.
    ''' </summary>
    Dim _IDEstadoInterfazCondicion As Integer

    ''' <summary>
    ''' Written to the DateTime column by Agrega; for deletes it is an optional exact-match filter
    ''' or the cutoff for CondicionFecha.
    ''' </summary>
    Dim _FechaHora As Date
    Dim _FechaHoraInicial As Date
    Dim _FechaHoraFinal As Date

    Dim _IDConjunto As String
    Dim _FechaCaducidad As Date
    Dim _IDTipoContenedor As Integer
    Dim _Precio As Double

    Dim _Nota1 As String
    Dim _Nota2 As String

#Region "Propiedades COM"

    ' Transaccion
    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment switches on transaction mode, even assigning Nothing.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            IDEmbarque = _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Integer
        Get
            IDDetalleEmbarque = _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    Public Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Public Property IDDocumentoSalida() As String
        Get
            IDDocumentoSalida = _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property

    Public Property IDDetalleSalida() As Long
        Get
            IDDetalleSalida = _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property

    Public Property IDSubDetalleSalida() As Long
        Get
            IDSubDetalleSalida = _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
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

    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property LoteInterno() As String
        Get
            LoteInterno = _LoteInterno
        End Get
        Set(ByVal Value As String)
            _LoteInterno = Value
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

    Public Property LoteProveedor() As String
        Get
            LoteProveedor = _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    Public Property FechaDocumento() As Date
        Get
            FechaDocumento = _FechaDocumento
        End Get
        Set(ByVal Value As Date)
            _FechaDocumento = Value
        End Set
    End Property

    Public Property FechaInicio() As Date
        Get
            FechaInicio = _FechaInicio
        End Get
        Set(ByVal Value As Date)
            _FechaInicio = Value
        End Set
    End Property

    Public Property FechaFin() As Date
        Get
            FechaFin = _FechaFin
        End Get
        Set(ByVal Value As Date)
            _FechaFin = Value
        End Set
    End Property

    Public Property Cantidad() As Double
        Get
            ' Rounded both when stored and when read, so the value concatenated into the INSERT
            ' already has at most nDECIMALES places; with two places, 1.236 is stored as 1.24.
            ' Math.Round rounds exact midpoints to the even digit.
            Cantidad = Math.Round(_Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Cantidad = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property EtiquetaMaestra() As String
        Get
            EtiquetaMaestra = _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property

    Public Property Observacion() As String
        Get
            Observacion = _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Public Property IDOpcionExportacion() As Integer
        Get
            IDOpcionExportacion = _IDOpcionExportacion
        End Get
        Set(ByVal Value As Integer)
            _IDOpcionExportacion = Value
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

    Public Property IDEstadoInterfazCondicion() As Integer
        Get
            IDEstadoInterfazCondicion = _IDEstadoInterfazCondicion
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfazCondicion = Value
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

    Public Property FechaHoraInicial() As Date
        Get
            FechaHoraInicial = _FechaHoraInicial
        End Get
        Set(ByVal Value As Date)
            _FechaHoraInicial = Value
        End Set
    End Property

    Public Property FechaHoraFinal() As Date
        Get
            FechaHoraFinal = _FechaHoraFinal
        End Get
        Set(ByVal Value As Date)
            _FechaHoraFinal = Value
        End Set
    End Property

    Public Property IDConjunto() As String
        Get
            IDConjunto = _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property

    Public Property FechaCaducidad() As Date
        Get
            FechaCaducidad = _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property

    Public Property IDTipoContenedor() As Integer
        Get
            IDTipoContenedor = _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property

    Public Property Precio() As Double
        Get
            ' Rounded the same way as Cantidad before it reaches the INSERT.
            Precio = Math.Round(_Precio, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Precio = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Nota1() As String
        Get
            Nota1 = _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Public Property Nota2() As String
        Get
            Nota2 = _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

#End Region

#Region "Métodos Privados"

    Private Sub _Agrega()
        Dim Sql As String
        Dim Cnn

        ' Returns a late-bound object whose EjecutaDB, Err and ErrorStr are used below.
        Cnn = TipoDB("strConnInterfaz")

        ' The 29 columns listed here must stay in the same order as the 29 values appended below;
        ' the DateTime column receives FechaHora.
        Sql = "INSERT INTO DetalleSurtidoExportacion (IDBodega, IDCompania, IDEmbarque, IDDetalleEmbarque,"
        Sql &= " IDDocumentoIngreso, IDDetalleIngreso, "
        Sql &= " IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, IDEstadoCalidad,"
        Sql &= " IDProducto, LoteInterno, LoteFabricante, LoteProveedor,"
        Sql &= " FechaDocumento, FechaInicio, FechaFin,"
        Sql &= " Cantidad, EtiquetaMaestra, Observacion,IDOpcionExportacion,IDEstadoInterfaz,DateTime,IDConjunto,FechaCaducidad,IDTipoContenedor,Precio, Nota1, Nota2)"
        Sql &= " VALUES ("
        ' Numeric keys go in unquoted through ToString, while text keys are wrapped in quotes with
        ' embedded quotes doubled, so O'Brien becomes 'O''Brien'.
        Sql &= IDBodega.ToString & ","
        Sql &= IDCompania.ToString & ",'"
        Sql &= Replace(IDEmbarque, "'", "''") & "',"
        Sql &= IDDetalleEmbarque.ToString & ",'"
        Sql &= Replace(IDDocumentoIngreso, "'", "''") & "',"
        Sql &= IDDetalleIngreso.ToString & ",'"
        Sql &= Replace(IDDocumentoSalida, "'", "''") & "',"
        Sql &= IDDetalleSalida.ToString & ","
        Sql &= IDSubDetalleSalida.ToString & ",'"
        Sql &= Replace(IDEstadoCalidad, "'", "''") & "','"
        Sql &= Replace(IDProducto, "'", "''") & "','"
        Sql &= Replace(LoteInterno, "'", "''") & "',"
        ' In VB a String equals Nothing when it is Nothing or empty, so both an unset and an empty
        ' lot become SQL NULL. IIf evaluates both of its branches before choosing one.
        Sql += IIf(LoteFabricante = Nothing, "NULL", "'" & Replace(LoteFabricante, "'", "''") & "'") + ","
        Sql += IIf(LoteProveedor = Nothing, "NULL", "'" & Replace(LoteProveedor, "'", "''") & "'") + ","
        ' FechaDocumento and FechaInicio have no NULL branch; an unset Date is formatted like any
        ' other date.
        Sql &= FormateaFecha(FechaDocumento) & ","
        Sql &= FormateaFecha(FechaInicio) & ","
        ' A Date equals Nothing only when it holds the default value 01/01/0001, so an unset
        ' FechaFin is written as NULL.
        Sql += IIf(FechaFin = Nothing, "NULL", FormateaFecha(FechaFin)) + ","
        Sql &= Cantidad.ToString & ","
        Sql += IIf(EtiquetaMaestra = Nothing, "NULL", "'" & Replace(EtiquetaMaestra, "'", "''") & "'") + ","
        Sql += IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        ' For an Integer, = Nothing means 0, so an export option of 0 is stored as NULL rather
        ' than 0.
        Sql += IIf(IDOpcionExportacion = Nothing, "NULL", IDOpcionExportacion.ToString) + ","
        Sql &= IDEstadoInterfaz.ToString & ","
        ' FechaHora goes through FormateaFechaHora, keeping the time part, and has no NULL path.
        Sql &= FormateaFechaHora(FechaHora) & ","
        Sql += IIf(IDConjunto = Nothing, "NULL", "'" & Replace(IDConjunto, "'", "''") & "'") + ","
        ' FechaCaducidad keeps its time part through FormateaFechaHora, unlike FechaDocumento and
        ' FechaInicio, which go through FormateaFecha.
        Sql += IIf(FechaCaducidad = Nothing, "NULL", FormateaFechaHora(FechaCaducidad)) + ","

        ' IDTipoContenedor and Precio are emitted quoted, so a container type of 4 is written as
        ' '4', and a value of 0 is written as NULL.
        Sql += IIf(IDTipoContenedor = Nothing, "NULL", "'" & IDTipoContenedor.ToString & "'") + ","
        Sql += IIf(Precio = Nothing, "NULL", "'" & Precio.ToString & "'") + ","
        ' Nothing, an empty string or the literal text NULL all produce SQL NULL; any other note
        ' is quoted with single quotes doubled.
        If Nota1 = Nothing Or Nota1 = "NULL" Then
            Sql &= "NULL,"
        Else
            Sql &= "'" & Replace(Nota1.ToString, "'", "''") & "',"
        End If
        ' Nota2 is the last value, so both branches also close the VALUES list.
        If Nota2 = Nothing Or Nota2 = "NULL" Then
            Sql &= "NULL)"
        Else
            Sql &= "'" & Replace(Nota2.ToString, "'", "''") & "')"
        End If
        ' The same statement runs either on the caller's command, joining its transaction, or on
        ' the connection's own execution.
        If _EsTransaccion = True Then
            Cnn.EjecutaDB(Sql, Comando)
        Else
            Cnn.EjecutaDB(Sql)
        End If
        ' The outcome is copied onto this entity, so callers check _Err and _ErrorStr after Agrega
        ' rather than catching an exception.
        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds the DELETE text only; _Elimina runs it. Any value other than the two enum members
    ''' matches no Case, leaving the statement with no WHERE clause, so it covers the whole table.
    ''' </summary>
    Private Function _CreaCadenaEliminacion(ByVal TipoEliminacion As TipoEliminacion) As String
        Dim Sql As String

        Sql = "DELETE FROM DetalleSurtidoExportacion"

        Select Case TipoEliminacion

            ' Requires IDDocumentoSalida, IDEmbarque, IDDetalleEmbarque and
            ' IDEstadoInterfazCondicion to be set; the last two are numeric and default to 0 when
            ' left unset.
            Case TipoEliminacion.CondicionPorDocumentoEstado
                Sql &= " WHERE IDDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "'"
                Sql &= " AND IDEmbarque = '" & Replace(IDEmbarque, "'", "''") & "'"
                Sql &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
                ' Filters on IDEstadoInterfazCondicion, not IDEstadoInterfaz, so the state to
                ' match is set separately from the state a row is inserted with.
                Sql &= " AND IDEstadoInterfaz = " & IDEstadoInterfazCondicion.ToString
                ' Optional filters: with IDOpcionExportacion 3 and FechaHora unset, the clause
                ' ends with AND IDOpcionExportacion = 3 and has no DateTime test.
                If IDOpcionExportacion <> 0 Then
                    Sql &= " AND IDOpcionExportacion = " & IDOpcionExportacion.ToString
                End If
                ' An exact DateTime match is added only when FechaHora differs from the default
                ' Date.
                If FechaHora <> Nothing Then
                    Sql &= " AND DateTime = " & General_Module.FormateaFechaHora(FechaHora)
                End If

            Case TipoEliminacion.CondicionFecha
                ' Deletes rows older than FechaHora, formatted with FormateaFecha rather than
                ' FormateaFechaHora as in the other case.
                Sql &= " WHERE DateTime < " & General_Module.FormateaFecha(FechaHora)
        End Select

        Return Sql
    End Function

    ''' <summary>
    ''' Builds the DELETE through _CreaCadenaEliminacion, then runs it the same way _Agrega runs its
    ''' INSERT, on the caller's command when transaction mode is on.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoEliminacion)
        Dim Sql As String
        Dim Cnn

        Cnn = TipoDB("strConnInterfaz")

        Sql = _CreaCadenaEliminacion(TipoEliminacion)

        If _EsTransaccion = True Then
            Cnn.EjecutaDB(Sql, Comando)
        Else
            Cnn.EjecutaDB(Sql)
        End If

        _Err = Cnn.Err
        _ErrorStr = Cnn.ErrorStr

    End Sub


#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Public entry for inserting; every property used by _Agrega should be set first.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Public entry for deleting; the properties the chosen condition reads must be set before
    ''' calling.
    ''' </summary>
    Public Sub Elimina(ByVal TipoEliminacion As TipoEliminacion)
        _Elimina(TipoEliminacion)
    End Sub

#End Region

End Class
