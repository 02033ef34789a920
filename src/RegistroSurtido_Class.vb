' Holds one RegistroSurtido record as a set of properties and turns it into SQL text for the
' RegistroSurtido table: a 32-column insert, a delete of one row by document line, sub-line and
' timestamp, and bulk deletes by shipment line or by whole document. Each statement is built by
' string concatenation and run through the late-bound object returned by TipoDB("strConnSQL").
' That object's EjecutaDB runs it alone or, once Comando has been set, together with that command
' object. After each run, the row count and error state are copied back into nRegistros, _Err and
' _ErrorStr. A failed insert is retried with FechaHoraSurtido moved forward one second, so later
' single-row deletes must use the timestamp the instance holds after the insert.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Partial Public Class RegistroSurtido_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Kept as Object and passed unchanged to EjecutaDB as its second argument, so its real type is
    ''' whatever that late-bound call accepts.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is switched only by the Comando setter. All three statement runners read it
    ''' to choose between the one-argument and two-argument EjecutaDB call.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' Counts failed insert attempts. Agrega sets it to 1 before each insert, so each insert
    ''' through the same instance gets the full number of attempts.
    ''' </summary>
    Private _Intento As Integer

    Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value)
            _Comando = Value
            ' The value is not checked, so assigning Comando, even to Nothing, still sends every
            ' later statement from this instance through the two-argument call with that value.
            _EsTransaccion = True
        End Set
    End Property

    Private _nRegistros As Integer
    ''' <summary>
    ''' Reflects only the most recent statement this instance ran: each runner overwrites it with
    ''' bd.nRegistros. After a retried insert it holds the count from the last attempt.
    ''' </summary>
    ReadOnly Property nRegistros() As Integer
        Get
            Return _nRegistros
        End Get
    End Property

    Private _IDDocumentoSalida As String
    Public Property IDDocumentoSalida() As String
        Get
            Return _IDDocumentoSalida
        End Get
        Set(ByVal Value As String)
            _IDDocumentoSalida = Value
        End Set
    End Property
    Private _IDDetalleSalida As Long
    Public Property IDDetalleSalida() As Long
        Get
            Return _IDDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDDetalleSalida = Value
        End Set
    End Property
    Private _IDSubDetalleSalida As Long
    Public Property IDSubDetalleSalida() As Long
        Get
            Return _IDSubDetalleSalida
        End Get
        Set(ByVal Value As Long)
            _IDSubDetalleSalida = Value
        End Set
    End Property
    ''' <summary>
    ''' Part of the key matched by the single-row delete. _Agrega advances it by one second on each
    ''' failed attempt, so read it back after an insert rather than reusing the value first
    ''' assigned.
    ''' </summary>
    Private _FechaHoraSurtido As System.DateTime
    Public Property FechaHoraSurtido() As System.DateTime
        Get
            Return _FechaHoraSurtido
        End Get
        Set(ByVal Value As System.DateTime)
            _FechaHoraSurtido = Value
        End Set
    End Property
    Private _FechaHoraSurtidoNuevo As System.DateTime
    Public Property FechaHoraSurtidoNuevo() As System.DateTime
        Get
            Return _FechaHoraSurtidoNuevo
        End Get
        Set(ByVal Value As System.DateTime)
            _FechaHoraSurtidoNuevo = Value
        End Set
    End Property
    Private _IDCompania As Long
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Private _IDUsuario As String
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Private _IDEquipo As Integer
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDEquipo = Value
        End Set
    End Property
    Private _IDEmbarque As String
    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal Value As String)
            _IDEmbarque = Value
        End Set
    End Property
    Private _IDDetalleEmbarque As Integer
    Public Property IDDetalleEmbarque() As Integer
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleEmbarque = Value
        End Set
    End Property
    Private _IDBodega As Long
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Private _IDUbicacionActual As Long
    Public Property IDUbicacionActual() As Long
        Get
            Return _IDUbicacionActual
        End Get
        Set(ByVal Value As Long)
            _IDUbicacionActual = Value
        End Set
    End Property
    Private _CantidadSurtida As Double
    Public Property CantidadSurtida() As Double
        Get
            ' Rounded on the way in and again on the way out to nDECIMALES places. With nDECIMALES
            ' of 2, assigning 1.236 stores 1.24, and that rounded value is what the insert writes.
            Return Math.Round(_CantidadSurtida, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadSurtida = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _IDEstadoRegistroSurtido As Integer
    Public Property IDEstadoRegistroSurtido() As Integer
        Get
            Return _IDEstadoRegistroSurtido
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoRegistroSurtido = Value
        End Set
    End Property
    Private _EtiquetaMaestra As String
    Public Property EtiquetaMaestra() As String
        Get
            Return _EtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _EtiquetaMaestra = Value
        End Set
    End Property
    Private _ListaEtiquetaMaestra As String
    Public Property ListaEtiquetaMaestra() As String
        Get
            Return _ListaEtiquetaMaestra
        End Get
        Set(ByVal Value As String)
            _ListaEtiquetaMaestra = Value
        End Set
    End Property
    Private _EtiquetaEmpaque As String
    Public Property EtiquetaEmpaque() As String
        Get
            Return _EtiquetaEmpaque
        End Get
        Set(ByVal Value As String)
            _EtiquetaEmpaque = Value
        End Set
    End Property
    Private _Peso As Double
    Public Property Peso() As Double
        Get
            Return Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Same rounding as CantidadSurtida. A weight that rounds to 0 is written as NULL by
            ' the insert.
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _Volumen As Double
    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Private _IDTipoContenedor As Integer
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Private _IDTipoLote As String
    Public Property IDTipoLote() As String
        Get
            Return _IDTipoLote
        End Get
        Set(ByVal Value As String)
            _IDTipoLote = Value
        End Set
    End Property
    Private _Lote As String
    Public Property Lote() As String
        Get
            Return _Lote
        End Get
        Set(ByVal Value As String)
            _Lote = Value
        End Set
    End Property
    Private _UnidadXCaja As Double
    Public Property UnidadXCaja() As Double
        Get
            Return Math.Round(_UnidadXCaja, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Rounded to nDECIMALES like the other Double properties. Values small enough to round
            ' to 0 reach the insert as NULL.
            _UnidadXCaja = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _CajaXConjunto As Long
    Public Property CajaXConjunto() As Long
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Long)
            _CajaXConjunto = Value
        End Set
    End Property
    Private _AsignaExistencias As String
    Public Property AsignaExistencias() As String
        Get
            Return _AsignaExistencias
        End Get
        Set(ByVal Value As String)
            _AsignaExistencias = Value
        End Set
    End Property
    Private _SurtidoInterno As String
    Public Property SurtidoInterno() As String
        Get
            Return _SurtidoInterno
        End Get
        Set(ByVal Value As String)
            _SurtidoInterno = Value
        End Set
    End Property
    Private _IDUbicacionDestino As Long
    Public Property IDUbicacionDestino() As Long
        Get
            Return _IDUbicacionDestino
        End Get
        Set(ByVal Value As Long)
            _IDUbicacionDestino = Value
        End Set
    End Property
    Private _IDAnden As Integer
    Public Property IDAnden() As Integer
        Get
            Return _IDAnden
        End Get
        Set(ByVal Value As Integer)
            _IDAnden = Value
        End Set
    End Property
    Private _CantidadCargada As Double
    Public Property CantidadCargada() As Double
        Get
            Return Math.Round(_CantidadCargada, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            ' Rounded to nDECIMALES. A loaded quantity of exactly 0 is not stored as 0; the insert
            ' writes NULL for it.
            _CantidadCargada = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _CantidadFaltante As Double
    Public Property CantidadFaltante() As Double
        Get
            Return Math.Round(_CantidadFaltante, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CantidadFaltante = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _IDConjunto As String
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property
    Private _NumeroPaquete As Long
    Public Property NumeroPaquete() As Long
        Get
            Return _NumeroPaquete
        End Get
        Set(ByVal Value As Long)
            _NumeroPaquete = Value
        End Set
    End Property
    Private _NumeroSubpaquete As Long
    Public Property NumeroSubpaquete() As Long
        Get
            Return _NumeroSubpaquete
        End Get
        Set(ByVal Value As Long)
            _NumeroSubpaquete = Value
        End Set
    End Property
    Private _IDTipoProcesoBitacora As Integer
    Public Property IDTipoProcesoBitacora() As Integer
        Get
            Return _IDTipoProcesoBitacora
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProcesoBitacora = Value
        End Set
    End Property
    Private _SecuenciaCarga As Long
    Public Property SecuenciaCarga() As Long
        Get
            Return _SecuenciaCarga
        End Get
        Set(ByVal Value As Long)
            _SecuenciaCarga = Value
        End Set
    End Property
    Private _UnidadXCajaConjunto As Double
    Public Property UnidadXCajaConjunto() As Double
        Get
            Return Math.Round(_UnidadXCajaConjunto, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _UnidadXCajaConjunto = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private _IDConjuntoAnterior As String
    Public Property IDConjuntoAnterior() As String
        Get
            Return _IDConjuntoAnterior
        End Get
        Set(ByVal Value As String)
            _IDConjuntoAnterior = Value
        End Set
    End Property
    Private _IDTipoSalida As String
    Public Property IDTipoSalida() As String
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As String)
            _IDTipoSalida = Value
        End Set
    End Property
    Private _NombreBodega As String
    ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Private _NombreCompania As String
    ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Private _NombreAnden As String
    ReadOnly Property NombreAnden() As String
        Get
            Return _NombreAnden
        End Get
    End Property
    Private _NombreEstadoRegistroSurtido As String
    ReadOnly Property NombreEstadoRegistroSurtido() As String
        Get
            Return _NombreEstadoRegistroSurtido
        End Get
    End Property
    Private _IDTipoProducto As Integer
    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(value As Integer)
            _IDTipoProducto = value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so a value stays inside the quoted SQL literal it is placed in;
    ''' for example O'Neil becomes O''Neil.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Produces the full INSERT text from the current property values. Only the four key values
    ''' (IDDocumentoSalida, IDDetalleSalida, IDSubDetalleSalida, FechaHoraSurtido) plus IDCompania
    ''' and IDProducto are always written as given. Every other column is written as NULL when its
    ''' property is 0 or an empty string. Called fresh on every attempt in _Agrega, so each retry
    ''' picks up the shifted FechaHoraSurtido.
    ''' </summary>
    Private Function _CreaCadenaAgrega() As String

        ' Values are matched to columns only by position, so a column added to the list needs its
        ' value at the same position among the 32 values. In VB, comparing a String with = Nothing
        ' is also true for an empty string, so both Nothing and "" become NULL. Doubles are
        ' formatted with InvariantCulture, so the decimal separator is a point whatever the thread
        ' culture. The whole-number fields use plain ToString.
        Dim nCadena As String = "INSERT INTO RegistroSurtido (IDDocumentoSalida,IDDetalleSalida," & _
                                " IDSubDetalleSalida,FechaHoraSurtido,IDCompania,IDProducto," & _
                                " IDUsuario,IDEquipo,IDEmbarque,IDDetalleEmbarque,IDBodega," & _
                                " IDUbicacionActual,CantidadSurtida,IDEstadoRegistroSurtido," & _
                                " EtiquetaMaestra,EtiquetaEmpaque, Peso, Volumen,IDEstadoCalidad," & _
                                " IDTipoContenedor,IDTipoLote,Lote,UnidadXCaja,CajaXConjunto," & _
                                " AsignaExistencias,SurtidoInterno,IDUbicacionDestino,IDAnden," & _
                                " CantidadCargada, CantidadFaltante,IDConjunto,NumeroPaquete)" & _
                                " VALUES ('" & _EscapaTexto(IDDocumentoSalida) & "'," & _
                                IDDetalleSalida.ToString & "," & _
                                IDSubDetalleSalida.ToString & "," & _
                                FormateaFechaHora(FechaHoraSurtido) & "," & _
                                IDCompania.ToString & ",'" & _
                                _EscapaTexto(IDProducto) & "'," & _
                                IIf(IDUsuario = Nothing, "NULL", "'" & _EscapaTexto(IDUsuario) & "'") & "," & _
                                IIf(IDEquipo = 0, "NULL", IDEquipo.ToString) & "," & _
                                IIf(IDEmbarque = Nothing, "NULL", "'" & _EscapaTexto(IDEmbarque) & "'") & "," & _
                                IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & "," & _
                                IIf(IDBodega = 0, "NULL", IDBodega.ToString) & "," & _
                                IIf(IDUbicacionActual = 0, "NULL", IDUbicacionActual.ToString) & "," & _
                                IIf(CantidadSurtida = 0, "NULL", CantidadSurtida.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(IDEstadoRegistroSurtido = 0, "NULL", IDEstadoRegistroSurtido.ToString) & "," & _
                                IIf(EtiquetaMaestra = Nothing, "NULL", "'" & _EscapaTexto(EtiquetaMaestra) & "'") & "," & _
                                IIf(EtiquetaEmpaque = Nothing, "NULL", "'" & _EscapaTexto(EtiquetaEmpaque) & "'") & "," & _
                                IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(IDEstadoCalidad = Nothing, "NULL", "'" & _EscapaTexto(IDEstadoCalidad) & "'") & "," & _
                                IIf(IDTipoContenedor = 0, "NULL", IDTipoContenedor.ToString) & "," & _
                                IIf(IDTipoLote = Nothing, "NULL", "'" & _EscapaTexto(IDTipoLote) & "'") & "," & _
                                IIf(Lote = Nothing, "NULL", "'" & _EscapaTexto(Lote) & "'") & "," & _
                                IIf(UnidadXCaja = 0, "NULL", UnidadXCaja.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(CajaXConjunto = 0, "NULL", CajaXConjunto.ToString) & "," & _
                                IIf(AsignaExistencias = Nothing, "NULL", "'" & _EscapaTexto(AsignaExistencias) & "'") & "," & _
                                IIf(SurtidoInterno = Nothing, "NULL", "'" & _EscapaTexto(SurtidoInterno) & "'") & "," & _
                                IIf(IDUbicacionDestino = 0, "NULL", IDUbicacionDestino.ToString) & "," & _
                                IIf(IDAnden = 0, "NULL", IDAnden.ToString) & "," & _
                                IIf(CantidadCargada = 0, "NULL", CantidadCargada.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(CantidadFaltante = 0, "NULL", CantidadFaltante.ToString(System.Globalization.CultureInfo.InvariantCulture)) & "," & _
                                IIf(IDConjunto = Nothing, "NULL", "'" & _EscapaTexto(IDConjunto) & "'") & "," & _
                                IIf(NumeroPaquete = 0, "NULL", NumeroPaquete.ToString) & ")"

        Return nCadena

    End Function

    ''' <summary>
    ''' Inserts the record, calling itself after each failure until an insert succeeds or _Intento
    ''' reaches 60. The counter is not reset inside this method, so its value on entry decides how
    ''' many attempts are left. Starting from 0 at time T, up to 60 inserts run, at T through T+59
    ''' seconds. After the 60th failure FechaHoraSurtido is left at T+60 and the method gives up.
    ''' </summary>
    Private Sub _Agrega()
        Try

            ' Checked before building the statement, so the call that finds the limit reached runs
            ' no SQL and only records the final error.
            If _Intento < 60 Then
                ' bd is typed Object, so EjecutaDB, nRegistros, Err and ErrorStr are resolved at
                ' run time. A misspelled member fails only when this line executes and is then
                ' caught below like any other exception.
                Dim bd As Object = TipoDB("strConnSQL")
                Dim nCadena As String = _CreaCadenaAgrega()
                ' Inside a caller's transaction, each retry also runs on the same Comando, so the
                ' attempts share that transaction.
                If _EsTransaccion Then
                    bd.EjecutaDB(nCadena, Comando)
                Else
                    bd.EjecutaDB(nCadena)
                End If
                ' Copied before testing for failure, so the error checked next is the one from
                ' this attempt, not a previous one.
                _nRegistros = bd.nRegistros
                _Err = bd.Err
                _ErrorStr = bd.ErrorStr

                ' A reported failure, as opposed to an exception, is retried with the timestamp
                ' moved forward. Any failure is treated the same way, not only a clash on the
                ' timestamp.
                If _Err Then
                    _Intento += 1
                    ' Moving the time by one second changes the FechaHoraSurtido literal in the
                    ' next INSERT, which is what makes each attempt's key differ from the one that
                    ' failed.
                    FechaHoraSurtido = DateAdd(DateInterval.Second, 1, FechaHoraSurtido)
                    _Agrega()
                End If
            Else
                ' The message of the last failed attempt is kept after this prefix, so the caller
                ' sees both the give-up notice and the last cause.
                _Err = True
                _ErrorStr = "No se logro insertar en RegistroSurtido.  " & _ErrorStr

            End If
        Catch ex As Exception
            ' An exception is retried like a reported failure, but _Err is not set here. If a
            ' later attempt succeeds, _Err comes from that attempt; if the limit is reached, the
            ' branch above sets it True.
            _ErrorStr = ex.Message
            _Intento += 1
            FechaHoraSurtido = DateAdd(DateInterval.Second, 1, FechaHoraSurtido)
            _Agrega()
        End Try

    End Sub
    ''' <summary>
    ''' Removes the single row whose document, detail line, sub-line and FechaHoraSurtido all match
    ''' the current property values.
    ''' </summary>
    Private Sub _Elimina()

        Dim bd As Object = TipoDB("strConnSQL")

        Dim nCadena As String = "DELETE FROM RegistroSurtido"
        nCadena &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
        nCadena &= "   AND IDDetalleSalida = " & IDDetalleSalida.ToString
        nCadena &= "   AND IDSubDetalleSalida = " & IDSubDetalleSalida.ToString
        ' The timestamp must equal the stored one exactly as FormateaFechaHora renders it. After a
        ' retried insert, only the shifted value held on this instance matches the row written.
        nCadena &= "   AND FechaHoraSurtido = " & FormateaFechaHora(FechaHoraSurtido)

        If _EsTransaccion Then
            bd.EjecutaDB(nCadena, Comando)
        Else
            bd.EjecutaDB(nCadena)
        End If
        _nRegistros = bd.nRegistros
        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub

    ''' <summary>
    ''' Builds a delete for every record that matches the chosen key. With DeEmbarque, all records of
    ''' one shipment line are removed, whatever their document line; with CamionRemision, all records
    ''' of the document in IDDocumentoSalida.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal OpcionElimina As TipoElimina) As String

        ' Starts without a WHERE clause; the Select Case below appends the filter for the chosen
        ' option.
        Dim nCadena As String = "DELETE FROM RegistroSurtido"

        Select Case OpcionElimina
            Case TipoElimina.DeEmbarque
                nCadena &= " WHERE IDEmbarque = '" & _EscapaTexto(IDEmbarque) & "'"
                ' Both shipment fields are required together. IDDetalleEmbarque is written as a
                ' number, so a value of 0 matches rows whose detail is 0, not rows where it is
                ' NULL.
                nCadena &= " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
            Case TipoElimina.CamionRemision
                nCadena &= " WHERE IDDocumentoSalida = '" & _EscapaTexto(IDDocumentoSalida) & "'"
        End Select



        Return nCadena

    End Function

    ''' <summary>
    ''' Same runner as the single-row _Elimina, except the statement comes from _CreaCadenaElimina,
    ''' so the rows removed depend on OpcionElimina and on IDEmbarque, IDDetalleEmbarque or
    ''' IDDocumentoSalida.
    ''' </summary>
    Private Sub _Elimina(ByVal OpcionElimina As TipoElimina)

        Dim bd As Object = TipoDB("strConnSQL")

        Dim nCadena As String

        nCadena = _CreaCadenaElimina(OpcionElimina)

        If _EsTransaccion Then
            bd.EjecutaDB(nCadena, Comando)
        Else
            bd.EjecutaDB(nCadena)
        End If
        ' As in the other runners, the count and error state here overwrite any left by an earlier
        ' insert or delete on this instance.
        _nRegistros = bd.nRegistros
        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub

End Class
