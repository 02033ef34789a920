' Cancels the rows returned by the DocumentosVencidos query inside one database transaction. For
' each row it first releases any assigned stock through
' AsignaExistencia_Class.DesAsignaDetalleSalida, then records the NoAutorizado reason with
' Modifica on the transaction's command. The first failure stops the loop and rolls back every
' row; otherwise all the changes are committed together.
Imports System.Timers

Public Class CancelacionAutomatica_Class : Inherits ErrorGenerica_Class

    Public Sub _CancelaVencidos()
        Dim clsRevision As New DetalleSalida_Class
        Dim TrnConn = New Object
        Dim LDsRev As DataSet
        LDsRev = clsRevision.Selecciona(DetalleSalida_Class.TipoConsulta.DocumentosVencidos)
        Dim x As DataTable = Nothing
        If clsRevision.Err = False Then
            x = LDsRev.Tables(0)
            If x.Rows.Count > 0 Then
                Dim intTotal As Integer = x.Rows.Count
                Dim intRegistro As Integer = 0
                ' The transaction is opened only when there are rows, so an empty result neither
                ' commits nor rolls back.
                TrnConn = TipoTransaccionDB("strConnSQL")

                ' The loop checks this class's own error flag, so a failure on any row ends it
                ' before the next row is touched.
                While intRegistro < intTotal And Not [Err]
                    With clsRevision
                        .Comando = TrnConn.Cmd
                        Dim y = x.Rows(intRegistro)
                        ' IIf evaluates both branches, and Nothing converts to 0 for Double and
                        ' Integer, so a null CantidadAsignada or IDEstadoAsignacion reads as 0.
                        Dim dblCantidadAsignada As Double = IIf(y.IsNull("CantidadAsignada"), Nothing, y("CantidadAsignada"))
                        Dim intEstadoAsignacion As Integer = IIf(y.IsNull("IDEstadoAsignacion"), Nothing, y("IDEstadoAsignacion"))
                        Dim clsAsignaExistencia As AsignaExistencia_Class
                        ' Stock is released only when the assigned quantity is positive and the
                        ' assignment state is above 1. For example, quantity 5 with state 2
                        ' releases stock, while state 1 or quantity 0 goes straight to the
                        ' cancellation.
                        If Not dblCantidadAsignada = Nothing And dblCantidadAsignada > 0 And Not intEstadoAsignacion = Nothing And intEstadoAsignacion > 1 Then
                            clsAsignaExistencia = New AsignaExistencia_Class
                            clsAsignaExistencia.IDDocumentoSalida = y("IDDocumentoSalida")
                            clsAsignaExistencia.IDDetalleSalida = y("IDDetalleSalida")
                            clsAsignaExistencia.IDSubDetalleSalida = y("IDSubDetalleSalida")
                            clsAsignaExistencia.DesAsignaDetalleSalida(TrnConn)
                            If clsAsignaExistencia.Err = True Then
                                _Err = clsAsignaExistencia.Err
                                _ErrorStr = clsAsignaExistencia.ErrorStr
                            End If
                        End If
                        ' The cancellation runs only if the release succeeded, and it uses the
                        ' same transaction command set above.
                        If Not [Err] Then
                            .IDDocumentoSalida = y("IDDocumentoSalida")
                            .IDDetalleSalida = y("IDDetalleSalida")
                            .IDSubDetalleSalida = y("IDSubDetalleSalida")
                            .IDMotivoCancelacion = DetalleSalida_Class.TipoMotivoCancelacion.NoAutorizado
                            .Modifica(DetalleSalida_Class.TipoModificacion.MotivoCancelacion)
                            If clsRevision.Err = True Then
                                _Err = clsRevision.Err
                                _ErrorStr = clsRevision.ErrorStr
                            End If
                        End If
                    End With
                    intRegistro += 1
                End While

                If Not [Err] Then
                    TrnConn.Commit()
                Else
                    TrnConn.RollBack()
                End If
            End If
        Else
            _Err = clsRevision.Err
            _ErrorStr = clsRevision.ErrorStr
        End If
        If LDsRev IsNot Nothing Then
            LDsRev.Dispose()
            LDsRev = Nothing
        End If
        If x IsNot Nothing Then
            x.Dispose()
            x = Nothing
        End If
    End Sub
    Public Sub CancelaVencidos()
        _CancelaVencidos()
    End Sub
End Class
