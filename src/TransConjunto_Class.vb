' Records a conjunto's transactions in the TransConjunto table by building SQL text from the
' object's current property values and running it through the database object that
' TipoDB("strConnSQL") returns. Each operation copies that object's Err and ErrorStr into _Err and
' _ErrorStr, so callers check those fields to see whether it worked. Once Comando has been
' assigned, every operation passes it along, so the statements run inside the caller's command.
' Inserts set FechaHora themselves and retry on failure. The select and both deletes filter on
' IDConjunto, and the single-row delete also matches FechaHora, IDUsuario and IDTipoTransaccion.
Imports LORSANIX.General_Module
Partial Public Class TransConjunto_Class
    Inherits ConjuntoGenerica_Class

    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB as an extra argument whenever
    ''' _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Chooses between the one-argument and two-argument database calls in every operation below.
    ''' It stays False until Comando is assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _FechaHora As DateTime
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDDocumentoSalida As String
    Private _IDDetalleSalida As Integer
    Private _IDSubdetalleSalida As Integer
    Private _IDRol As Integer
    Private _IDEquipo As Integer

    Private _NombreTipoTransaccion As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _NombreTipoContenedor As String
    Private _NombreEstadoCalidad As String
    Private _NombreUnidadMedida As String
    Private _NombreRol As String
    Private _NombreEquipo As String
    Private _NombreDestino As String

    Private _Capacidad As Double
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _IDSector As Integer
    Private _IDPasillo As String
    Private _IDLado As Integer
    Private _PosX As Integer
    Private _PosY As Integer

    ''' <summary>
    ''' Counts failed insert attempts for this instance. It is only ever increased here, so the
    ''' count carries over from one _Agrega call to the next on the same object.
    ''' </summary>
    Private _Intento As Integer

    Private _FechaHoraInicial As DateTime
    Private _FechaHoraFinal As DateTime
    Private _IDTipoIngreso As Integer
    Private _IDTipoSalida As Integer
    Private _IDEstadoUsuario As Integer
    Private _IDUsuarioFirmado As String
    Private _IDOrigen As String
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Integer

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment sets the flag, even assigning Nothing, and nothing here clears it.
            ' From then on every operation on this instance passes Comando.
            _EsTransaccion = True
        End Set
    End Property
    Public Property FechaHora() As DateTime
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As DateTime)
            _FechaHora = Value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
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
    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
    Public Property IDDetalleSalida() As Integer
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleSalida = Value
        End Set
    End Property
    Public Property IDSubdetalleSalida() As Integer
        Get
            Return _IDSubdetalleSalida
        End Get
        Set(ByVal Value As Integer)
            _IDSubdetalleSalida = Value
        End Set
    End Property
    Public Property IDRol() As Integer
        Get
            Return _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property

    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property
    Public ReadOnly Property NombreUnidadMedida() As String
        Get
            Return _NombreUnidadMedida
        End Get
    End Property
    Public ReadOnly Property NombreRol() As String
        Get
            Return _NombreRol
        End Get
    End Property
    Public ReadOnly Property NombreEquipo() As String
        Get
            Return _NombreEquipo
        End Get
    End Property
    Public ReadOnly Property NombreDestino() As String
        Get
            Return _NombreDestino
        End Get
    End Property

    ''' <summary>
    ''' CInt rounds half to even, so a stored capacity of 2.5 reads as 2 and 3.5 reads as 4. A value
    ''' outside the Integer range raises an OverflowException.
    ''' </summary>
    Public ReadOnly Property Capacidad() As Integer
        Get
            Return CInt(_Capacidad)
        End Get
    End Property
    Public ReadOnly Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
    End Property
    Public ReadOnly Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
    End Property
    Public ReadOnly Property IDSector() As Integer
        Get
            Return _IDSector
        End Get
    End Property
    Public ReadOnly Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
    End Property
    Public ReadOnly Property IDLado() As Integer
        Get
            Return _IDLado
        End Get
    End Property
    Public ReadOnly Property PosX() As Integer
        Get
            Return _PosX
        End Get
    End Property
    Public ReadOnly Property PosY() As Integer
        Get
            Return _PosY
        End Get
    End Property

    Public Property FechaHoraInicial() As DateTime
        Get
            Return _FechaHoraInicial
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraInicial = Value
        End Set
    End Property
    Public Property FechaHoraFinal() As DateTime
        Get
            Return _FechaHoraFinal
        End Get
        Set(ByVal Value As DateTime)
            _FechaHoraFinal = Value
        End Set
    End Property
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property
    Public Property IDEstadoUsuario() As Integer
        Get
            Return _IDEstadoUsuario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoUsuario = Value
        End Set
    End Property
    Public Property IDUsuarioFirmado() As String
        Get
            Return _IDUsuarioFirmado
        End Get
        Set(ByVal Value As String)
            _IDUsuarioFirmado = Value
        End Set
    End Property
    Public Property IDOrigen() As String
        Get
            Return _IDOrigen
        End Get
        Set(ByVal Value As String)
            _IDOrigen = Value
        End Set
    End Property
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property
    Public Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the INSERT statement for one transaction row. The VALUES list is positional, so any
    ''' change to the column list must be matched at the same place in the values.
    ''' </summary>
    Private Function _CadenaAgrega() As String
        ' The pause comes before the timestamp, so calls made back to back get distinct FechaHora
        ' values. That matters because FechaHora is one of the four fields _Elimina uses to pick a
        ' single row.
        Sleep(11)
        FechaHora = Now
        Dim Cadena As String

        Cadena = "INSERT INTO TransConjunto(IDConjunto, FechaHora, IDUsuario, IDTipoTransaccion, IDBodega,"
        Cadena = Cadena & " IDCompania, IDTipoContenedor, IDContenedor, IDDocumentoIngreso, IDDetalleIngreso, IDDocumentoMovimientoInterno,"
        Cadena = Cadena & " IDDocumentoSalida, IDDetalleSalida, IDSubdetalleSalida, IDEstadoCalidad, IDProducto,"
        Cadena = Cadena & " IDUnidadMedida, IDUbicacion, IDRol, IDEquipo, IDDestino, ConjuntoOrigen, EtiquetaMaestra, Posicion, LoteInterno, LoteFabricante, LoteProveedor,FacturaOriginal,IDRecepcionTransporte,"
        Cadena = Cadena & " CajaXConjunto, UnidadXCaja, Cantidad, FechaReanalisis, FechaCaducidad, Observacion, Nota1, Nota2, Precio)"

        ' IDConjunto, IDUsuario, IDContenedor and IDDocumentoIngreso are always quoted without
        ' doubling their quotes, while the numeric IDs are written with ToString.
        Cadena = Cadena & " VALUES('" & IDConjunto & "',"
        Cadena = Cadena & FormateaFechaHora(FechaHora) & ",'"
        Cadena = Cadena & IDUsuario & "',"
        Cadena = Cadena & IDTipoTransaccion.ToString & ","
        Cadena = Cadena & IDBodega.ToString & ","
        Cadena = Cadena & IDCompania.ToString & ","
        Cadena = Cadena & IDTipoContenedor.ToString & ",'"
        Cadena = Cadena & IDContenedor & "','"
        Cadena = Cadena & IDDocumentoIngreso & "',"
        Cadena = Cadena & IDDetalleIngreso.ToString & ","

        ' A string that compares equal to Nothing becomes the SQL keyword NULL. Any other value is
        ' wrapped in single quotes as is.
        Cadena = Cadena & IIf(IDDocumentoMovimientoInterno = Nothing, "NULL", "'" & IDDocumentoMovimientoInterno & "'") & ","
        Cadena = Cadena & IIf(IDDocumentoSalida = Nothing, "NULL", "'" & IDDocumentoSalida & "'") & ","

        ' For Integer properties, Nothing compares equal to zero. An IDDetalleSalida of 0 writes
        ' NULL, while 7 writes 7, so zero can never be stored in these columns.
        Cadena = Cadena & IIf(IDDetalleSalida = Nothing, "NULL", IDDetalleSalida.ToString) & ","
        Cadena = Cadena & IIf(IDSubdetalleSalida = Nothing, "NULL", IDSubdetalleSalida.ToString) & ",'"
        ' IDEstadoCalidad is always quoted and never turned into NULL, unlike the optional columns
        ' around it.
        Cadena = Cadena & IDEstadoCalidad & "',"
        Cadena = Cadena & IIf(IDProducto = Nothing, "NULL", "'" & IDProducto & "'") & ","
        Cadena = Cadena & IIf(IDUnidadMedida = Nothing, "NULL", "'" & IDUnidadMedida & "'") & ","
        Cadena = Cadena & IIf(IDUbicacion = Nothing, "NULL", IDUbicacion.ToString) & ","
        Cadena = Cadena & IIf(IDRol = Nothing, "NULL", IDRol.ToString) & ","
        Cadena = Cadena & IIf(IDEquipo = Nothing, "NULL", IDEquipo.ToString) & ","
        Cadena = Cadena & IIf(IDDestino = Nothing, "NULL", "'" & IDDestino & "'") & ","
        Cadena = Cadena & IIf(ConjuntoOrigen = Nothing, "NULL", "'" & ConjuntoOrigen & "'") & ","
        Cadena = Cadena & IIf(EtiquetaMaestra = Nothing, "NULL", "'" & EtiquetaMaestra & "'") & ","
        ' Posicion, CajaXConjunto, UnidadXCaja and Cantidad are always written as numbers, so zero
        ' is stored as 0 rather than NULL.
        Cadena = Cadena & Posicion.ToString & ",'"
        ' Single quotes are doubled so the value stays one literal: a lot named A'B becomes
        ' 'A''B'. LoteInterno is always quoted, even when empty.
        Cadena = Cadena & Replace(LoteInterno, "'", "''") & "',"
        Cadena = Cadena & IIf(LoteFabricante = Nothing, "NULL", "'" & Replace(LoteFabricante, "'", "''") & "'") & ","
        Cadena = Cadena & IIf(LoteProveedor = Nothing, "NULL", "'" & Replace(LoteProveedor, "'", "''") & "'") & ","
        Cadena = Cadena & IIf(FacturaOriginal = Nothing, "NULL", "'" & FacturaOriginal & "'") & ","
        Cadena = Cadena & IIf(IDRecepcionTransporte = Nothing, "NULL", "'" & IDRecepcionTransporte & "'") & ","
        Cadena = Cadena & CajaXConjunto.ToString & ","
        Cadena = Cadena & UnidadXCaja.ToString & ","
        Cadena = Cadena & Cantidad.ToString & ","

        ' An unset FechaReanalisis holds the default DateTime, which equals Nothing, so it writes
        ' NULL. FechaCaducidad has no such check and is always formatted.
        Cadena = Cadena & IIf(FechaReanalisis = Nothing, "NULL", FormateaFecha(FechaReanalisis)) & ","
        Cadena = Cadena & FormateaFecha(FechaCaducidad) & ","

        Cadena = Cadena & IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") & ","
        Cadena = Cadena & IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") & ","
        Cadena = Cadena & IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") & ","
        ' A Precio of exactly 0 writes NULL. Any other price is written as quoted text produced by
        ' ToString.
        Cadena = Cadena & IIf(Precio = 0, "NULL", "'" & Precio.ToString & "'") & ")"

        Return Cadena

    End Function
    ''' <summary>
    ''' Inserts the current row, retrying by calling itself until the database reports success or
    ''' the attempt counter reaches 60. If the first two attempts fail and the third succeeds,
    ''' _Intento ends at 2 and _Err is False.
    ''' </summary>
    Private Sub _Agrega()


        Try

            Dim bd As Object
            Dim Cadena As String
            ' The counter is checked before each attempt, so once 60 failures have built up, the
            ' method fails straight away without touching the database.
            If _Intento < 60 Then
                bd = TipoDB("strConnSQL")
                ' The statement is rebuilt on every attempt, so each retry carries a fresh
                ' FechaHora stamp.
                Cadena = _CadenaAgrega()

                If _EsTransaccion Then
                    bd.EjecutaDB(Cadena, Comando)
                Else
                    bd.EjecutaDB(Cadena)
                End If

                _Err = bd.Err
                _ErrorStr = bd.ErrorStr

                ' A failed attempt waits, restamps FechaHora and tries again. The error state left
                ' behind is whatever the deepest call set.
                If _Err Then
                    _Intento += 1
                    Sleep(10)
                    FechaHora = Now
                    _Agrega()
                End If
            Else
                ' The limit message is placed in front of the error text from the last failed
                ' attempt, so the cause is kept.
                _Err = True
                _ErrorStr = "No se logro agregar la transaccion.  " & _ErrorStr
            End If

        Catch exc As Exception
            ' An exception also counts as an attempt and takes the same wait-and-retry path, so
            ' the error text from a later attempt replaces this message.
            _Err = True
            _ErrorStr = exc.Message
            _Intento += 1
            Sleep(10)
            FechaHora = Now
            _Agrega()
        End Try

    End Sub
    ''' <summary>
    ''' Deletes one transaction row identified by conjunto, timestamp, user and transaction type.
    ''' FechaHora must hold the exact value the row was stored with, such as the one _CadenaAgrega
    ''' stamped.
    ''' </summary>
    Private Sub _Elimina()
        Dim bd As Object
        bd = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "DELETE FROM TransConjunto"
        Cadena = Cadena & " WHERE IDConjunto = '" & IDConjunto & "'"
        ' The timestamp goes through the same FormateaFechaHora used by the insert, so the two
        ' produce matching literals for the same value.
        Cadena = Cadena & " AND FechaHora = " & FormateaFechaHora(FechaHora)
        Cadena = Cadena & " AND IDUsuario = '" & IDUsuario & "'"
        Cadena = Cadena & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        If _EsTransaccion Then
            bd.EjecutaDB(Cadena, Comando)
        Else
            bd.EjecutaDB(Cadena)
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes every transaction row of the current IDConjunto, whatever its timestamp, user or
    ''' type.
    ''' </summary>
    Private Sub _EliminaXConjunto()
        Dim bd As Object
        bd = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "DELETE FROM TransConjunto"
        Cadena = Cadena & " WHERE IDConjunto = '" & IDConjunto & "'"

        If _EsTransaccion Then
            bd.EjecutaDB(Cadena, Comando)
        Else
            bd.EjecutaDB(Cadena)
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns the conjunto's transaction history in a DataSet table named TransConjunto, with the
    ''' transaction type name, product name and location details added.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim bd As Object
        bd = TipoDB("strConnSQL")
        Dim Tabla As DataSet
        CadenaOuter()

        Dim Cadena As String
        Cadena = "SELECT TC.IDConjunto, TC.FechaHora, TC.IDUsuario, TC.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, TC.IDBodega, TC.IDCompania, TC.IDTipoContenedor, "
        Cadena = Cadena & " TC.IDContenedor, TC.IDDocumentoIngreso, TC.IDDetalleIngreso, TC.IDDocumentoMovimientoInterno, TC.IDDocumentoSalida, TC.IDDetalleSalida, "
        Cadena = Cadena & " TC.IDSubDetalleSalida, TC.IDEstadoCalidad, TC.IDProducto, P.Nombre AS NombreProducto, TC.IDUnidadMedida, TC.IDUbicacion, U.IDNave, U.IDArea, U.IDSector, "
        Cadena = Cadena & " U.IDPasillo, U.IDLado, U.PosX, U.PosY, U.Capacidad, TC.IDRol, TC.IDEquipo, TC.IDDestino, TC.ConjuntoOrigen, TC.EtiquetaMaestra, TC.Posicion, TC.LoteInterno, "
        Cadena = Cadena & " TC.LoteFabricante, TC.LoteProveedor, TC.CajaXConjunto, TC.UnidadXCaja, TC.Cantidad, TC.FechaReanalisis, TC.FechaCaducidad, TC.Observacion, TC.Nota1, "
        Cadena = Cadena & " TC.Nota2"
        ' Both INNER JOINs drop rows that have no matching transaction type or product. That
        ' includes rows inserted with a NULL IDProducto. The LEFT OUTER JOIN keeps rows with no
        ' location and leaves the U columns NULL for them.
        Cadena = Cadena & " FROM TransConjunto AS TC INNER JOIN"
        Cadena = Cadena & " TipoTransaccion AS TT ON TC.IDTipoTransaccion = TT.IDTipoTransaccion INNER JOIN"
        Cadena = Cadena & " Producto AS P ON TC.IDCompania = P.IDCompania AND TC.IDProducto = P.IDProducto LEFT OUTER JOIN"
        Cadena = Cadena & " Ubicacion AS U ON TC.IDBodega = U.IDBodega AND TC.IDUbicacion = U.IDUbicacion"

        Cadena = Cadena & " WHERE IDConjunto = '" & IDConjunto & "'"

        ' Custom sorting applies only when both CampoOrdena and TipoOrdena are set. Otherwise rows
        ' come back in insertion-time order within the conjunto.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Cadena = Cadena & " ORDER BY IDConjunto, FechaHora"
        Else
            Cadena = Cadena & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        If _EsTransaccion Then
            Tabla = bd.SeleccionaDB(Cadena, "TransConjunto", Comando)
        Else
            Tabla = bd.SeleccionaDB(Cadena, "TransConjunto")
        End If

        ' On error the DataSet returned is whatever SeleccionaDB gave back, so callers should
        ' check _Err before using it.
        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

        Return Tabla
    End Function
    ''' <summary>
    ''' Sets the output document and destination on every transaction row of the current IDConjunto
    ''' at once. It does not touch a single row.
    ''' </summary>
    Private Sub _Modifica()
        Dim bd As Object
        bd = TipoDB("strConnSQL")
        Dim Cadena As String
        Cadena = "UPDATE Transconjunto set IdDocumentoSalida = '" & Replace(IDDocumentoSalida, "'", "''") & "',"
        Cadena = Cadena & " IDDestino = '" & Replace(IDDestino, "'", "''") & "'"
        ' Unlike the insert, both values are always written as quoted literals with their quotes
        ' doubled, never as NULL.
        Cadena = Cadena & " WHERE IdConjunto = '" & Replace(IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then
            bd.EjecutaDB(Cadena, Comando)
        Else
            bd.EjecutaDB(Cadena)
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr
        bd = Nothing
    End Sub
End Class
