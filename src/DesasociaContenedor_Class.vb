''' <summary>
''' Removes a pallet from its container inside one database transaction. DesasociarConjunto checks
''' its arguments, then _DesasociarConjunto opens the transaction, loads the pallet through the
''' transaction's command and runs the checks in order. The pallet must point to a container other
''' than itself, and that container must exist. Any task on the pallet must be of type 5 or 2, and a
''' non-zero location must be unlocked. If all pass, the pallet's container is set to its own ID, a
''' type 19 transaction record is written and the work is committed; otherwise everything is rolled
''' back, with results carried in the inherited _Err and _ErrorStr.
''' </summary>
Public Class DesasociaContenedor_Class
    Inherits ErrorGenerica_Class

    'constantes de negocios
    Private Enum TipoTransaccion As Integer
        DesasociarAContenedor = 19
    End Enum

    Private Enum TipoTarea As Integer
        PorAsignarUbicacion = 2
        Surtido_ApartadoXSurtido = 5
    End Enum

    Private Enum Bloqueo As Integer
        SinBloqueo = 1
    End Enum

    'datos miembro
    Private _Conjunto As Conjunto_Class
    Private _IDUsuario As String
    Private _IDTipoTransaccion As Integer
    Private _IDRol As Integer
    Private _InicioTransaccion As String
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction object; the code uses its cmd, commit, rollback, Err and ErrorStr
    ''' members.
    ''' </summary>
    Private _TransaccionDB

    'propiedades
    Private Property IDConjunto() As String
        Get
            ' Reads and writes go straight to _Conjunto, so this property only works while
            ' _Conjunto is set; the constructor creates it.
            IDConjunto = _Conjunto.IDConjunto
        End Get
        Set(ByVal value As String)
            _Conjunto.IDConjunto = value
        End Set
    End Property

    Private Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    Private Property IDTipoTransaccion() As Integer
        Get
            IDTipoTransaccion = _IDTipoTransaccion
        End Get
        Set(ByVal value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property

    Private Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal value As Integer)
            _IDRol = value
        End Set
    End Property

    Private Property InicioTransaccion() As String
        Get
            InicioTransaccion = _InicioTransaccion
        End Get
        Set(ByVal value As String)
            _InicioTransaccion = value
        End Set
    End Property

    Private Property FinTransaccion() As String
        Get
            FinTransaccion = _FinTransaccion
        End Get
        Set(ByVal value As String)
            _FinTransaccion = value
        End Set
    End Property

    Private Property TransaccionDB()
        Get
            TransaccionDB = _TransaccionDB
        End Get
        Set(ByVal value)
            _TransaccionDB = value
        End Set
    End Property

    'metodos privados
    Private Sub _Rollback()
        ' Used when validation fails: the validation error stays in _Err and _ErrorStr unless the
        ' rollback itself fails, in which case its error replaces them.
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub

    ''' <summary>
    ''' Commits only when no earlier step set _Err. If the commit fails, its error is kept and a
    ''' rollback is tried, and a rollback error then overwrites it.
    ''' </summary>
    Private Sub _Procesa()
        If _Err = False Then
            TransaccionDB.commit()
            If TransaccionDB.Err = False Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
                TransaccionDB.rollback()
                If TransaccionDB.Err = True Then
                    _Err = TransaccionDB.Err
                    _ErrorStr = TransaccionDB.ErrorStr
                End If
            End If
        Else
            TransaccionDB.rollback()
            If TransaccionDB.Err = True Then
                _Err = TransaccionDB.Err
                _ErrorStr = TransaccionDB.ErrorStr
            End If
        End If
    End Sub

    Private Sub _AgregaTransConjunto()
        Dim TransConjunto As TransConjunto_Class
        TransConjunto = New TransConjunto_Class
        TransConjunto.Comando = _Conjunto.Comando
        ' The pallet's loaded data is copied first, and the fields below are then set explicitly.
        ' The document, exit and equipment fields are cleared or zeroed because a disassociation
        ' has none.
        TransConjunto.CopiaConjunto(_Conjunto)
        TransConjunto.FechaHora = Date.Now()
        TransConjunto.IDUsuario = IDUsuario
        TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        TransConjunto.IDDocumentoMovimientoInterno = Nothing
        TransConjunto.IDDocumentoSalida = Nothing
        TransConjunto.IDDetalleSalida = 0
        TransConjunto.IDSubdetalleSalida = 0
        TransConjunto.IDRol = IDRol
        TransConjunto.IDEquipo = 0

        TransConjunto.Agrega()
        If Not TransConjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = TransConjunto.Err
            _ErrorStr = TransConjunto.ErrorStr
        End If
        TransConjunto = Nothing
    End Sub

    Private Sub _ModificaContenedorConjunto()
        ' Pointing the pallet's container at its own ID is what marks it as free;
        ' _RevisaDatosConjunto treats equal IDs as "not associated".
        _Conjunto.IDContenedor = IDConjunto
        _Conjunto.Modifica()
        If Not _Conjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

    Private Sub _ModificaContenedor()
        _ModificaContenedorConjunto()
        ' The transaction record is written only after the pallet update succeeds, so both run in
        ' the same database transaction or neither is committed.
        If Not Err Then
            _AgregaTransConjunto()
        End If
    End Sub

    Private Sub _Desasociar()
        IDTipoTransaccion = TipoTransaccion.DesasociarAContenedor
        _ModificaContenedor()
    End Sub

    ''' <summary>
    ''' Loads the location by warehouse and location ID. Only a lock state equal to SinBloqueo (1)
    ''' lets the disassociation go on; any other value sets an error.
    ''' </summary>
    Protected Sub _ValidaUbicacion()
        Dim Ubicacion As Ubicacion_Class
        Ubicacion = New Ubicacion_Class
        Ubicacion.IDBodega = _Conjunto.IDBodega
        Ubicacion.IDUbicacion = _Conjunto.IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "No se puede realizar el desasociar del " & _
                            "contenedor porque la ubicacion se encuentra " & _
                            "bloqueada"
            End If
        Else
            _Err = Ubicacion.Err
            _ErrorStr = Ubicacion.ErrorStr
        End If
        Ubicacion = Nothing
    End Sub

    Private Sub _DatosConjuntoTarea()
        Dim ConjuntoTarea As ConjuntoTarea_Class
        Dim CuentaConjuntoTarea As Integer

        ConjuntoTarea = New ConjuntoTarea_Class
        ConjuntoTarea.IDConjunto = _Conjunto.IDConjunto
        CuentaConjuntoTarea = _
            CInt(ConjuntoTarea.CuentaPorCondicion( _
                ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave))
        If Not ConjuntoTarea.Err Then
            ' A pallet with no task row passes. For example, a count of 0 skips the lookup and
            ' clears the error.
            If CuentaConjuntoTarea = 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                ConjuntoTarea.SeleccionaProceso()
                If Not ConjuntoTarea.Err Then
                    ' Only a task of type 5 or type 2 allows the disassociation; any other task
                    ' type blocks it.
                    If ConjuntoTarea.IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                        _Err = False
                        _ErrorStr = Nothing
                    ElseIf ConjuntoTarea.IDTipoTarea = 2 Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = True
                        _ErrorStr = "No hay desasociacion del contenedor porque el pallet " & _
                            _Conjunto.IDConjunto & _
                            " no esta en conjunto tarea con un valor de " & _
                            TipoTarea.PorAsignarUbicacion.ToString & _
                            " o libre de movimiento"
                    End If
                Else
                    _Err = ConjuntoTarea.Err
                    _ErrorStr = ConjuntoTarea.ErrorStr
                End If
            End If
        Else
            _Err = ConjuntoTarea.Err
            _ErrorStr = ConjuntoTarea.ErrorStr
        End If
        ConjuntoTarea = Nothing
    End Sub

    Private Sub _DatosContenedor()
        Dim Contenedor As Contenedor_Class
        Dim CuentaContenedor As Long

        Contenedor = New Contenedor_Class
        Contenedor.IDContenedor = _Conjunto.IDContenedor
        ' The count is taken by the container key copied from the loaded pallet, and any count
        ' above zero means the container exists.
        CuentaContenedor = _
            CLng(Contenedor.CuentaPorCondicion( _
                Contenedor_Class.OpcionCuenta.CuentaPorLlave))
        If Not Contenedor.Err Then
            If CuentaContenedor > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _Err = True
                _ErrorStr = "El pallet " & IDConjunto & _
                            " no esta asociado a ningun contenedor"
            End If
        Else
            _Err = Contenedor.Err
            _ErrorStr = Contenedor.ErrorStr
        End If
        Contenedor = Nothing
    End Sub

    Private Sub _RevisaDatosConjunto()
        ' A pallet whose container ID equals its own ID is already free, so this is an error.
        ' Otherwise the checks run in order: container, task, then location, and each runs only if
        ' the one before left no error.
        If IDConjunto <> _Conjunto.IDContenedor Then
            _DatosContenedor()
            If Not _Err Then
                _DatosConjuntoTarea()
                If Not _Err Then
                    ' A location of 0 means the pallet has no location, so there is nothing to
                    ' check for a lock.
                    If _Conjunto.IDUbicacion <> 0 Then
                        _ValidaUbicacion()
                    End If
                End If
            End If
        Else
            _Err = True
            _ErrorStr = "El pallet " & IDConjunto & _
                        " no esta asociado a ningun contenedor"
        End If
    End Sub

    Private Sub _DatosConjunto()
        _Conjunto.IDConjunto = IDConjunto
        ' Loaded by key through the transaction's command set in _DesasociarConjunto, so the read
        ' shares the transaction that the later update uses.
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _RevisaDatosConjunto()
        Else
            _Err = _Conjunto.Err
            _ErrorStr = _Conjunto.ErrorStr
        End If
    End Sub

    Private Sub _DesasociarConjunto()
        ' The public entry always passes "SI", so a new transaction is opened on each call here.
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If
        _Conjunto.Comando = TransaccionDB.cmd
        _DatosConjunto()
        If Not _Err Then
            _Desasociar()
            _Procesa()
        Else
            _Rollback()
        End If
        ' The pallet object is released after the commit or rollback.
        _Conjunto = Nothing
    End Sub

    Sub DesasociarConjunto(ByVal sIDConjunto As String, _
                           ByVal sIDUsuario As String, _
                           ByVal iIDRol As Integer)
        ' The error state is reset first so that results from an earlier call don't block this
        ' one.
        _Err = False
        _ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            _Err = True
            _ErrorStr = "Falta el IDUsuario"
        End If
        ' Each failed check overwrites the message. If several arguments are missing, the last one
        ' checked (the role) is the one reported.
        If iIDRol = 0 Then
            _Err = True
            _ErrorStr = "Falta el Rol"
        End If
        If Not _Err Then
            IDConjunto = sIDConjunto
            IDUsuario = sIDUsuario
            IDRol = iIDRol
            ' Both flags are set to "SI" so this call owns the transaction from start to finish.
            InicioTransaccion = "SI"
            FinTransaccion = "SI"
            _DesasociarConjunto()
            _Conjunto = Nothing
        End If
    End Sub

    Sub New()
        ' The pallet object must exist before any property reads or writes IDConjunto.
        _Conjunto = New Conjunto_Class
    End Sub

End Class
