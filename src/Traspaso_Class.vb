' Wraps the set-transfer routines inherited from LORSANIX.TraspasoComun_Class behind public calls
' that check their arguments, load them into inherited properties and then run one inherited
' routine. Each checked call resets _Err and _ErrorStr first, so callers read the outcome of the
' latest call from them. Standalone calls set InicioTransaccion and FinTransaccion to "SI". The
' overload taking oTransaccionDB sets both to "NO" and passes its transaction object in and back
' out, so the move can run inside the caller's transaction.
Option Explicit On 

Imports System
Imports System.Data.SqlClient

Public Class Traspaso_Class
    Inherits LORSANIX.TraspasoComun_Class


    'Métodos


    Public Sub ApartaConjuntoParaTraspaso(ByVal sIDConjunto As String, ByVal sIDUsuario As String) 

        ' Every failed check overwrites _ErrorStr, so when several checks fail only the last
        ' message survives: missing both IDs leaves "Falta el IDUsuario".
        _Err = False : _ErrorStr = Nothing
        ' In VB a String compared with Nothing is also equal when empty, so "" counts as missing
        ' here.
        If sIDConjunto = Nothing Then _Err = True : _ErrorStr = "Falta el IDConjunto"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"

        If Not _Err Then

            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            _ApartaConjunto()

            Me._Conjunto = Nothing

        End If

    End Sub

    Public Sub TraspasoInterno(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal lIDBodega As Long, _
                               ByVal lIDUbicacion As Long, ByVal iIDRol As Integer)

        _Err = False : _ErrorStr = Nothing
        If sIDConjunto = Nothing Then _Err = True : _ErrorStr = "Falta el IDConjunto"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        ' For numeric types, = Nothing compares with zero, so an IDBodega, IDUbicacion or IDRol of
        ' 0 is rejected as missing.
        If lIDBodega = Nothing Then _Err = True : _ErrorStr = "Falta el IDBodega"
        If lIDUbicacion = Nothing Then _Err = True : _ErrorStr = "Falta el IDUbicacion"
        If iIDRol = Nothing Then _Err = True : _ErrorStr = "Falta el Rol"

        If Not _Err Then

            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDBodega = lIDBodega
            Me.IDUbicacion = lIDUbicacion
            Me.IDRol = iIDRol
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me.EsDeReabasto = "NO"
            ' The standalone transfers always pass True, so destination validation is chosen only
            ' in the overload that takes _fValidaDestino.
            _TraspasoConjunto(True)

            Me._Conjunto = Nothing

        End If

    End Sub

    Public Sub TraspasoInterno(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal lIDBodega As Long, _
                             ByVal lIDUbicacion As Long, ByVal iIDRol As Integer, ByRef oTransaccionDB As Object, Optional ByVal _fValidaDestino As Boolean = True)

        _Err = False : _ErrorStr = Nothing
        If sIDConjunto = Nothing Then _Err = True : _ErrorStr = "Falta el IDConjunto"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"
        If lIDBodega = Nothing Then _Err = True : _ErrorStr = "Falta el IDBodega"
        If lIDUbicacion = Nothing Then _Err = True : _ErrorStr = "Falta el IDUbicacion"
        If iIDRol = Nothing Then _Err = True : _ErrorStr = "Falta el Rol"
        If oTransaccionDB Is Nothing Then _Err = True : _ErrorStr = "Falta el valor de TransaccionDB"

        If Not _Err Then

            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.IDBodega = lIDBodega
            Me.IDUbicacion = lIDUbicacion
            Me.IDRol = iIDRol

            ' Both flags are "NO" only in this overload, the one call that supplies TransaccionDB
            ' from outside.
            Me.InicioTransaccion = "NO"
            Me.FinTransaccion = "NO"
            Me.EsDeReabasto = "NO"
            Me.TransaccionDB = oTransaccionDB
            _TraspasoConjunto(_fValidaDestino)
            ' Copies TransaccionDB back through the ByRef parameter, so the caller holds whatever
            ' object the inherited routine left in it.
            oTransaccionDB = Me.TransaccionDB
            Me._Conjunto = Nothing

        End If

    End Sub

    Public Sub RechazaConjuntoParaTraspaso(ByVal sIDConjunto As String, ByVal sIDUsuario As String)

        _Err = False : _ErrorStr = Nothing
        If sIDConjunto = Nothing Then _Err = True : _ErrorStr = "Falta el IDConjunto"
        If sIDUsuario = Nothing Then _Err = True : _ErrorStr = "Falta el IDUsuario"

        If Not _Err Then

            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            _RechazaConjunto()

            Me._Conjunto = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Same steps as the first TraspasoInterno, but without the argument checks or the reset of
    ''' _Err, and with EsDeReabasto set to "SI".
    ''' </summary>
    Public Sub TraspasoInternoReabasto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal lIDBodega As Long, _
                             ByVal lIDUbicacion As Long, ByVal iIDRol As Integer)

        'Traspaso de un conjunto en una ubicacion, dentro del almacen.

        Me.IDConjunto = sIDConjunto
        Me.IDUsuario = sIDUsuario
        Me.IDBodega = lIDBodega
        Me.IDUbicacion = lIDUbicacion
        Me.IDRol = iIDRol
        Me.InicioTransaccion = "SI"
        Me.FinTransaccion = "SI"
        Me.EsDeReabasto = "SI"
        _TraspasoConjunto(True)

        Me._Conjunto = Nothing

    End Sub

    ''' <summary>
    ''' The public calls set _Conjunto to Nothing once their checks pass and the routine runs, so
    ''' this is the only place shown that gives an instance a Conjunto_Class.
    ''' </summary>
    Public Sub New()
        Me._Conjunto = New Conjunto_Class()
    End Sub

End Class
