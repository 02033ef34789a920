' Exposes the public entry points for creating shipment details, assigning, releasing,
' auto-processing, picking and closing. Each one clears the inherited _Err and _ErrorStr, checks
' its required arguments, copies them onto the DetalleEmbarque, Embarque or DetalleSalida objects
' held by the instance, sets the transaction flags and then calls a private underscore method of
' the same name. The constructor taking TipoConstructor decides which of those holder objects it
' creates, so an instance should be built with the case matching the operation it will run.
' Overloads without transaction arguments force InicioTransaccion and FinTransaccion to "SI".
' Overloads with them let the caller chain calls in one database transaction by passing
' oTransaccionDB in and getting it back ByRef. Validation failures set _Err and _ErrorStr instead
' of throwing, and the private method is then skipped.
Imports System.Data.SqlClient


Partial Public Class Salida_Class
    Inherits ErrorGenerica_Class

    Dim _ConConexion As Boolean = False

    ''' <summary>
    ''' Forced-transaction overload: it takes no transaction object from the caller and hands none
    ''' back. It writes to both Embarque and DetalleEmbarque, and TipoConstructor.DetalleEmbarque is
    ''' the constructor case that creates both of them.
    ''' </summary>
    Public Sub CreaDetalleEmbarque(ByVal sIDEmbarque As String, ByVal iIDTipoEmbarque As Integer, _
                                   ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal lIDCompania As Long, _
                                    Optional ByVal iIDEstadoEmbarque As Integer = Nothing, _
                                    Optional ByVal iIDTipoAgrupacion As Integer = Nothing, _
                                    Optional ByVal iIDAnden As Integer = Nothing, _
                                    Optional ByVal iIDTipoSecuenciaCarga As Integer = Nothing, _
                                    Optional ByVal iIDEstadoSurtido As Integer = Nothing, _
                                    Optional ByVal iIDEstadoCarga As Integer = Nothing, _
                                    Optional ByVal sCargaPiso As String = Nothing, _
                                    Optional ByVal sCargaCamion As String = Nothing, _
                                    Optional ByVal sAplicaSurtidoConsolidado As String = Nothing, _
                                    Optional ByVal sCierraEmbarqueAutomatico As String = Nothing, _
                                    Optional ByVal sObservacion As String = Nothing, _
                                    Optional ByVal sNota1 As String = Nothing, _
                                    Optional ByVal sNota2 As String = Nothing)

        ' Reset first so that an error left over from an earlier call on the same instance does
        ' not carry into this one.
        Me._Err = False
        Me._ErrorStr = Nothing

        ' Checks run in sequence and each one overwrites _ErrorStr, so with several missing values
        ' the message names the last one. For example, an empty sIDEmbarque together with
        ' lIDBodega 0 reports "Falta el IDBodega". For the numeric IDs, comparing with Nothing
        ' means comparing with 0, so an ID of 0 counts as missing. A string counts as missing when
        ' it is Nothing or empty.
        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If iIDTipoEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDTipoEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania"

        ' The holder objects are filled and the private routine runs only when every check passed;
        ' on failure the instance changes only in its error fields.
        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            ' IDTipoEmbarque and IDCompania go onto Embarque while every other value goes onto
            ' DetalleEmbarque, so both objects are needed here.
            Me.Embarque.IDTipoEmbarque = iIDTipoEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.Embarque.IDCompania = lIDCompania
            ' Omitted optional Integer arguments arrive as 0, because Nothing for a value type is
            ' its default, so they are written as 0 rather than left untouched. Omitted strings
            ' are written as Nothing.
            Me.DetalleEmbarque.IDEstadoEmbarque = iIDEstadoEmbarque
            Me.DetalleEmbarque.IDTipoAgrupacion = iIDTipoAgrupacion
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDTipoSecuenciaCarga = iIDTipoSecuenciaCarga
            Me.DetalleEmbarque.IDEstadoSurtido = iIDEstadoSurtido
            Me.DetalleEmbarque.IDEstadoCarga = iIDEstadoCarga
            Me.DetalleEmbarque.CargaPiso = sCargaPiso
            Me.DetalleEmbarque.CargaCamion = sCargaCamion
            Me.DetalleEmbarque.AplicaSurtidoConsolidado = sAplicaSurtidoConsolidado
            Me.DetalleEmbarque.CierraEmbarqueAutomatico = sCierraEmbarqueAutomatico
            Me.DetalleEmbarque.Observacion = sObservacion
            Me.DetalleEmbarque.Nota1 = sNota1
            Me.DetalleEmbarque.Nota2 = sNota2

            'Forzar inicio y fin de transaccion porque el caso para uso RF lo requiere ya que es de alto nivel.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"

            ' Works from the instance state set above. This overload calls it with no argument,
            ' while the overloads that accept caller transaction values pass True.
            Me._CreaDetalleEmbarque()

            ' Both holders are released after the call whether or not it set _Err, so this call's
            ' header and detail values are not kept on the instance.
            Me.Embarque = Nothing
            Me.DetalleEmbarque = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Caller-controlled transaction overload. With "NO" as the start flag, an existing transaction
    ''' must come in through oTransaccionDB. The transaction object the instance holds afterwards is
    ''' returned through the same ByRef argument, so the next call in the chain can use it.
    ''' </summary>
    Public Sub CreaDetalleEmbarque(ByVal sIDEmbarque As String, ByVal iIDTipoEmbarque As Integer, _
                                   ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal lIDCompania As Long, _
                                   ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, _
                                    Optional ByVal iIDEstadoEmbarque As Integer = Nothing, _
                                    Optional ByVal iIDTipoAgrupacion As Integer = Nothing, _
                                    Optional ByVal iIDAnden As Integer = Nothing, _
                                    Optional ByVal iIDTipoSecuenciaCarga As Integer = Nothing, _
                                    Optional ByVal iIDEstadoSurtido As Integer = Nothing, _
                                    Optional ByVal iIDEstadoCarga As Integer = Nothing, _
                                    Optional ByVal sCargaPiso As String = Nothing, _
                                    Optional ByVal sCargaCamion As String = Nothing, _
                                    Optional ByVal sAplicaSurtidoConsolidado As String = Nothing, _
                                    Optional ByVal sCierraEmbarqueAutomatico As String = Nothing, _
                                    Optional ByVal sObservacion As String = Nothing, _
                                    Optional ByVal sNota1 As String = Nothing, _
                                    Optional ByVal sNota2 As String = Nothing)

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If iIDTipoEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDTipoEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania"
        ' Both flags are required in this overload; nothing defaults them to "SI" as the forced
        ' overload does.
        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        ' OrElse stops before ToString when oTransaccionDB is Nothing. A transaction object is
        ' demanded only when sInicioTransaccion equals "NO"; any other start value lets
        ' oTransaccionDB be Nothing. Example: ("NO", "SI", Nothing) fails with "Falta el valor de
        ' TransaccionDB", while ("SI", "NO", Nothing) passes.
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.Embarque.IDTipoEmbarque = iIDTipoEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.Embarque.IDCompania = lIDCompania
            Me.DetalleEmbarque.IDEstadoEmbarque = iIDEstadoEmbarque
            Me.DetalleEmbarque.IDTipoAgrupacion = iIDTipoAgrupacion
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDTipoSecuenciaCarga = iIDTipoSecuenciaCarga
            Me.DetalleEmbarque.IDEstadoSurtido = iIDEstadoSurtido
            Me.DetalleEmbarque.IDEstadoCarga = iIDEstadoCarga
            Me.DetalleEmbarque.CargaPiso = sCargaPiso
            Me.DetalleEmbarque.CargaCamion = sCargaCamion
            Me.DetalleEmbarque.AplicaSurtidoConsolidado = sAplicaSurtidoConsolidado
            Me.DetalleEmbarque.CierraEmbarqueAutomatico = sCierraEmbarqueAutomatico
            Me.DetalleEmbarque.Observacion = sObservacion
            Me.DetalleEmbarque.Nota1 = sNota1
            Me.DetalleEmbarque.Nota2 = sNota2

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            ' The caller's transaction object is placed on the instance before the private routine
            ' runs, so the routine can work inside it.
            Me.TransaccionDB = oTransaccionDB
            Me._CreaDetalleEmbarque(True)
            ' Copied back so the caller holds whatever transaction object the instance ended with,
            ' ready to pass into a later call that continues the same transaction.
            oTransaccionDB = Me.TransaccionDB

            Me.Embarque = Nothing
            Me.DetalleEmbarque = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the caller-controlled CreaDetalleEmbarque overload, but it also hands
    ''' oConexionDB to the instance's Conexion before the private routine runs. Only oTransaccionDB
    ''' is written back to the caller; oConexionDB is ByRef but is never reassigned here.
    ''' </summary>
    Public Sub CreaDetalleEmbarqueRXC(ByVal sIDEmbarque As String, ByVal iIDTipoEmbarque As Integer, _
                                   ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal lIDCompania As Long, _
                                   ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, ByRef oConexionDB As Object, _
                                    Optional ByVal iIDEstadoEmbarque As Integer = Nothing, _
                                    Optional ByVal iIDTipoAgrupacion As Integer = Nothing, _
                                    Optional ByVal iIDAnden As Integer = Nothing, _
                                    Optional ByVal iIDTipoSecuenciaCarga As Integer = Nothing, _
                                    Optional ByVal iIDEstadoSurtido As Integer = Nothing, _
                                    Optional ByVal iIDEstadoCarga As Integer = Nothing, _
                                    Optional ByVal sCargaPiso As String = Nothing, _
                                    Optional ByVal sCargaCamion As String = Nothing, _
                                    Optional ByVal sAplicaSurtidoConsolidado As String = Nothing, _
                                    Optional ByVal sCierraEmbarqueAutomatico As String = Nothing, _
                                    Optional ByVal sObservacion As String = Nothing, _
                                    Optional ByVal sNota1 As String = Nothing, _
                                    Optional ByVal sNota2 As String = Nothing)

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If iIDTipoEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDTipoEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania"

        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.Embarque.IDTipoEmbarque = iIDTipoEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.Embarque.IDCompania = lIDCompania
            Me.DetalleEmbarque.IDEstadoEmbarque = iIDEstadoEmbarque
            Me.DetalleEmbarque.IDTipoAgrupacion = iIDTipoAgrupacion
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDTipoSecuenciaCarga = iIDTipoSecuenciaCarga
            Me.DetalleEmbarque.IDEstadoSurtido = iIDEstadoSurtido
            Me.DetalleEmbarque.IDEstadoCarga = iIDEstadoCarga
            Me.DetalleEmbarque.CargaPiso = sCargaPiso
            Me.DetalleEmbarque.CargaCamion = sCargaCamion
            Me.DetalleEmbarque.AplicaSurtidoConsolidado = sAplicaSurtidoConsolidado
            Me.DetalleEmbarque.CierraEmbarqueAutomatico = sCierraEmbarqueAutomatico
            Me.DetalleEmbarque.Observacion = sObservacion
            Me.DetalleEmbarque.Nota1 = sNota1
            Me.DetalleEmbarque.Nota2 = sNota2

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Me.Conexion = oConexionDB
            Me._CreaDetalleEmbarque(True)
            oTransaccionDB = Me.TransaccionDB

            Me.Embarque = Nothing
            Me.DetalleEmbarque = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Forced-transaction assignment. It fills only DetalleSalida, which the constructor creates
    ''' for the TipoConstructor.AsignaEmbarque and TipoConstructor.DetalleSalida cases.
    ''' sAsignaExistencias is not checked and goes straight to _AsignaEmbarque.
    ''' </summary>
    Public Sub AsignaEmbarque(ByVal sIDDocumentoSalida As String, ByVal lIDCompania As Long, _
                              ByVal sIDEmbarque As String, ByVal lIDDetalleEmbarque As Long, ByVal sAsignaExistencias As String)
        Me._Err = False
        Me._ErrorStr = Nothing

        ' The same last-failure-wins order applies, and lIDCompania or lIDDetalleEmbarque of 0 is
        ' treated as missing.
        If sIDDocumentoSalida = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDDocumentoSalida"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDCompania"
        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"

        If Me._Err = False Then

            Me.DetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
            Me.DetalleSalida.IDCompania = lIDCompania
            Me.DetalleSalida.IDEmbarque = sIDEmbarque
            Me.DetalleSalida.IDDetalleEmbarque = lIDDetalleEmbarque

            'Forzar inicio y fin de transaccion porque el caso para uso RF lo requiere ya que es de alto nivel.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' Unlike CreaDetalleEmbarque, this method does not release DetalleSalida afterwards,
            ' so its four IDs stay on the instance until they are overwritten.
            Me._AsignaEmbarque(sAsignaExistencias)
        End If
    End Sub

    ''' <summary>
    ''' Caller-controlled version of AsignaEmbarque with the same transaction rules as the
    ''' CreaDetalleEmbarque overload: "NO" as start requires an existing oTransaccionDB, and the
    ''' transaction held afterwards is returned through it.
    ''' </summary>
    Public Sub AsignaEmbarque(ByVal sIDDocumentoSalida As String, ByVal lIDCompania As Long, _
                              ByVal sIDEmbarque As String, ByVal lIDDetalleEmbarque As Long, _
                              ByVal sConAsignaExistencias As String, ByVal sInicioTransaccion As String, _
                              ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDDocumentoSalida"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDCompania"
        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"

        If Me._Err = False Then

            Me.DetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
            Me.DetalleSalida.IDCompania = lIDCompania
            Me.DetalleSalida.IDEmbarque = sIDEmbarque
            Me.DetalleSalida.IDDetalleEmbarque = lIDDetalleEmbarque

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            ' Passes True as a second argument, whereas the forced overload passes only the flag
            ' string.
            Me._AsignaEmbarque(sConAsignaExistencias, True)
            oTransaccionDB = Me.TransaccionDB
        End If
    End Sub

    ''' <summary>
    ''' Assignment variant that takes no company ID and sets only the document, shipment and detail
    ''' IDs on DetalleSalida. Whatever IDCompania the holder already has is left as it is. This
    ''' variant exists only with caller-controlled transaction flags.
    ''' </summary>
    Public Sub AsignaEmbarqueUnPaso(ByVal sIDDocumentoSalida As String, _
                              ByVal sIDEmbarque As String, ByVal lIDDetalleEmbarque As Long, ByVal sInicioTransaccion As String, _
                              ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDDocumentoSalida = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDDocumentoSalida"
        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"
        If Me._Err = False Then

            Me.DetalleSalida.IDDocumentoSalida = sIDDocumentoSalida
            Me.DetalleSalida.IDEmbarque = sIDEmbarque
            Me.DetalleSalida.IDDetalleEmbarque = lIDDetalleEmbarque

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            ' Called with no arguments, unlike _AsignaEmbarque; the copy-back on the next line
            ' keeps the caller's transaction object in step.
            Me._AsignaEmbarqueUnPaso()
            oTransaccionDB = Me.TransaccionDB
        End If
    End Sub

    ''' <summary>
    ''' Forced-transaction overload of LiberaEmbarque. The anden is required, and 0 counts as
    ''' missing. The transport unit and type are optional and are written as 0 when omitted. Only
    ''' DetalleEmbarque is written, so any constructor case that creates it will do.
    ''' </summary>
    Public Sub LiberaEmbarque(ByVal sIDEmbarque As String, _
                      ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal iIDAnden As Integer, _
                              Optional ByVal iIDUnidadTransporte As Integer = Nothing, _
                              Optional ByVal iIDTipoTransporte As Integer = Nothing)

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If iIDAnden = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDAnden"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDUnidadTransporte = iIDUnidadTransporte
            Me.DetalleEmbarque.IDTipoTransporte = iIDTipoTransporte

            'Forzar inicio y fin de transaccion porque el caso para uso RF lo requiere ya que es de alto nivel.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            ' DetalleEmbarque is not cleared after this call, unlike in CreaDetalleEmbarque.
            Me._LiberaEmbarque()
        End If
    End Sub

    ''' <summary>
    ''' Caller-controlled overload of LiberaEmbarque. The optional transport arguments follow the
    ''' transaction arguments, so positional callers must supply the start flag, end flag and
    ''' transaction object first.
    ''' </summary>
    Public Sub LiberaEmbarque(ByVal sIDEmbarque As String, _
                              ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal iIDAnden As Integer, _
                              ByVal sInicioTransaccion As String, _
                              ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, _
                              Optional ByVal iIDUnidadTransporte As Integer = Nothing, _
                              Optional ByVal iIDTipoTransporte As Integer = Nothing)

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If iIDAnden = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDAnden"
        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDUnidadTransporte = iIDUnidadTransporte
            Me.DetalleEmbarque.IDTipoTransporte = iIDTipoTransporte

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Me._LiberaEmbarque(True)
            oTransaccionDB = Me.TransaccionDB
        End If
    End Sub

    ''' <summary>
    ''' Needs only the shipment and detail IDs. It sets neither InicioTransaccion nor
    ''' FinTransaccion, so _ProcesadorAutomatico runs with whatever flags the instance already holds
    ''' from an earlier call.
    ''' </summary>
    Public Sub ProcesadorAutomatico(ByVal sIDEmbarque As String, _
                                ByVal lIDDetalleEmbarque As Long)
        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque

            Me._ProcesadorAutomatico()
        End If
    End Sub

    ''' <summary>
    ''' The only entry point here that returns a result: True when _Err is still False after
    ''' validation and _SurtidoTareas, so callers can test the return value instead of reading _Err.
    ''' A validation failure returns False without calling _SurtidoTareas. No transaction flags are
    ''' set, so the instance's current ones apply.
    ''' </summary>
    Public Function SurtidoTareas(ByVal sIDEmbarque As String, _
                                ByVal lIDDetalleEmbarque As Long, ByVal lIDBodega As Long, ByVal iIDAnden As Integer, ByVal lIDCompania As Long, _
                                  ByVal sIDUsuario As String, ByVal iIDRol As Integer) As Boolean
        Dim dtFechaActual As DateTime = Nothing

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDBodega = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDBodega"
        If iIDAnden = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDAnden"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania"
        If sIDUsuario = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDUsuario"
        If iIDRol = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDRol"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDBodega = lIDBodega
            Me.DetalleEmbarque.IDAnden = iIDAnden
            Me.DetalleEmbarque.IDCompania = lIDCompania
            Me.DetalleEmbarque.IDUsuario = sIDUsuario
            ' The user goes onto DetalleEmbarque.IDUsuario here, whereas CierraEmbarque stores it
            ' in _IDUsuario. The role goes to _IDRol in both methods.
            Me._IDRol = iIDRol

            Me._SurtidoTareas()
        End If
        Return Not Me._Err
    End Function

    ''' <summary>
    ''' Forced-transaction close. Company, user and role are all required, so a role of 0 is
    ''' rejected. The transport unit and type are optional and default to 0.
    ''' </summary>
    Public Sub CierraEmbarque(ByVal sIDEmbarque As String, _
                              ByVal lIDDetalleEmbarque As Long, ByVal lIDCompania As Long, _
                              ByVal sIDUsuario As String, ByVal iIDRol As Integer, _
                              Optional ByVal iIDUnidadTransporte As Integer = Nothing, _
                              Optional ByVal iIDTipoTransporte As Integer = Nothing)

        Dim dtFechaActual As DateTime = Nothing

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el lIDDetalleEmbarque"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania "
        If sIDUsuario = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDUsuario"
        If iIDRol = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDRol"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDCompania = lIDCompania
            ' User and role are kept on the instance itself rather than on DetalleEmbarque, so
            ' _CierraEmbarque has to find them there.
            Me._IDUsuario = sIDUsuario
            Me._IDRol = iIDRol
            Me.DetalleEmbarque.IDUnidadTransporte = iIDUnidadTransporte
            Me.DetalleEmbarque.IDTipoTransporte = iIDTipoTransporte

            'Forzar inicio y fin de transaccion porque el caso para uso RF lo requiere ya que es de alto nivel.
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._CierraEmbarque()
        End If
    End Sub

    ''' <summary>
    ''' Caller-controlled overload of CierraEmbarque. Its missing-detail message reads "Falta el
    ''' IDDetalleEmbarque", while the forced overload says "Falta el lIDDetalleEmbarque", so code
    ''' matching on _ErrorStr must allow for both.
    ''' </summary>
    Public Sub CierraEmbarque(ByVal sIDEmbarque As String, _
                          ByVal lIDDetalleEmbarque As Long, ByVal lIDCompania As Long, _
                          ByVal sIDUsuario As String, ByVal iIDRol As Integer, _
                          ByVal sInicioTransaccion As String, _
                          ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object, _
                              Optional ByVal iIDUnidadTransporte As Integer = Nothing, _
                              Optional ByVal iIDTipoTransporte As Integer = Nothing)

        Dim dtFechaActual As DateTime = Nothing

        Me._Err = False
        Me._ErrorStr = Nothing

        If sIDEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDEmbarque"
        If lIDDetalleEmbarque = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDDetalleEmbarque"
        If lIDCompania = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDCompania "
        If sIDUsuario = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDUsuario"
        If iIDRol = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el IDRol"
        If sInicioTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de InicioTransaccion"
        If sFinTransaccion = Nothing Then Me._Err = True : Me._ErrorStr = "Falta el valor de FinTransaccion"
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing) Then Me._Err = True : Me._ErrorStr = "Falta el valor de TransaccionDB"

        If Me._Err = False Then

            Me.DetalleEmbarque.IDEmbarque = sIDEmbarque
            Me.DetalleEmbarque.IDDetalleEmbarque = lIDDetalleEmbarque
            Me.DetalleEmbarque.IDCompania = lIDCompania
            Me._IDUsuario = sIDUsuario
            Me._IDRol = iIDRol
            Me.DetalleEmbarque.IDUnidadTransporte = iIDUnidadTransporte
            Me.DetalleEmbarque.IDTipoTransporte = iIDTipoTransporte

            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Me._CierraEmbarque(True)
            oTransaccionDB = Me.TransaccionDB
        End If
    End Sub

    ''' <summary>
    ''' The constructor itself creates none of the holder objects.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates only the holder objects that the chosen operation writes to, and a Tipo not listed
    ''' creates nothing. Pair the case with the method: DetalleEmbarque for CreaDetalleEmbarque,
    ''' AsignaEmbarque or DetalleSalida for AsignaEmbarque, and any case creating DetalleEmbarque
    ''' for LiberaEmbarque, ProcesadorAutomatico, SurtidoTareas and CierraEmbarque.
    ''' </summary>
    Public Sub New(ByVal Tipo As TipoConstructor)
        Select Case Tipo

            Case TipoConstructor.DocumentoSalida
                Me.DocumentoSalida = New DocumentoSalida_Class

            Case TipoConstructor.DetalleSalida
                Me.DocumentoSalida = New DocumentoSalida_Class
                Me.DetalleSalida = New DetalleSalida_Class

            ' AsignaExistencias creates the same single holder as the DocumentoSalida case;
            ' neither creates DetalleSalida, which the AsignaEmbarque methods fill.
            Case TipoConstructor.AsignaExistencias
                Me.DocumentoSalida = New DocumentoSalida_Class

            Case TipoConstructor.Embarque
                Me.Embarque = New Embarque_Class

            Case TipoConstructor.DetalleEmbarque
                Me.Embarque = New Embarque_Class
                Me.DetalleEmbarque = New DetalleEmbarque_Class

            ' Creates DetalleSalida without DocumentoSalida, which is all that the AsignaEmbarque
            ' methods write to.
            Case TipoConstructor.AsignaEmbarque
                Me.DetalleSalida = New DetalleSalida_Class

            ' The last four cases are identical: each creates only DetalleEmbarque, and Embarque
            ' stays unset.
            Case TipoConstructor.LiberaEmbarque
                Me.DetalleEmbarque = New DetalleEmbarque_Class

            Case TipoConstructor.ProcesadorAutomatico
                Me.DetalleEmbarque = New DetalleEmbarque_Class

            Case TipoConstructor.SurtidoTareas
                Me.DetalleEmbarque = New DetalleEmbarque_Class

            Case TipoConstructor.CierraEmbarque
                Me.DetalleEmbarque = New DetalleEmbarque_Class

        End Select
    End Sub

    ''' <summary>
    ''' Private code enums, usable only inside this class. Every member has an explicit value, so
    ''' reordering members never changes the numbers they stand for.
    ''' </summary>
    Private Enum Equipo
        EquipoLORSANIX = -1
    End Enum

    ''' <summary>
    ''' Siga is 0, so a Semaforo variable that was never assigned reads as Siga.
    ''' </summary>
    Private Enum Semaforo
        Siga = 0
        Alto = 1
    End Enum

    Private Enum TipoAgrupacion
        Consolidado = 1
    End Enum

    ''' <summary>
    ''' Libre and Ocupado start at 1, so an unassigned EstadoAnden (0) matches neither member.
    ''' </summary>
    Private Enum EstadoAnden
        Libre = 1
        Ocupado = 2
    End Enum

    ''' <summary>
    ''' These single-member enums all start at 1, so a default-initialised variable of any of them
    ''' holds 0, which matches no named member.
    ''' </summary>
    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum


    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum

    Private Enum EstadoPresurtido
        PorPresurtir = 1
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
    End Enum

    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum

    ''' <summary>
    ''' Creado is 1 and Surtiendo is 4; the codes between them have no member here.
    ''' </summary>
    Private Enum EstadoEmbarque
        Creado = 1
        Surtiendo = 4
    End Enum

    ''' <summary>
    ''' Only codes 1 to 6 and 12 are named. A value in between converts to an EstadoTarea without a
    ''' name.
    ''' </summary>
    Private Enum EstadoTarea
        ProcesarPorColaPeticiones = 1
        ProcesoColaDePeticiones = 2
        EsperaColaDePeticiones = 3
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
        EnEsperaUsuario = 6
        ProcesoManual = 12
    End Enum

    ''' <summary>
    ''' Both members start at 1, so the default 0 matches neither SinBloqueo nor BloqueoPorProceso.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
        BloqueoPorProceso = 2
    End Enum

    ''' <summary>
    ''' As with Bloqueo, the default 0 matches no member.
    ''' </summary>
    Private Enum EstadoUnidadTransporte
        SinAsignar = 1
        Asignado = 2
    End Enum

End Class
