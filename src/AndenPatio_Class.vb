Option Explicit On
Option Strict On
Imports System.Math
Imports System.Data.SqlClient
''' <summary>
''' Each public method clears _Err and _ErrorStr, validates its arguments, copies them into the
''' inherited properties and then runs one inherited worker. The validation result is reported in
''' _Err and _ErrorStr, and the worker is not called when _Err is True.
''' </summary>
Public Class AndenPatio_Class
    Inherits AndenPatioComun_Class
    '================================================================================
    '================================================================================
    'Metodo que realiza las acciones necesarias para asociar un docto a un anden
    Public Sub AsociaDoctoAAnden(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByRef sIDRecepcionTransporte As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' No transaction object is taken here, and both transaction flags are fixed to "SI" below.
        ' The overload that follows takes the flags and the transaction from the caller.
        _ErrorStr = vbNullString
        ' With =, a String equals vbNullString when it is Nothing and also when it is "", so an
        ' empty ID is rejected just like a missing one.
        If sIDDocumentoIngreso = vbNullString Then  '.IDDocumento es null
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            ' Each check overwrites _ErrorStr instead of appending, so when several inputs are
            ' missing only the last failing check's message remains. For example, IDBodega 0 with
            ' an empty IDUsuario ends as "Falta el IDUsuario", not "Falta el IDBodega".
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            ' This overload does not validate the reception ID, so an empty value reaches the
            ' worker as it is.
            IDRecepcionTransporte = sIDRecepcionTransporte
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            ' This overload passes True to the worker. The caller-transaction overload below calls
            ' it with no argument.
            _AsociaDoctoAAnden(True)
            ' The worker's IDRecepcionTransporte is copied back into the ByRef argument, so the
            ' caller receives a reception ID even if it passed none in.
            sIDRecepcionTransporte = IDRecepcionTransporte
            ' Cleared after every call that passed validation, whatever the worker did. A later
            ' call on this instance finds _DocumentoIngreso set to Nothing.
            _DocumentoIngreso = Nothing
        End If
    End Sub
    'Metodo que realiza las acciones necesarias para asociar un docto a un anden
    Public Sub AsociaDoctoAAnden(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByRef sIDRecepcionTransporte As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        'Se inicializa la Variable de Error()
        _Err = False
        _ErrorStr = vbNullString
        If sIDDocumentoIngreso = vbNullString Then  '.IDDocumento es null
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' Only the exact value "NO" makes the transaction object and the reception ID mandatory.
        ' Any other non-empty value skips both checks.
        If sInicioTransaccion = "NO" Then
            ' Comparing a String to Nothing with = is also true for "", so an empty reception ID
            ' fails here as well.
            If sIDRecepcionTransporte = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de IDRecepcionTransporte"
            End If
            ' OrElse stops before ToString when the object is Nothing, so a missing transaction
            ' gives this message instead of a null reference. An object whose ToString returns an
            ' empty string is rejected the same way.
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            IDRecepcionTransporte = sIDRecepcionTransporte
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            ' Assigned even when InicioTransaccion is not "NO", so whatever the caller passed,
            ' including Nothing, reaches the worker.
            TransaccionDB = oTransaccionDB
            _AsociaDoctoAAnden()
            ' Written back to the caller's ByRef variable, so the caller continues with whatever
            ' transaction object the worker left in TransaccionDB.
            oTransaccionDB = TransaccionDB
            ' Returns the worker's reception ID to the caller, as the overload above does.
            sIDRecepcionTransporte = IDRecepcionTransporte
            _DocumentoIngreso = Nothing
        End If
    End Sub
    '========================================================================
    'Metodo que realiza las acciones necesarias para desasociar un docto de un anden
    Public Sub DesasociaDoctoAAnden(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByVal sIDRecepcionTransporte As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Unlike association, the reception ID is always required here. It is ByVal, so nothing is
        ' returned to the caller.
        _ErrorStr = vbNullString
        If sIDDocumentoIngreso = vbNullString Then  '.IDDocumento es null
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDRecepcionTransporte = vbNullString Then 'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el valor de IDRecepcionTransporte"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            IDRecepcionTransporte = sIDRecepcionTransporte
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _DesasociaDoctoAAnden(True)
            _DocumentoIngreso = Nothing
        End If
    End Sub
    'Metodo que realiza las acciones necesarias para desasociar un docto de un anden
    Public Sub DesasociaDoctoAAnden(ByVal sIDDocumentoIngreso As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByVal sIDRecepcionTransporte As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        'Se inicializa la Variable de Error()
        _Err = False
        _ErrorStr = vbNullString
        If sIDDocumentoIngreso = vbNullString Then  '.IDDocumento es null
            _Err = True
            _ErrorStr = "Falta el IDDocumentoIngreso"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDRecepcionTransporte = vbNullString Then 'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el valor de IDRecepcionTransporte"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' With "NO" only the transaction object is added as a requirement, because the reception
        ' ID is already checked unconditionally above.
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDDocumentoIngreso = sIDDocumentoIngreso
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            IDRecepcionTransporte = sIDRecepcionTransporte
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _DesasociaDoctoAAnden()
            ' The transaction object returns to the caller. The reception ID does not, because it
            ' is passed ByVal.
            oTransaccionDB = TransaccionDB
            _DocumentoIngreso = Nothing
        End If
    End Sub
    '========================================================================
    '========================================================================
    'Metodo que realiza las acciones necesarias para liberar un Andén
    Public Sub LiberaAndenSP(ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Frees a dock by warehouse and dock number. No reception ID is asked for here.
        _ErrorStr = vbNullString
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            ' IDRecepcionTransporte is not assigned in this variant, and the worker is called
            ' without an argument. The reception-based overloads below call _LiberaAndenSP(True)
            ' instead.
            _LiberaAndenSP()
            ' Cleared whether or not the release succeeded. A later call on this instance finds
            ' _RecepcionTransporte set to Nothing.
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo que realiza las acciones necesarias para liberar un Andén
    Public Sub LiberaAndenSP(ByVal sIDRecepcionTransporte As String, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Frees the dock by reception alone. IDBodega and IDAnden are neither required nor
        ' assigned, so they keep any earlier value on this instance.
        _ErrorStr = vbNullString
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _LiberaAndenSP(True)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo que realiza las acciones necesarias para liberar un Anden
    Public Sub LiberaAndenSP(ByVal sIDRecepcionTransporte As String, ByVal sIDUsuario As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same as the two-argument overload, but it runs inside the caller's transaction when
        ' sInicioTransaccion is "NO".
        _ErrorStr = vbNullString
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If sIDUsuario = vbNullString Then  'El IDUsuario es null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If sInicioTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            _Err = True
            _ErrorStr = "Falta el valor de FinTransaccion"
        End If
        If sInicioTransaccion = "NO" Then
            If oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString = Nothing Then
                _Err = True
                _ErrorStr = "Falta el valor de TransaccionDB"
            End If
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDUsuario = sIDUsuario
            InicioTransaccion = sInicioTransaccion
            FinTransaccion = sFinTransaccion
            TransaccionDB = oTransaccionDB
            _LiberaAndenSP(True)
            ' Only the transaction object is handed back. The reception ID is ByVal and stays
            ' unchanged for the caller.
            oTransaccionDB = TransaccionDB
            _RecepcionTransporte = Nothing
        End If
    End Sub
    '========================================================================
    'Metodo responsable de asginar un andén a una placa
    Public Sub AsignaAndenDescarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' For a String, Nothing and vbNullString are the same value, so this reset is equal to the
        ' vbNullString reset used in the methods above.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            ' _AccionAnden codes sent by this class are 1 assign for unloading, 2 assign for
            ' loading, 3 and 4 undo those, 5 confirm, 6 unconfirm, 7 start unloading, 8 start
            ' loading, 9 and 10 pending release for unloading and loading, and 11 release. Keep
            ' each public method paired with its code.
            _AccionAnden(1)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de asginar un andén a una placa
    Public Sub AsignaAndenCarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByVal sCargaCamion As String, ByVal sCargaPiso As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Assigning for loading also requires CargaCamion and CargaPiso. Assigning for unloading,
        ' above, takes neither.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sCargaCamion = vbNullString Then 'El CargaCamion es null
            _Err = True
            _ErrorStr = "Falta el CargaCamion"
        End If
        If sCargaPiso = vbNullString Then 'El CargaPiso es null
            _Err = True
            _ErrorStr = "Falta el CargaPiso"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            ' CargaCamion and CargaPiso are assigned only by the loading methods. The unloading
            ' methods leave them at whatever value this instance already holds.
            CargaCamion = sCargaCamion
            CargaPiso = sCargaPiso
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(2)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de desasginar el anden a una placa
    Public Sub DesasignaAndenDescarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(3)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de desasginar el anden a una placa
    Public Sub DesasignaAndenCarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer, ByVal sCargaPiso As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Undoing a loading assignment needs only CargaPiso. CargaCamion keeps its previous value
        ' on the instance.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sCargaPiso = vbNullString Then 'El CargaPiso es null
            _Err = True
            _ErrorStr = "Falta el CargaPiso"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            CargaPiso = sCargaPiso
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(4)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de confirmar el andén a una placa
    Public Sub ConfirmaAnden(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Confirms the dock with the reception ID given directly. No check is made here that the
        ' dock exists or belongs to the reception; the plate variant below adds those checks.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(5)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de confirmar el andén asignado al vehiculo con la placa
    Public Sub ConfirmaAndenPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Resolves the reception from the plate and checks the dock before sending the same code 5
        ' as ConfirmaAnden.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            ' IDBodega, IDUsuario and IDAnden are assigned before the plate lookup and the dock
            ' checks, so they are in place when those run. Only the plate is passed as an
            ' argument.
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            ' Every later step runs only while _Err is still False, so the first failed lookup or
            ' check ends the call with its own result.
            If _Err = False Then
                'Se valida que el IDAnden exista
                _ValidaExisteAnden()
                If _Err = False Then
                    'Se valida que el Anden este asociado a la recepcion
                    _ValidaAndenRecepcion(sPlacas)
                    If _Err = False Then
                        If _Err = False Then
                            InicioTransaccion = "SI"
                            FinTransaccion = "SI"
                            _AccionAnden(5)
                            _RecepcionTransporte = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    'Metodo responsable de desconfirmar el andén a una placa
    Public Sub DesconfirmaAnden(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same inputs as ConfirmaAnden. Only the action code differs.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = 0 Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(6)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de descarga a un auto transporte asignado a un andén
    Public Sub ComienzaDescarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Starting an unload takes no dock. IDAnden is neither validated nor assigned here, so it
        ' keeps any earlier value on the instance.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(7)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de descarga a un auto transporte asignado a un andén
    Public Sub ComienzaDescargaPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The reception is found from the plate. If the lookup sets _Err, unloading does not
        ' start.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            ' IDBodega is assigned before this lookup, so it is already set when the lookup runs.
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(7)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de descarga a un auto transporte asignado a un andén
    Public Sub ComienzaDescargaPorAnden(ByVal lIDBodega As Long, ByVal iIDAnden As Integer, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The reception is found from the dock, so IDAnden has to be non-zero and is assigned
        ' before the lookup.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        ' For an Integer, = Nothing means = 0, so this is the same test as iIDAnden = 0 in the
        ' methods above. Negative values pass.
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDAnden = iIDAnden
            IDUsuario = sIDUsuario
            ' The lookup takes no arguments. IDBodega and IDAnden are assigned above it so they
            ' are already set when it runs, and that order has to stay.
            IDRecepcionTransporte = _ValidaRecepcionTransportePorAnden()
            ' The lookup reports failure through _Err, so when it fails the action below is
            ' skipped and IDRecepcionTransporte keeps whatever the lookup returned.
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(7)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de carga a un auto transporte asignado a un andén
    Public Sub ComienzaCarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The loading counterpart of ComienzaDescarga. It also takes no dock.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(8)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de carga a un auto transporte asignado a un andén
    Public Sub ComienzaCargaPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The plate variant of ComienzaCarga. IDBodega is assigned before the lookup.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(8)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    'Metodo responsable de comenzar las actividades de carga a un auto transporte asignado a un andén
    Public Sub ComienzaCargaPorAnden(ByVal lIDBodega As Long, ByVal iIDAnden As Integer, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The dock variant of ComienzaCarga. IDAnden is assigned before the lookup that depends on
        ' it.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDAnden = iIDAnden
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorAnden()
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(8)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub PendLiberarAndenDescarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Marks an unloading dock as pending release by reception ID. No dock number is taken.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(9)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub PendLiberarAndenDescargaPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The same pending release for unloading, with the reception found from the plate first.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(9)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    Public Sub PendLiberarAndenDescargaPorAnden(ByVal lIDBodega As Long, ByVal iIDAnden As Integer, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The same pending release for unloading, with the reception found from the dock first.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDAnden = iIDAnden
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorAnden()
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(9)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    Public Sub PendLiberarAndenCarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Marks a loading dock as pending release by reception ID. No dock number is taken.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(10)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub PendLiberarAndenCargaPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The same pending release for loading, with the reception found from the plate first.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(10)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    Public Sub PendLiberarAndenCargaPorAnden(ByVal lIDBodega As Long, ByVal iIDAnden As Integer, ByVal sIDUsuario As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The same pending release for loading, with the reception found from the dock first.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDAnden = iIDAnden
            IDUsuario = sIDUsuario
            IDRecepcionTransporte = _ValidaRecepcionTransportePorAnden()
            If _Err = False Then
                If _Err = False Then
                    InicioTransaccion = "SI"
                    FinTransaccion = "SI"
                    _AccionAnden(10)
                    _RecepcionTransporte = Nothing
                End If
            End If
        End If
    End Sub
    Public Sub LiberaAnden(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Releases the dock with the given reception and dock numbers and sends them straight to
        ' code 11 without lookups. The plate variant below checks the pair first.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionAnden(11)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub LiberaAndenPorPlaca(ByVal lIDBodega As Long, ByVal sPlacas As String, ByVal sIDUsuario As String, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The dock must exist and be associated with the plate's reception before code 11 is sent.
        _ErrorStr = Nothing
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sPlacas = vbNullString Then  'Las Placas son null
            _Err = True
            _ErrorStr = "Falta las Placas"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAnden = Nothing Then  'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDAnden = iIDAnden
            ' IDBodega, IDUsuario and IDAnden are assigned before this lookup and before the dock
            ' checks that follow it.
            IDRecepcionTransporte = _ValidaRecepcionTransportePorPlacas(sPlacas)
            If _Err = False Then
                'Se valida que el IDAnden exista
                _ValidaExisteAnden()
                If _Err = False Then
                    'Se valida que el Anden este asociado a la recepcion
                    _ValidaAndenRecepcion(sPlacas)
                    If _Err = False Then
                        If _Err = False Then
                            InicioTransaccion = "SI"
                            FinTransaccion = "SI"
                            _AccionAnden(11)
                            _RecepcionTransporte = Nothing
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    '========================================================================
    '========================================================================
    'Accciones Del cajon
    Public Sub AsignaCajon(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' A slot is identified by area, aisle, side and slot number, and all four are required.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' For an Integer, = Nothing is = 0, so only a zero area, side or slot number is rejected.
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        ' The aisle is a String, so "" fails this check as well as Nothing.
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            ' _AccionCajon codes sent by this class are 1 assign, 2 unassign, 3 confirm, 4
            ' unconfirm and 5 release. Moving from a slot to a dock uses separate workers instead
            ' of a code.
            _AccionCajon(1)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub DesasignaCajon(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same inputs as AsignaCajon, sent as code 2.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionCajon(2)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub ConfirmaCajon(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same inputs as AsignaCajon, sent as code 3.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionCajon(3)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub DesconfirmaCajon(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same inputs as AsignaCajon, sent as code 4.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionCajon(4)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub LiberaCajon(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Same inputs as AsignaCajon, sent as code 5.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionCajon(5)
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub MoverDeCajonAAndenDescarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer, ByVal iIDAnden As Integer)
        'Se inicializa la Variable de Error()
        _Err = False
        ' Needs the full slot address and the target dock. The move uses its own worker instead of
        ' an _AccionCajon or _AccionAnden code.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        If iIDAnden = Nothing Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            IDAnden = iIDAnden
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionMoverDeCajonAAndenDescarga()
            _RecepcionTransporte = Nothing
        End If
    End Sub
    Public Sub MoverDeCajonAAndenCarga(ByVal sIDRecepcionTransporte As String, ByVal lIDBodega As Long, ByVal sIDUsuario As String, ByVal iIDAreaCajon As Integer, ByVal sIDPasilloCajon As String, ByVal iIDLadoCajon As Integer, ByVal iIDCajon As Integer, ByVal iIDAnden As Integer, ByVal sCargaCamion As String, ByVal sCargaPiso As String)
        'Se inicializa la Variable de Error()
        _Err = False
        ' The loading move also requires CargaCamion and CargaPiso, the same as AsignaAndenCarga.
        _ErrorStr = Nothing
        If sIDRecepcionTransporte = vbNullString Then  'El IDRecepcionTransporte es null
            _Err = True
            _ErrorStr = "Falta el IDRecepcionTransporte"
        End If
        If lIDBodega = 0 Then 'El IDBodga es null
            _Err = True
            _ErrorStr = "Falta el IDBodega"
        End If
        If sIDUsuario = vbNullString Then '.IDUsuario es Null
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        If iIDAreaCajon = Nothing Then 'El IDAreaCajon es null
            _Err = True
            _ErrorStr = "Falta el IDAreaCajon"
        End If
        If sIDPasilloCajon = vbNullString Then  'El IDPasilloCajon es null
            _Err = True
            _ErrorStr = "Falta el IDPasilloCajon"
        End If
        If iIDLadoCajon = Nothing Then 'El IDLadoCajon es null
            _Err = True
            _ErrorStr = "Falta el IDLadoCajon"
        End If
        If iIDCajon = Nothing Then 'El IDCajon es null
            _Err = True
            _ErrorStr = "Falta el IDCajon"
        End If
        If iIDAnden = Nothing Then 'El IDAnden es null
            _Err = True
            _ErrorStr = "Falta el IDAnden"
        End If
        If sCargaCamion = vbNullString Then 'El CargaCamion es null
            _Err = True
            _ErrorStr = "Falta el CargaCamion"
        End If
        If sCargaPiso = vbNullString Then  'El CargaPiso es null
            _Err = True
            _ErrorStr = "Falta el CargaPiso"
        End If
        'Sino hubieron anomalias en los parametros se continua
        If _Err = False Then
            IDRecepcionTransporte = sIDRecepcionTransporte
            IDBodega = lIDBodega
            IDUsuario = sIDUsuario
            IDPasilloCajon = sIDPasilloCajon
            IDLadoCajon = iIDLadoCajon
            IDAreaCajon = iIDAreaCajon
            IDCajon = iIDCajon
            IDAnden = iIDAnden
            CargaCamion = sCargaCamion
            CargaPiso = sCargaPiso
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _AccionMoverDeCajonAAndenCarga()
            _RecepcionTransporte = Nothing
        End If
    End Sub
    '========================================================================
#Region "NEW"
    '========================================================================
    'Metodo que se ejecuta al utilizar el constructor
    'Esta clase permite crear objetos a partir de los siguientes datos:
    '-DocumentoIngreso
    '-Recepcion
    'De acuerdo al parametro de <Tipo> es el objeto a crear
    Sub New(ByVal Tipo As AndenPatioComun_Class.TipoConstructor)
        ' Only one of _DocumentoIngreso and _RecepcionTransporte is created here. A Tipo that
        ' matches neither case creates neither. The document methods clear _DocumentoIngreso and
        ' the dock and slot methods clear _RecepcionTransporte, so Tipo matches the group of
        ' methods that later clears that object.
        Select Case Tipo
            Case AndenPatio_Class.TipoConstructor.DocumentoIngreso
                _DocumentoIngreso = New DocumentoIngreso_Class
            Case AndenPatio_Class.TipoConstructor.Recepcion
                _RecepcionTransporte = New RecepcionTransporte_Class
        End Select
    End Sub
#End Region
End Class
