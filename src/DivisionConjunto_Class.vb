''' <summary>
''' Splits a quantity off a stored conjunto into a new conjunto. It also reserves and releases a
''' conjunto for that split through a ConjuntoTarea row. Each public entry point checks its
''' arguments, stores them in private fields and hands control to a private controller. The
''' controller opens or reuses the transaction held in TransaccionDB and points _Conjunto at its
''' command. It then loads and checks the conjunto, does the work, and ends with a commit or
''' rollback in _Procesa. Errors pass through the inherited _Err and _ErrorStr, and nearly every
''' step runs only while _Err is False; labels are generated inside the transaction, and the label
''' file is written only after a successful commit.
''' </summary>
Public Class DivisionConjunto_Class
    Inherits ErrorGenerica_Class
    ''' <summary>
    ''' The conjunto being worked on. New creates it, each controller loads it by ID before any
    ''' work, and each public call that passes its argument checks sets it to Nothing at the end, so
    ''' one instance serves one operation.
    ''' </summary>
    Private _Conjunto As Conjunto_Class
    Private _IDUsuario As String
    ''' <summary>
    ''' Amount to move into the new conjunto. It is only read and written through the Cantidad
    ''' property, which rounds it.
    ''' </summary>
    Private _Cantidad As Double
    Private _IDRol As Integer
    Private _Observacion As String
    ''' <summary>
    ''' Sequence-generated ID of the conjunto created by a split. It is public so callers can read
    ''' it after a split.
    ''' </summary>
    Private _IDConjuntoNuevo As String
    Private _UnaEtiqueta As Boolean
    ''' <summary>
    ''' Label data used by the file step after commit. That step runs only when this holds a value.
    ''' </summary>
    Private _CadenaEtiqueta As String
    Private _Extension As String
    ''' <summary>
    ''' Label level chosen by the caller. Ninguna skips both label generation and the file step, and
    ''' zero is refused as missing.
    ''' </summary>
    Private _IDNivelImpresionEtiqueta As Integer
    Private _IDEtiqueta As Integer
    ''' <summary>
    ''' "SI" makes the controller open its own transaction through TipoTransaccionDB. Any other
    ''' value reuses the object already stored in TransaccionDB.
    ''' </summary>
    Private _InicioTransaccion As String
    ''' <summary>
    ''' Read only by the parameterless _ControlDivisionConjunto, where "NO" does the split without
    ''' committing and "SI" only commits.
    ''' </summary>
    Private _FinTransaccion As String
    ''' <summary>
    ''' Late-bound transaction wrapper whose cmd, commit, rollback, Err and ErrorStr members are
    ''' used here. Its cmd is given to _Conjunto, and objects that copy _Conjunto.Comando share it
    ''' too, so their writes commit or roll back together.
    ''' </summary>
    Private _TransaccionDB As Object
    ''' <summary>
    ''' When True, the split creates a fresh lot for the new conjunto through _AgregaLote instead of
    ''' reusing the original LoteInterno.
    ''' </summary>
    Private _loteInternoNuevo As Boolean
    ''' <summary>
    ''' Compared with the location's IDBloqueo in _ValidaUbicacion. Only this value lets a split
    ''' proceed.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum
    ''' <summary>
    ''' Task state written when a conjunto is reserved, and required when a reservation is rechecked
    ''' or released.
    ''' </summary>
    Private Enum EstadoTarea
        EnProcesoUsuario = 5
    End Enum
    ''' <summary>
    ''' The controllers compare only against Ninguna. Any other level turns on label generation and
    ''' the label file.
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        Ninguna = 1
        Contenedor = 2
        Cajas = 3
        Piezas = 4
        ContenedorCajas = 5
        ContenedorPiezas = 6
        ContenedorCajasPiezas = 7
    End Enum
    ''' <summary>
    ''' Surtido_ApartadoXSurtido tasks are taken over by the reservation and accepted by the
    ''' read-only checks. DivisionConjunto marks a task owned by this split process.
    ''' </summary>
    Private Enum TipoTarea
        Surtido_ApartadoXSurtido = 5
        DivisionConjunto = 12
    End Enum
    ''' <summary>
    ''' DivisionDeConjunto is logged against the original conjunto, and
    ''' CreaConjuntoPorDivisionConjunto against the new one.
    ''' </summary>
    Private Enum TipoTransaccion
        DivisionDeConjunto = 53
        CreaConjuntoPorDivisionConjunto = 54
    End Enum
    Private Property LoteInternoNuevo As Boolean
        Get
            LoteInternoNuevo = _loteInternoNuevo
        End Get
        Set(value As Boolean)
            _loteInternoNuevo = value
        End Set
    End Property
    ''' <summary>
    ''' Has no backing field of its own: it reads and writes the ID on _Conjunto, so it needs
    ''' _Conjunto to exist.
    ''' </summary>
    Private Property IDConjunto() As String
        Get
            IDConjunto = Me._Conjunto.IDConjunto
        End Get
        Set(ByVal Value As String)
            Me._Conjunto.IDConjunto = Value
        End Set
    End Property
    Private Property IDUsuario() As String
        Get
            IDUsuario = Me._IDUsuario
        End Get
        Set(ByVal Value As String)
            Me._IDUsuario = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounds to nDECIMALES on both set and get, so every comparison in the split uses the rounded
    ''' amount. With nDECIMALES at 2, 3.456 is stored and read as 3.46.
    ''' </summary>
    Private Property Cantidad() As Double
        Get
            Cantidad = System.Math.Round(Me._Cantidad, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            Me._Cantidad = System.Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Private Property IDRol() As Integer
        Get
            IDRol = Me._IDRol
        End Get
        Set(ByVal Value As Integer)
            Me._IDRol = Value
        End Set
    End Property
    Private Property Observacion() As String
        Get
            Observacion = Me._Observacion
        End Get
        Set(ByVal Value As String)
            Me._Observacion = Value
        End Set
    End Property
    Public Property IDConjuntoNuevo() As String
        Get
            IDConjuntoNuevo = Me._IDConjuntoNuevo
        End Get
        Set(ByVal Value As String)
            Me._IDConjuntoNuevo = Value
        End Set
    End Property
    Private Property UnaEtiqueta() As Boolean
        Get
            UnaEtiqueta = Me._UnaEtiqueta
        End Get
        Set(ByVal vNewValue As Boolean)
            Me._UnaEtiqueta = vNewValue
        End Set
    End Property
    Private Property CadenaEtiqueta() As String
        Get
            CadenaEtiqueta = Me._CadenaEtiqueta
        End Get
        Set(ByVal Value As String)
            Me._CadenaEtiqueta = Value
        End Set
    End Property
    Private Property Extension() As String
        Get
            Extension = Me._Extension
        End Get
        Set(ByVal Value As String)
            Me._Extension = Value
        End Set
    End Property
    Private Property IDNivelImpresionEtiqueta() As Integer
        Get
            IDNivelImpresionEtiqueta = Me._IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            Me._IDNivelImpresionEtiqueta = Value
        End Set
    End Property
    Private Property IDEtiqueta() As Integer
        Get
            IDEtiqueta = Me._IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            Me._IDEtiqueta = Value
        End Set
    End Property
    Private Property InicioTransaccion() As String
        Get
            InicioTransaccion = Me._InicioTransaccion
        End Get
        Set(ByVal Value As String)
            Me._InicioTransaccion = Value
        End Set
    End Property
    Private Property FinTransaccion() As String
        Get
            FinTransaccion = Me._FinTransaccion
        End Get
        Set(ByVal Value As String)
            Me._FinTransaccion = Value
        End Set
    End Property
    Private Property TransaccionDB() As Object
        Get
            TransaccionDB = Me._TransaccionDB
        End Get
        Set(ByVal vNewValue As Object)
            Me._TransaccionDB = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' Generates labels for the new conjunto (IDConjuntoNuevo) inside the open transaction. It uses
    ''' the IDEtiqueta fetched by _ConfiguracionIngreso, and success clears the error state.
    ''' </summary>
    Private Sub _EtiquetaDivisionConjunto()
        Dim oGeneraEtiqueta As New GeneraEtiqueta_Class
        With oGeneraEtiqueta
            .DivisionConjunto(Me._Conjunto.IDBodega, Me._Conjunto.IDCompania, Me.IDConjuntoNuevo, Me.IDUsuario, Me.IDNivelImpresionEtiqueta, Me.IDEtiqueta, Me.CadenaEtiqueta, Me.Extension, Me.TransaccionDB)
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oGeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Second link of the label chain. It looks up the entry configuration for the original
    ''' conjunto's warehouse, company and entry type to get IDEtiqueta, then generates the labels. A
    ''' failed lookup stops the chain with its error.
    ''' </summary>
    Private Sub _ConfiguracionIngreso(ByVal iIDTipoIngreso As Integer)
        Dim oConfiguracionIngreso As New ConfiguracionIngreso_Class
        With oConfiguracionIngreso
            .IDBodega = Me._Conjunto.IDBodega
            .IDCompania = Me._Conjunto.IDCompania
            .IDTipoIngreso = iIDTipoIngreso
            .SeleccionaProceso()
            If .Err = False Then
                Me.IDEtiqueta = .IDEtiqueta
                Me._EtiquetaDivisionConjunto()
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConfiguracionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' First link of the label chain. It reads the entry document the original conjunto came from,
    ''' to learn its entry type for _ConfiguracionIngreso.
    ''' </summary>
    Private Sub _ControlaEtiqueta()
        Dim oDocumentoIngreso As New DocumentoIngreso_Class
        With oDocumentoIngreso
            .IDDocumentoIngreso = Me._Conjunto.IDDocumentoIngreso
            .SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If .Err = False Then
                Me._ConfiguracionIngreso(.IDTipoIngreso)
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oDocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Writes the label file from IDEtiqueta, Extension and CadenaEtiqueta. The controllers call it
    ''' only after commit, so a failure here sets _Err but the committed split stays in place.
    ''' </summary>
    Private Sub _EtiquetaArchivo()
        Dim oGeneraEtiqueta As New GeneraEtiqueta_Class
        With oGeneraEtiqueta
            .GeneraArchivo(Me.IDUsuario, Me.IDEtiqueta, GeneraEtiqueta_Class.TipoEtiqueta.Conjunto, Me.Extension, Me.CadenaEtiqueta, 1)
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oGeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Creates a lot for the new conjunto. It takes the next number from the lot sequence for the
    ''' warehouse and company, copies product, lot and date fields from the given conjunto, and
    ''' stamps today's date. The insert runs on the transaction's command. Returns the new IDLote,
    ''' or Nothing when the sequence or insert fails, with the cause left in _Err and _ErrorStr.
    ''' </summary>
    Private Function _AgregaLote(ByRef _conjunto As Conjunto_Class) As String
        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
        Dim _Lote As New Lote_Class
        With oSecuencia
            .IDBodega = _conjunto.IDBodega
            .IDCompania = _conjunto.IDCompania
            _Lote.IDLote = .GeneraSecuencia()
            If .Err = False Then
                With _Lote
                    .Comando = Me.TransaccionDB.cmd
                    .IDBodega = _conjunto.IDBodega
                    .IDCompania = _conjunto.IDCompania
                    .IDProducto = _conjunto.IDProducto
                    .LoteFabricante = _conjunto.LoteFabricante
                    .LoteProveedor = _conjunto.LoteProveedor
                    .FechaReanalisis = _conjunto.FechaReanalisis
                    .FechaCaducidad = _conjunto.FechaCaducidad
                    .FechaIngreso = Now.Date
                    .Agrega()
                    If .Err = False Then
                        _AgregaLote = .IDLote
                    Else
                        Me._Err = .Err
                        Me._ErrorStr = .ErrorStr
                    End If
                End With
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oSecuencia = Nothing
        _Lote = Nothing
        _AgregaLote = _AgregaLote
    End Function
    ''' <summary>
    ''' Logs a transaction row against the conjunto passed in (the new one in a split) for the
    ''' Cantidad amount. No Observacion is set here. The Double overload logs against _Conjunto
    ''' instead.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal Conjunto As Conjunto_Class)
        Dim oTransConjunto As New TransConjunto_Class
        With oTransConjunto
            .Comando = Me._Conjunto.Comando
            .CopiaConjunto(Conjunto)
            .FechaHora = Now
            .IDUsuario = Me.IDUsuario
            .IDTipoTransaccion = iIDTipoTransaccion
            .IDDocumentoMovimientoInterno = Nothing
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = 0
            .IDSubdetalleSalida = 0
            .IDRol = Me.IDRol
            .IDEquipo = 0
            .Cantidad = Me.Cantidad
            .Agrega()
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Builds the new conjunto. It takes the next ID from the conjunto sequence, uses it as both
    ''' IDConjunto and IDContenedor, and copies the other fields from the original. It then sets the
    ''' lot, the split quantity and ConjuntoOrigen pointing back at the original, inserts the row
    ''' and logs CreaConjuntoPorDivisionConjunto.
    ''' </summary>
    Private Sub _AgregaConjunto()
        Dim oSecuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        Dim oConjunto As New Conjunto_Class
        With oSecuencia
            .IDBodega = Me._Conjunto.IDBodega
            .IDCompania = Me._Conjunto.IDCompania
            Me.IDConjuntoNuevo = .GeneraSecuencia()
            If .Err = False Then
                With oConjunto
                    .Comando = Me._Conjunto.Comando
                    .Copia(Me._Conjunto)
                    .IDConjunto = Me.IDConjuntoNuevo
                    .IDContenedor = Me.IDConjuntoNuevo
                    ' If _AgregaLote fails, LoteInterno becomes Nothing and _Err is set, yet the
                    ' insert below still runs. The _Err check after it then skips the log, and the
                    ' controller's _Procesa rolls everything back.
                    If _loteInternoNuevo Then
                        .LoteInterno = _AgregaLote(oConjunto)
                    Else
                        .LoteInterno = _Conjunto.LoteInterno
                    End If
                    .Cantidad = Me.Cantidad
                    .ConjuntoOrigen = Me._Conjunto.IDConjunto
                    .Observacion = "Conjunto creado por division de conjunto"
                    .Agrega()
                    If .Err = False Then
                        ' Checks this object's error as well as the insert's, because _AgregaLote
                        ' reports its failure only through _Err.
                        If Me._Err = False Then
                            Me._AgregaTransConjunto(TipoTransaccion.CreaConjuntoPorDivisionConjunto, oConjunto)
                        End If
                    Else
                        Me._Err = .Err
                        Me._ErrorStr = .ErrorStr
                    End If
                End With
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oSecuencia = Nothing
        oConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Receives the signed change, e.g. -10 when 10 units leave. That change, not a new total, is
    ''' written to _Conjunto.Cantidad and handed to Modifica in Ajusta mode.
    ''' </summary>
    Private Sub _ModificaConjunto(ByVal dCantidad As Double)
        Me._Conjunto.Cantidad = dCantidad
        Me._Conjunto.Modifica(Conjunto_Class.TipoModificacion.Ajusta)
        If Me._Conjunto.Err = False Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Rolls back the caller's shared transaction. The earlier error message stays unless the
    ''' rollback itself reports one.
    ''' </summary>
    Private Sub _Rollback()
        Me.TransaccionDB.rollback()
        If Me.TransaccionDB.Err = True Then
            Me._Err = Me.TransaccionDB.Err
            Me._ErrorStr = Me.TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Ends the transaction. With no earlier error it commits; if the commit fails it records that
    ''' error and rolls back. With an earlier error it only rolls back. A rollback failure replaces
    ''' the stored message; otherwise the first error reaches the caller.
    ''' </summary>
    Private Sub _Procesa()
        If Me._Err = False Then
            ' OjO el commit hay que hacerlo al final de cada transaccion
            Me.TransaccionDB.commit()
            If Me.TransaccionDB.Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = Me.TransaccionDB.Err
                Me._ErrorStr = Me.TransaccionDB.ErrorStr
                Me.TransaccionDB.rollback()
                If Me.TransaccionDB.Err = True Then
                    Me._Err = Me.TransaccionDB.Err
                    Me._ErrorStr = Me.TransaccionDB.ErrorStr
                End If
            End If
        Else
            Me.TransaccionDB.rollback()
            If Me.TransaccionDB.Err = True Then
                Me._Err = Me.TransaccionDB.Err
                Me._ErrorStr = Me.TransaccionDB.ErrorStr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the reservation task. It is reached only when the task belongs to the current user
    ''' and is a DivisionConjunto task in EnProcesoUsuario.
    ''' </summary>
    Private Sub _EliminaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class)
        ConjuntoTarea.Elimina()
        If ConjuntoTarea.Err = False Then
            Me._Err = False
            Me._ErrorStr = Nothing
        Else
            Me._Err = ConjuntoTarea.Err
            Me._ErrorStr = ConjuntoTarea.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Takes over an existing task row: switches its type to DivisionConjunto and sets the given
    ''' state and user.
    ''' </summary>
    Private Sub _ModificaConjuntoTarea(ByVal ConjuntoTarea As ConjuntoTarea_Class, ByVal iEstadoTarea As Integer, ByVal sIDUsuario As String)
        With ConjuntoTarea
            .IDTipoTarea = TipoTarea.DivisionConjunto
            .IDEstadoTarea = iEstadoTarea
            .IDUsuario = sIDUsuario
            .Modifica()
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
    End Sub
    ''' <summary>
    ''' Creates the reservation: a DivisionConjunto task in EnProcesoUsuario for this user, at the
    ''' conjunto's current location, with no destination, equipment or quantity in transit.
    ''' </summary>
    Protected Sub _AgregaConjuntoTarea()
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        With oConjuntoTarea
            .Comando = Me._Conjunto.Comando
            .IDConjunto = Me._Conjunto.IDConjunto
            .IDTipoTarea = TipoTarea.DivisionConjunto
            .IDBodega = Me._Conjunto.IDBodega
            .IDUbicacionActual = Me._Conjunto.IDUbicacion
            .IDUbicacionFinal = 0
            .IDEquipo = 0
            .IDEstadoTarea = EstadoTarea.EnProcesoUsuario
            .CantidadTransito = 0
            .IDUsuario = Me.IDUsuario
            .Agrega()
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Logs a transaction against the original conjunto with the given amount and the caller's
    ''' Observacion. In a split it runs before _ModificaConjunto, so the row is built from the
    ''' conjunto as loaded.
    ''' </summary>
    Private Sub _AgregaTransConjunto(ByVal iIDTipoTransaccion As Integer, ByVal dCantidad As Double)
        Dim oTransConjunto As New TransConjunto_Class
        With oTransConjunto
            .Comando = Me._Conjunto.Comando
            .CopiaConjunto(Me._Conjunto)
            .FechaHora = Now
            .IDUsuario = Me.IDUsuario
            .IDTipoTransaccion = iIDTipoTransaccion
            .IDDocumentoMovimientoInterno = Nothing
            .IDDocumentoSalida = Nothing
            .IDDetalleSalida = 0
            .IDSubdetalleSalida = 0
            .IDRol = Me.IDRol
            .IDEquipo = 0
            .Cantidad = dCantidad
            .Observacion = Me.Observacion
            .Agrega()
            If .Err = False Then
                Me._Err = False
                Me._ErrorStr = Nothing
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oTransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Same checks and steps as _DivisionConjunto, reached from the packing entry point. With 25 on
    ''' hand, 10 is split (log, new conjunto of 10, adjustment of -10), while 25 is refused as equal
    ''' and 30 as larger.
    ''' </summary>
    Private Sub _DivisionConjuntoEmpaque()
        ' Cantidad is already rounded here, so an amount that rounds to 0 is refused.
        If Me.Cantidad <= 0 Then
            Me._Err = True
            Me._ErrorStr = "La cantidad para dividir el pallet no puede ser menor a 0."
            Exit Sub
        End If
        ' An equal amount is refused, so a split always leaves part of the quantity on the
        ' original conjunto.
        If Me.Cantidad <> Me._Conjunto.Cantidad Then
            If Me.Cantidad < Me._Conjunto.Cantidad Then
                Me._AgregaTransConjunto(TipoTransaccion.DivisionDeConjunto, Me.Cantidad)
                If Me.Err = False Then
                    Me._AgregaConjunto()
                    If Me.Err = False Then
                        _ModificaConjunto(-1 * Me.Cantidad)
                    End If
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "La cantidad para dividir el pallet no puede ser mayor a la cantidad del pallet"
                Exit Sub
            End If
        Else
            Me._Err = True
            Me._ErrorStr = "La cantidad para dividir el pallet no puede ser igual a la cantidad del pallet"
        End If
    End Sub
    ''' <summary>
    ''' Each step runs only while the error state is clear. The log is written first from the
    ''' original as loaded, then the new conjunto is created, and the original is adjusted only
    ''' after both succeed.
    ''' </summary>
    Private Sub _DivisionConjunto()
        If Me.Cantidad <= 0 Then
            Me._Err = True
            Me._ErrorStr = "La cantidad para dividir el pallet no puede ser menor a 0."
            Exit Sub
        End If
        If Me.Cantidad <> Me._Conjunto.Cantidad Then
            If Me.Cantidad < Me._Conjunto.Cantidad Then
                Me._AgregaTransConjunto(TipoTransaccion.DivisionDeConjunto, Me.Cantidad)
                If Me.Err = False Then
                    Me._AgregaConjunto()
                    If Me.Err = False Then
                        _ModificaConjunto(-1 * Me.Cantidad)
                    End If
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "La cantidad para dividir el pallet no puede ser mayor a la cantidad del pallet"
                Exit Sub
            End If
        Else
            Me._Err = True
            Me._ErrorStr = "La cantidad para dividir el pallet no puede ser igual a la cantidad del pallet"
        End If
    End Sub
    ''' <summary>
    ''' Reserves the conjunto for a split. With no task, one is created. A picking-reservation task
    ''' is taken over for this user. A DivisionConjunto task already in process passes again for the
    ''' same user and fails for anyone else. Every other type or state is an error.
    ''' </summary>
    Private Sub _ApartaDatosConjuntoTarea()
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        With oConjuntoTarea
            .Comando = Me._Conjunto.Comando
            .IDConjunto = Me._Conjunto.IDConjunto
            ' Counting by key decides between inserting a task and reading the one that exists.
            Dim CtaConjuntoTarea As Integer = CInt(.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave))
            If .Err = False Then
                If CtaConjuntoTarea = 0 Then
                    Me._AgregaConjuntoTarea()
                Else
                    .SeleccionaProceso()
                    If .Err = False Then
                        If .IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                            Me._ModificaConjuntoTarea(oConjuntoTarea, EstadoTarea.EnProcesoUsuario, Me.IDUsuario)
                        ElseIf .IDTipoTarea = TipoTarea.DivisionConjunto Then
                            If .IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                                If .IDUsuario = Me.IDUsuario Then
                                    Me._Err = False
                                    Me._ErrorStr = Nothing
                                Else
                                    Me._Err = True
                                    Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                                End If
                            Else
                                Me._Err = True
                                Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString()
                            End If
                        Else
                            Me._Err = True
                            Me._ErrorStr = "No hay division de pallet porque el pallet " & Me._Conjunto.IDConjunto & " no se encuentra en un tipo de tarea " & TipoTarea.DivisionConjunto.ToString()
                        End If
                    Else
                        Me._Err = .Err
                        Me._ErrorStr = .ErrorStr
                    End If
                End If
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto by key and, if found, reserves it. The outcome stays in _Err for
    ''' _Procesa.
    ''' </summary>
    Private Sub _ApartaDatosConjunto()
        Me._Conjunto.IDConjunto = Me.IDConjunto
        Me._Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Me._Conjunto.Err = False Then
            Me._ApartaDatosConjuntoTarea()
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Reservation controller. It always ends the transaction through _Procesa, even when loading
    ''' fails.
    ''' </summary>
    Private Sub _ApartaConjunto()
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        Me._Conjunto.Comando = Me.TransaccionDB.cmd
        Me._ApartaDatosConjunto()
        Me._Procesa()
    End Sub
    ''' <summary>
    ''' Refuses a split when the conjunto's current location has any lock state other than
    ''' SinBloqueo. Lookup errors pass through unchanged.
    ''' </summary>
    Private Sub _ValidaUbicacion()
        Dim oUbicacion As New Ubicacion_Class
        With oUbicacion
            .IDBodega = Me._Conjunto.IDBodega
            .IDUbicacion = Me._Conjunto.IDUbicacion
            .SeleccionaProceso()
            If .Err = False Then
                If .IDBloqueo = Bloqueo.SinBloqueo Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    Me._Err = True
                    Me._ErrorStr = "No se puede realizar la division del pallet porque la ubicacion se encuentra bloqueada"
                End If
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oUbicacion = Nothing
    End Sub
    ''' <summary>
    ''' Read-only task check for the packing path. It accepts no task, a picking-reservation task, a
    ''' task in EnProcesoUsuario owned by this user, and a task of type 8. The state test comes
    ''' first, so a type 8 task in process by another user still fails.
    ''' </summary>
    Private Sub _DatosConjuntoTareaEmpaque()
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        With oConjuntoTarea
            .IDConjunto = Me._Conjunto.IDConjunto
            Dim CtaConjuntoTarea As Integer = CInt(.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave))
            If .Err = False Then
                If CtaConjuntoTarea = 0 Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    .SeleccionaProceso()
                    If .Err = False Then
                        If .IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                            Me._Err = False
                            Me._ErrorStr = Nothing
                        ElseIf .IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If .IDUsuario = Me.IDUsuario Then
                                Me._Err = False
                                Me._ErrorStr = Nothing
                            Else
                                Me._Err = True
                                Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                            End If
                        ElseIf .IDTipoTarea = 8 Then
                            Me._Err = False
                            Me._ErrorStr = Nothing
                        Else
                            Me._Err = True
                            Me._ErrorStr = "No hay division de producto porque el pallet " & Me._Conjunto.IDConjunto & " esta en movimiento en conjunto tarea"
                        End If
                    Else
                        Me._Err = .Err
                        Me._ErrorStr = .ErrorStr
                    End If
                End If
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Read-only task check for the normal split. No task, a picking-reservation task, or any task
    ''' in EnProcesoUsuario owned by this user lets the split go on; anything else is reported as
    ''' the pallet being moved by a task. It neither creates nor removes the reservation.
    ''' </summary>
    Private Sub _DatosConjuntoTarea()
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        With oConjuntoTarea
            .IDConjunto = Me._Conjunto.IDConjunto
            Dim CtaConjuntoTarea As Integer = CInt(.CuentaPorCondicion(ConjuntoTarea_Class.OpcionCuenta.CuentaPorLlave))
            If .Err = False Then
                If CtaConjuntoTarea = 0 Then
                    Me._Err = False
                    Me._ErrorStr = Nothing
                Else
                    .SeleccionaProceso()
                    If .Err = False Then
                        If .IDTipoTarea = TipoTarea.Surtido_ApartadoXSurtido Then
                            Me._Err = False
                            Me._ErrorStr = Nothing
                        ElseIf .IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                            If .IDUsuario = Me.IDUsuario Then
                                Me._Err = False
                                Me._ErrorStr = Nothing
                            Else
                                Me._Err = True
                                Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                            End If
                        Else
                            Me._Err = True
                            Me._ErrorStr = "No hay division de producto porque el pallet " & Me._Conjunto.IDConjunto & " esta en movimiento en conjunto tarea"
                        End If
                    Else
                        Me._Err = .Err
                        Me._ErrorStr = .ErrorStr
                    End If
                End If
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto by key, then runs the packing task check, then the location lock check,
    ''' stopping at the first error.
    ''' </summary>
    Private Sub _DatosConjuntoEmpaque()
        Me._Conjunto.IDConjunto = Me.IDConjunto
        Me._Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Me._Conjunto.Err = False Then
            Me._DatosConjuntoTareaEmpaque()
            If Me._Err = False Then
                Me._ValidaUbicacion()
            End If
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Same load-then-check sequence as the packing path, using the stricter _DatosConjuntoTarea.
    ''' </summary>
    Private Sub _DatosConjunto()
        Me._Conjunto.IDConjunto = Me.IDConjunto
        Me._Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Me._Conjunto.Err = False Then
            Me._DatosConjuntoTarea()
            If Me._Err = False Then
                Me._ValidaUbicacion()
            End If
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Packing controller: opens a transaction if asked, loads and checks, splits, and generates
    ''' labels inside the transaction. It then calls _Procesa, and writes the label file only after
    ''' a successful commit and only when CadenaEtiqueta holds a value.
    ''' </summary>
    Private Sub _ControlDivisionConjuntoEmpaque(ByVal bUnConjunto As Boolean)
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        Me._Conjunto.Comando = Me.TransaccionDB.cmd
        Me._DatosConjuntoEmpaque()
        If Me._Err = False Then
            Me._DivisionConjuntoEmpaque()
            If Me._Err = False Then
                ' Labels are generated before commit, so a label failure sets _Err and the split
                ' is rolled back with it.
                If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then Me._ControlaEtiqueta()
            End If
        End If
        ' Runs on every path, so the transaction is always ended here.
        Me._Procesa()
        If Me._Err = False Then
            If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                If Me.CadenaEtiqueta <> Nothing Then Me._EtiquetaArchivo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normal split controller. It follows the same order as the packing controller.
    ''' </summary>
    Private Sub _ControlDivisionConjunto(ByVal bUnConjunto As Boolean)
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        Me._Conjunto.Comando = Me.TransaccionDB.cmd
        Me._DatosConjunto()
        If Me._Err = False Then
            Me._DivisionConjunto()
            If Me._Err = False Then
                If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then Me._ControlaEtiqueta()
            End If
        End If
        Me._Procesa()
        If Me._Err = False Then
            If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                If Me.CadenaEtiqueta <> Nothing Then Me._EtiquetaArchivo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Transaction-sharing controller. With FinTransaccion "NO" it loads, checks, splits and
    ''' generates labels without committing. With "SI" it skips that work and only commits through
    ''' _Procesa and writes the file, so a caller splits with "NO" and finishes with a later "SI"
    ''' call. Any other value does neither and only rolls back if an error is set.
    ''' </summary>
    Private Sub _ControlDivisionConjunto()
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        If Me.FinTransaccion = "NO" Then
            Me._Conjunto.Comando = Me.TransaccionDB.cmd
            Me._DatosConjunto()
            If Me._Err = False Then
                Me._DivisionConjunto()
                If Me._Err = False Then
                    If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then Me._ControlaEtiqueta()
                End If
            End If
        End If
        If Me.FinTransaccion = "SI" Then
            Me._Procesa()
            If Me._Err = False Then
                If Me.IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                    If Me.CadenaEtiqueta <> Nothing Then Me._EtiquetaArchivo()
                End If
            End If
        Else
            ' On error the shared transaction is rolled back here, so the caller gets back a
            ' transaction with the split undone.
            If Me._Err = True Then Me._Rollback()
        End If
    End Sub
    ''' <summary>
    ''' Releases a reservation. It deletes the task only when it is a DivisionConjunto task in
    ''' EnProcesoUsuario owned by this user. Any other task is reported as an error, and a failed
    ''' lookup passes its error through.
    ''' </summary>
    Private Sub _RechazaDatosConjuntoTarea()
        Dim oConjuntoTarea As New ConjuntoTarea_Class
        With oConjuntoTarea
            .Comando = Me._Conjunto.Comando
            .IDConjunto = Me._Conjunto.IDConjunto
            .SeleccionaProceso()
            If .Err = False Then
                If .IDTipoTarea = TipoTarea.DivisionConjunto Then
                    If .IDEstadoTarea = EstadoTarea.EnProcesoUsuario Then
                        If .IDUsuario = Me.IDUsuario Then
                            Me._EliminaConjuntoTarea(oConjuntoTarea)
                        Else
                            Me._Err = True
                            Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " lo esta procesando el usuario " & .IDUsuario
                        End If
                    Else
                        Me._Err = True
                        Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " no se encuentra en un estado de tarea " & EstadoTarea.EnProcesoUsuario.ToString()
                    End If
                Else
                    Me._Err = True
                    Me._ErrorStr = "El conjunto " & Me._Conjunto.IDConjunto & " no se encuentra en un tipo de tarea " & TipoTarea.DivisionConjunto.ToString()
                End If
            Else
                Me._Err = .Err
                Me._ErrorStr = .ErrorStr
            End If
        End With
        oConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' Loads the conjunto by key before looking at its task, so the release uses the stored ID.
    ''' </summary>
    Private Sub _RechazaDatosConjunto()
        Me._Conjunto.IDConjunto = Me.IDConjunto
        Me._Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Me._Conjunto.Err = False Then
            Me._RechazaDatosConjuntoTarea()
        Else
            Me._Err = Me._Conjunto.Err
            Me._ErrorStr = Me._Conjunto.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Release controller. Like the reservation, it always ends the transaction through _Procesa.
    ''' </summary>
    Private Sub _RechazaConjunto()
        If Me.InicioTransaccion = "SI" Then Me.TransaccionDB = TipoTransaccionDB("strConnSQL")
        Me._Conjunto.Comando = Me.TransaccionDB.cmd
        Me._RechazaDatosConjunto()
        Me._Procesa()
        Me._Conjunto = Nothing
    End Sub
    ''' <summary>
    ''' Public reserve call, always with its own transaction. The argument checks run in turn and
    ''' each failure overwrites _ErrorStr, so with both IDs missing the message is "Falta el
    ''' IDUsuario".
    ''' </summary>
    Public Sub ApartaConjuntoParaDivisionConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If
        If Me._Err = False Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._ApartaConjunto()
            Me._Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Packing split entry with its own transaction. A role or label level of 0 counts as missing,
    ''' because comparing an Integer with Nothing compares it with 0.
    ''' </summary>
    Public Sub ControlDivisionConjuntoEmpaque(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal SLoteInternoNuevo As Boolean = False)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If
        If dCantidad = Nothing And dCantidad <> 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If Me._Err = False Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            ' Cleared so that the file step after commit runs only if CadenaEtiqueta holds a value
            ' after label generation.
            Me.CadenaEtiqueta = Nothing
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.LoteInternoNuevo = SLoteInternoNuevo
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._ControlDivisionConjuntoEmpaque(True)
            Me._Conjunto = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Normal split entry with its own transaction. On success the new conjunto's ID is left in
    ''' IDConjuntoNuevo.
    ''' </summary>
    Public Sub ControlDivisionConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, Optional ByVal SLoteInternoNuevo As Boolean = False)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If
        If dCantidad = Nothing And dCantidad <> 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        If Me._Err = False Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.CadenaEtiqueta = Nothing
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.LoteInternoNuevo = SLoteInternoNuevo
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._ControlDivisionConjunto(True)
            Me._Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Overload for a caller-managed transaction. Label data, extension and the transaction object
    ''' come in and go back ByRef, so the caller can continue with them. It takes no lot flag, so
    ''' LoteInternoNuevo keeps the field's value, False on a new instance.
    ''' </summary>
    Public Sub ControlDivisionConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String, ByVal dCantidad As Double, ByVal iIDRol As Integer, ByVal sObservacion As String, ByVal iIDNivelImpresionEtiqueta As Integer, ByRef sCadenaEtiqueta As String, ByRef sExtension As String, ByVal sInicioTransaccion As String, ByVal sFinTransaccion As String, ByRef oTransaccionDB As Object)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If
        If dCantidad = Nothing And dCantidad <> 0 Then
            Me._Err = True
            Me._ErrorStr = "Falta la Cantidad"
        End If
        If iIDRol = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el Rol"
        End If
        If iIDNivelImpresionEtiqueta = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDNivelImpresionEtiqueta"
        End If
        ' Both transaction flags are required here, since they select which part of
        ' _ControlDivisionConjunto runs.
        If sInicioTransaccion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de InicioTransaccion"
        End If
        If sFinTransaccion = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de FinTransaccion"
        End If
        ' Reusing a transaction (InicioTransaccion "NO") needs the caller's transaction object.
        If sInicioTransaccion = "NO" AndAlso (oTransaccionDB Is Nothing OrElse oTransaccionDB.ToString() = Nothing) Then
            Me._Err = True
            Me._ErrorStr = "Falta el valor de TransaccionDB"
        End If

        If Me._Err = False Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.Cantidad = dCantidad
            Me.IDRol = iIDRol
            Me.Observacion = sObservacion
            Me.CadenaEtiqueta = sCadenaEtiqueta
            Me.Extension = sExtension
            Me.IDNivelImpresionEtiqueta = iIDNivelImpresionEtiqueta
            Me.InicioTransaccion = sInicioTransaccion
            Me.FinTransaccion = sFinTransaccion
            Me.TransaccionDB = oTransaccionDB
            Me._ControlDivisionConjunto()
            ' Hands back the transaction, including one opened here when InicioTransaccion was
            ' "SI", so a later call with "NO" can continue it.
            oTransaccionDB = Me.TransaccionDB
            sCadenaEtiqueta = Me.CadenaEtiqueta
            sExtension = Me.Extension
            Me._Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Public release call with its own transaction. It uses the same argument check order as the
    ''' reserve call.
    ''' </summary>
    Public Sub RechazaConjuntoParaDivisionConjunto(ByVal sIDConjunto As String, ByVal sIDUsuario As String)
        Me._Err = False
        Me._ErrorStr = Nothing
        If sIDConjunto = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDConjunto"
        End If
        If sIDUsuario = Nothing Then
            Me._Err = True
            Me._ErrorStr = "Falta el IDUsuario"
        End If
        If Me._Err = False Then
            Me.IDConjunto = sIDConjunto
            Me.IDUsuario = sIDUsuario
            Me.InicioTransaccion = "SI"
            Me.FinTransaccion = "SI"
            Me._RechazaConjunto()
            Me._Conjunto = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Creates the only _Conjunto this object uses. Each public call sets it to Nothing afterwards,
    ''' so each operation needs a fresh instance.
    ''' </summary>
    Public Sub New()
        Me._Conjunto = New Conjunto_Class
    End Sub
End Class
