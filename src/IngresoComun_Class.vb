''' <summary>
''' Receives goods into the warehouse against an inbound document, turning a received quantity into
''' pallet records (conjuntos) and updating every record that tracks the receipt. A receipt loads
''' the document header and detail line, reads the per-product receiving configuration and pack
''' data, and splits the quantity into pallet-sized amounts. It then creates a lot, a conjunto, its
''' task and its history row for each amount, and afterwards updates detail, received-detail,
''' distribution, document state and transport reception. The steps share state through protected
''' fields (_DocumentoIngreso, _DetalleIngreso, _ConfiguracionIngreso, Cantidad, CajaXConjunto,
''' UnidadXCaja, IDArmado) and report failure through the inherited _Err/_ErrorStr pair; each step
''' generally runs only while _Err is False. Writes go through the command of TransaccionDB, and
''' InicioTransaccion/FinTransaccion set to "SI" decide whether a call opens that transaction and
''' whether it commits through _Procesa or only rolls back on error.
''' </summary>
Public Class IngresoComun_Class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Header of the inbound document being received. Its Comando is handed to every helper entity
    ''' created in this class, so all their writes share one command and the transaction behind it.
    ''' </summary>
    Protected _DocumentoIngreso As DocumentoIngreso_Class
    ''' <summary>
    ''' Current detail line. _DetallesIngreso reuses this single instance for every row by
    ''' overwriting its keys and quantities, so whatever a step leaves here is what the next step
    ''' reads.
    ''' </summary>
    Protected _DetalleIngreso As DetalleIngreso_Class
    ''' <summary>
    ''' Copy of the receiving configuration for the current warehouse, company, receipt type and
    ''' product; its flags are the literal strings "SI"/"NO" and are compared as such.
    ''' </summary>
    Protected _ConfiguracionIngreso As Configuracion
    Protected _ConfiguracionCompania As ConfiguracionCompania_Class
    ''' <summary>
    ''' Note that _AgregaConjunto and _ControlaIngreso each declare a local variable with this same
    ''' name, which hides the field inside those methods.
    ''' </summary>
    Protected _Conjunto As Conjunto_Class
    Protected _IDBodega As Long
    Protected _IDCompania As Long
    Protected _IDTipoIngreso As Integer
    Protected _IDProducto As String
    Protected _IDUsuario As String
    Protected _IDTipoTransaccion As Integer
    Protected _IDTipoContenedor As Integer
    Protected _IDEstadoCalidad As String
    ''' <summary>
    ''' Pack selector with sentinel meanings: greater than zero loads that pack directly, -2 takes
    ''' the first pack returned without checking the document origin, and -1 lets _AgregaConjunto
    ''' resolve it from ArmadoOrigen when the warehouse measures capacity by volume.
    ''' </summary>
    Protected _IDArmado As Integer

    ''' <summary>
    ''' Written into each new task as its current location; conjuntos themselves are created with
    ''' location 0.
    ''' </summary>
    Protected _IDUbicacion As Long

    Protected _DocumentoAlternativo As String
    Protected _LoteFabricante As String
    Protected _LoteProveedor As String
    Protected _FacturaOriginal As String
    Protected _IDRecepcionTransporte As String
    Protected _NumeroPartidaOriginal As Long
    Protected _FechaFactura As Date
    Protected _Observacion As String
    Protected _Nota1 As String
    Protected _Nota2 As String
    ''' <summary>
    ''' Quantity handled by the current receipt; the property rounds it to nDECIMALES both when it
    ''' is stored and when it is read.
    ''' </summary>
    Protected _Cantidad As Double
    Protected _IDRol As Integer
    Protected _IDNivelImpresionEtiqueta As Integer
    Protected _IDImpresora As String
    Protected _FactorIngresoAlmacen As Double
    ''' <summary>
    ''' Filled by _DatosUnidadMedida and stamped on every conjunto created afterwards.
    ''' </summary>
    Protected _IDUnidadMedida As String
    Protected _FechaCaducidad As Date
    Protected _FechaReanalisis As Date
    ''' <summary>
    ''' CajaXConjunto times UnidadXCaja is the capacity of one full pallet; _CalculaConjuntos,
    ''' _ArmaConjuntos, _ValidaAgregaLote and the quality sampling all derive their numbers from
    ''' this product.
    ''' </summary>
    Protected _CajaXConjunto As Integer
    Protected _UnidadXCaja As Double


    Protected _IDContenedor As String
    Protected _IDDestino As String
    ''' <summary>
    ''' Destination type loaded by _DatosDestino; compared with TipoDestino.Almacen to detect that
    ''' the destination is this same warehouse.
    ''' </summary>
    Protected _IDTipoDestino As Integer

    ''' <summary>
    ''' "SI" means this call opens TransaccionDB itself; FinTransaccion "SI" means it also commits
    ''' or rolls back, otherwise the transaction is left open for the caller unless an error forces
    ''' a rollback.
    ''' </summary>
    Protected _InicioTransaccion As String
    Protected _FinTransaccion As String
    ''' <summary>
    ''' Declared without a type, so it is late-bound: the code relies on it exposing cmd, commit,
    ''' rollback, Err and ErrorStr.
    ''' </summary>
    Protected _TransaccionDB
    ''' <summary>
    ''' Ninguna switches off every label step that runs after a successful receipt.
    ''' </summary>
    Protected Enum NivelImpresionEtiqueta
        Ninguna = 1
        Procesador_Automatico = 8
    End Enum
    ''' <summary>
    ''' Value-type copy of ConfiguracionIngreso_Class. Being a structure, calling its methods
    ''' through the field _ConfiguracionIngreso modifies the field in place.
    ''' </summary>
    Protected Structure Configuracion
        Dim PesarProducto As String
        Dim DistribucionIngreso As String
        Dim NuevoLoteArmadoCompleto As String
        Dim NuevoLoteArmadoIncompleto As String
        Dim AplicaPreVerificacion As String
        Dim LoteDeterminaConjunto As String
        Dim TipoLoteDeterminaConjunto As String
        Dim AplicaControlCalidad As String
        Dim ControlCalidadPorcentaje As String
        Dim ControlCalidadIDEstadoCalidad As String


        ''' <summary>
        ''' Clears only the first five flags, but _DatosConfiguracionIngreso always calls Asigna
        ''' right after it, which overwrites all ten.
        ''' </summary>
        Sub Reinicia()
            PesarProducto = Nothing
            DistribucionIngreso = Nothing
            NuevoLoteArmadoCompleto = Nothing
            NuevoLoteArmadoIncompleto = Nothing
            AplicaPreVerificacion = Nothing
        End Sub

        ''' <summary>
        ''' Copies all ten flags, including the quality-control ones that _ControlaIngreso and
        ''' _AgregaConjunto read.
        ''' </summary>
        Sub Asigna(ByVal ConfiguracionIngreso As ConfiguracionIngreso_Class)
            PesarProducto = ConfiguracionIngreso.PesarProducto
            DistribucionIngreso = ConfiguracionIngreso.DistribucionIngreso
            NuevoLoteArmadoCompleto = ConfiguracionIngreso.NuevoLoteArmadoCompleto
            NuevoLoteArmadoIncompleto = ConfiguracionIngreso.NuevoLoteArmadoIncompleto
            AplicaPreVerificacion = ConfiguracionIngreso.AplicaPreVerificacion
            LoteDeterminaConjunto = ConfiguracionIngreso.LoteDeterminaConjunto
            TipoLoteDeterminaConjunto = ConfiguracionIngreso.TipoLoteDeterminaConjunto
            AplicaControlCalidad = ConfiguracionIngreso.AplicaControlCalidad
            ControlCalidadPorcentaje = ConfiguracionIngreso.ControlCalidadPorcentaje
            ControlCalidadIDEstadoCalidad = ConfiguracionIngreso.ControlCalidadIDEstadoCalidad
        End Sub
    End Structure
    ''' <summary>
    ''' State numbers shared with the stored document and detail rows; _DatosDocumentoIngreso
    ''' compares against the literals 1 and 2, which correspond to PorRecibir and RecibidoParcial.
    ''' </summary>
    Protected Enum EstadoIngreso
        PorRecibir = 1
        RecibidoParcial = 2
        Recibido = 3
    End Enum
    ''' <summary>
    ''' Condition numbers evaluated by RevisaCondicionIngreso together with the receipt state.
    ''' </summary>
    Protected Enum CondicionIngreso
        IngresoTotal = 1
        IngresoParcialUnico = 2
        IngresoParcialMultiple = 3
    End Enum
    Protected Enum TipoDestino
        Almacen = 5
    End Enum
    Protected Enum TipoTransaccion
        CreaConjunto = 1
    End Enum
    Protected Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum
    Protected Enum EstadoRecepcion
        ComienzaDescarga = 3
    End Enum
    Protected Enum TipoTarea
        PorVerificarConjunto = 1
        PorPreverificarConjunto = 13
    End Enum
    Protected Enum EstadoTarea
        PorEjecutarPorUsuario = 4
    End Enum
    ''' <summary>
    ''' Delegates to the header object, so _DocumentoIngreso must be assigned before this property
    ''' is used.
    ''' </summary>
    Protected Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _DocumentoIngreso.IDDocumentoIngreso = Value
        End Set
    End Property
    ''' <summary>
    ''' Delegates to the detail object; _DetalleIngreso must be assigned first.
    ''' </summary>
    Protected Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _DetalleIngreso.IDDetalleIngreso = Value
        End Set
    End Property
    Protected Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Protected Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Protected Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    Protected Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property
    Protected Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Protected Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    Protected Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Protected Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Protected Property IDArmado() As Integer
        Get
            Return _IDArmado
        End Get
        Set(ByVal Value As Integer)
            _IDArmado = Value
        End Set
    End Property
    Protected Property DocumentoAlternativo() As String
        Get
            Return _DocumentoAlternativo
        End Get
        Set(ByVal Value As String)
            _DocumentoAlternativo = Value
        End Set
    End Property
    Protected Property LoteFabricante() As String
        Get
            Return _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property
    Protected Property LoteProveedor() As String
        Get
            Return _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property
    Protected Property FacturaOriginal() As String
        Get
            Return _FacturaOriginal
        End Get
        Set(ByVal Value As String)
            _FacturaOriginal = Value
        End Set
    End Property
    Protected Property IDRecepcionTransporte() As String
        Get
            Return _IDRecepcionTransporte
        End Get
        Set(ByVal Value As String)
            _IDRecepcionTransporte = Value
        End Set
    End Property
    Protected Property NumeroPartidaOriginal() As Long
        Get
            Return _NumeroPartidaOriginal
        End Get
        Set(ByVal Value As Long)
            _NumeroPartidaOriginal = Value
        End Set
    End Property
    Protected Property FechaFactura() As Date
        Get
            Return _FechaFactura
        End Get
        Set(ByVal Value As Date)
            _FechaFactura = Value
        End Set
    End Property
    Protected Property FechaCaducidad() As Date
        Get
            Return _FechaCaducidad
        End Get
        Set(ByVal Value As Date)
            _FechaCaducidad = Value
        End Set
    End Property
    Protected Property CajaXConjunto() As Integer
        Get
            Return _CajaXConjunto
        End Get
        Set(ByVal Value As Integer)
            _CajaXConjunto = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounds to nDECIMALES on both set and get, so the capacity product and the equality test in
    ''' _ValidaAgregaLote work on rounded values.
    ''' </summary>
    Protected Property UnidadXCaja() As Double
        Get
            Return (System.Math.Round(_UnidadXCaja, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _UnidadXCaja = (System.Math.Round(Value, nDECIMALES))
        End Set
    End Property
    Protected Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property
    Protected Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property
    Protected Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property
    Protected Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Rounded like UnidadXCaja; note that CInt(Cantidad) in the label code then applies banker's
    ''' rounding on top, so 12.5 becomes 12.
    ''' </summary>
    Protected Property Cantidad() As Double
        Get
            Return (System.Math.Round(_Cantidad, nDECIMALES))
        End Get
        Set(ByVal Value As Double)
            _Cantidad = (System.Math.Round(Value, nDECIMALES))
        End Set
    End Property
    Protected Property IDRol() As Integer
        Get
            IDRol = _IDRol
        End Get
        Set(ByVal Value As Integer)
            _IDRol = Value
        End Set
    End Property
    Protected Property IDNivelImpresionEtiqueta() As Integer
        Get
            IDNivelImpresionEtiqueta = _IDNivelImpresionEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresionEtiqueta = Value
        End Set
    End Property
    Protected Property IDImpresora() As String
        Get
            IDImpresora = _IDImpresora
        End Get
        Set(ByVal Value As String)
            _IDImpresora = Value
        End Set
    End Property
    Protected Property IDContenedor() As String
        Get
            Return _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property
    Protected Property IDDestino() As String
        Get
            Return _IDDestino
        End Get
        Set(ByVal Value As String)
            _IDDestino = Value
        End Set
    End Property
    Protected Property InicioTransaccion() As String
        Get
            Return _InicioTransaccion
        End Get
        Set(ByVal Value As String)
            _InicioTransaccion = Value
        End Set
    End Property
    Protected Property FinTransaccion() As String
        Get
            FinTransaccion = _FinTransaccion
        End Get
        Set(ByVal Value As String)
            _FinTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Untyped property over _TransaccionDB; the creation methods assign it from TipoTransaccionDB
    ''' when InicioTransaccion is "SI".
    ''' </summary>
    Protected Property TransaccionDB()
        Get
            Return _TransaccionDB
        End Get
        Set(ByVal Value)
            _TransaccionDB = Value
        End Set
    End Property
    ''' <summary>
    ''' Rolls back and overwrites the error only when the rollback itself fails, so in the usual
    ''' case the error that caused the rollback is the one kept.
    ''' </summary>
    Protected Sub _Rollback()
        TransaccionDB.rollback()
        If TransaccionDB.Err = True Then
            _Err = TransaccionDB.Err
            _ErrorStr = TransaccionDB.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Commits when no step failed and clears the error. If the commit fails, its error is recorded
    ''' and a rollback is attempted; a failed rollback replaces that message. If _Err was already
    ''' set, the transaction is only rolled back.
    ''' </summary>
    Protected Sub _Procesa()
        If Not _Err Then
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
    ''' <summary>
    ''' Builds a date from a configured default holding three comma-separated pieces (base, amount,
    ''' unit), read by three successive ObtieneSubCadena calls on the same string. With pieces Hoy,
    ''' 5 and Dia the result is today plus five days. If the base is not "Hoy", the amount is added
    ''' to CDate(Nothing); a missing piece returns CDate(Nothing); an unrecognised unit leaves the
    ''' base date unchanged.
    ''' </summary>
    Private Function ValorDefaultFecha(ByVal ValorDefault As String) As Date
        Dim sCantidad As String
        Dim sTiempo As String
        Dim sIntervalo As String
        Dim dFecha As Date

        dFecha = CDate(Nothing)
        sCantidad = ObtieneSubCadena(ValorDefault, ",")
        If sCantidad <> Nothing Then
            sTiempo = ObtieneSubCadena(ValorDefault, ",")
            If sTiempo <> Nothing Then
                sIntervalo = ObtieneSubCadena(ValorDefault, ",")
                If sIntervalo <> Nothing Then
                    If sCantidad = "Hoy" Then dFecha = System.DateTime.Today
                    Select Case sIntervalo
                        Case "Dia"
                            ' CDbl on the amount raises if the piece is not numeric; nothing in
                            ' this function catches it.
                            dFecha = DateAdd(DateInterval.Day, CDbl(sTiempo), dFecha)
                        Case "Mes"
                            dFecha = DateAdd(DateInterval.Month, CDbl(sTiempo), dFecha)
                        Case "Anio"
                            dFecha = DateAdd(DateInterval.Year, CDbl(sTiempo), dFecha)
                    End Select
                End If
            End If
        End If

        ValorDefaultFecha = dFecha
    End Function

    ''' <summary>
    ''' Looks up the transport reception by key and, only when it has an appointment id, marks that
    ''' appointment as met through Cita_Class.CumpleCita with both yard flags "NO" and the shared
    ''' transaction. When there is no appointment, _Err is left as it was.
    ''' </summary>
    Protected Sub _RevisaCitaTransporte(ByVal sIDRecepcion As String)
        Dim _RecepcionTransporte As RecepcionTransporte_Class
        Dim _Cita As Cita_Class
        Dim sYardIn As String = "NO"
        Dim sYardOut As String = "NO"
        _RecepcionTransporte = New RecepcionTransporte_Class
        _Cita = New Cita_Class
        _RecepcionTransporte.Comando = _DocumentoIngreso.Comando
        _RecepcionTransporte.IDRecepcionTransporte = sIDRecepcion
        _RecepcionTransporte.SeleccionaProceso(RecepcionTransporte_Class.OpcionConsulta.SeleccionaLlave)
        If Not _RecepcionTransporte.Err Then
            If _RecepcionTransporte.IDCitaTransporte <> Nothing Then
                _Cita.CumpleCita(_RecepcionTransporte.IDCitaTransporte, IDUsuario, sYardIn, sYardOut, TransaccionDB)
                If Not _Cita.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _Cita.Err
                    _ErrorStr = _Cita.ErrorStr
                End If
            End If
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If
        _Cita = Nothing
        _RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Passes this receipt's Cantidad as the received amount of an existing reception-detail row;
    ''' how it is combined with the stored value is up to RecepcionDetIngreso_Class.Modifica.
    ''' </summary>
    Protected Sub _ModificaRecepcionDetIngreso(ByVal _RecepcionDetIngreso As RecepcionDetIngreso_Class)
        _RecepcionDetIngreso.CantidadRecibida = Cantidad
        _RecepcionDetIngreso.Modifica(RecepcionDetIngreso_Class.TipoModificacion.Recibida)
        If Not _RecepcionDetIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionDetIngreso.Err
            _ErrorStr = _RecepcionDetIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' New reception-detail row: the ordered amount comes from the current detail line and the
    ''' received amount from this receipt.
    ''' </summary>
    Protected Sub _AgregaRecepcionDetIngreso(ByVal _RecepcionDetIngreso As RecepcionDetIngreso_Class)
        _RecepcionDetIngreso.CantidadPedida = _DetalleIngreso.CantidadPedida
        _RecepcionDetIngreso.CantidadRecibida = Cantidad
        _RecepcionDetIngreso.Agrega()
        If Not _RecepcionDetIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _RecepcionDetIngreso.Err
            _ErrorStr = _RecepcionDetIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Upsert keyed by reception, document and detail line: a count greater than zero loads the row
    ''' and modifies it, otherwise a new row is added. A failed count or load stops here with the
    ''' entity's error.
    ''' </summary>
    Protected Sub _DatosRecepcionDetIngreso(ByVal sIDRecepcion As String)
        Dim _RecepcionDetIngreso As RecepcionDetIngreso_Class
        Dim Cuenta As Double

        _RecepcionDetIngreso = New RecepcionDetIngreso_Class
        _RecepcionDetIngreso.Comando = _DocumentoIngreso.Comando
        _RecepcionDetIngreso.IDRecepcionTransporte = sIDRecepcion
        _RecepcionDetIngreso.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso
        _RecepcionDetIngreso.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        Cuenta = _RecepcionDetIngreso.CuentaPorCondicion(RecepcionDetIngreso_Class.OpcionCuenta.CuentaPorLlave)
        If Not _RecepcionDetIngreso.Err Then
            If Cuenta > 0 Then
                _RecepcionDetIngreso.SeleccionaProceso()
                If Not _RecepcionDetIngreso.Err Then
                    _ModificaRecepcionDetIngreso(_RecepcionDetIngreso)
                Else
                    _Err = _RecepcionDetIngreso.Err
                    _ErrorStr = _RecepcionDetIngreso.ErrorStr
                End If
            Else
                _AgregaRecepcionDetIngreso(_RecepcionDetIngreso)
            End If
        Else
            _Err = _RecepcionDetIngreso.Err
            _ErrorStr = _RecepcionDetIngreso.ErrorStr
        End If
        _RecepcionDetIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Moves the transport reception to ComienzaDescarga (3) first and only then records the
    ''' per-detail quantities, so a failed state change leaves the detail rows untouched.
    ''' </summary>
    Protected Sub _ModificaRecepcion(ByVal sIDRecepcion As String)
        Dim _RecepcionTransporte As RecepcionTransporte_Class

        _RecepcionTransporte = New RecepcionTransporte_Class
        _RecepcionTransporte.Comando = _DocumentoIngreso.Comando
        _RecepcionTransporte.IDRecepcionTransporte = sIDRecepcion
        _RecepcionTransporte.IDEstadoRecepcion = EstadoRecepcion.ComienzaDescarga
        _RecepcionTransporte.Modifica(RecepcionTransporte_Class.TipoModificacion.EstadoRecepcion)
        If Not _RecepcionTransporte.Err Then
            _DatosRecepcionDetIngreso(_RecepcionTransporte.IDRecepcionTransporte)
        Else
            _Err = _RecepcionTransporte.Err
            _ErrorStr = _RecepcionTransporte.ErrorStr
        End If
        _RecepcionTransporte = Nothing
    End Sub
    ''' <summary>
    ''' Finds the transport reception linked to the document, updates it, and only when that
    ''' succeeded checks its appointment. When the lookup fails, its error stops the whole chain.
    ''' </summary>
    Protected Sub _ControlaRecepcion()
        Dim _RecepcionDoctoIngreso As RecepcionDoctoIngreso_Class
        Dim _IDRecepcionTransporte As String

        _RecepcionDoctoIngreso = New RecepcionDoctoIngreso_Class
        _RecepcionDoctoIngreso.Comando = _DocumentoIngreso.Comando
        _RecepcionDoctoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        _RecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If Not _RecepcionDoctoIngreso.Err Then
            _IDRecepcionTransporte = _RecepcionDoctoIngreso.IDRecepcionTransporte
            _ModificaRecepcion(_IDRecepcionTransporte)
            If Not _Err Then
                _RevisaCitaTransporte(_IDRecepcionTransporte)
            End If
        Else
            _Err = _RecepcionDoctoIngreso.Err
            _ErrorStr = _RecepcionDoctoIngreso.ErrorStr
        End If
        _RecepcionDoctoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Recomputes the document state from its lines: all lines Recibido gives Recibido, anything
    ''' else gives RecibidoParcial. With 4 lines of which 4 are Recibido the document becomes
    ''' Recibido; with 3 of 4 or 0 of 4 it becomes RecibidoParcial. A document with no lines is an
    ''' error.
    ''' </summary>
    Protected Sub _RevisaDetalleIngreso()
        Dim Cuenta, CuentaEI As Integer

        _DetalleIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        'Hace la cuenta para saber cuantos Detalles hay en el DocumentoIngreso
        Cuenta = _DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumento)
        If Not _DetalleIngreso.Err Then
            If Cuenta > 0 Then
                ' Used as the filter of the second count; it also leaves the shared
                ' _DetalleIngreso with state Recibido once this method returns.
                _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
                'Hace la cuenta para saber cuantos Detalles hay con estado 3 (Recibido) en el DocumentoIngreso
                CuentaEI = _DetalleIngreso.CuentaPorCondicion(DetalleIngreso_Class.OpcionCuenta.CuentaPorDocumentoEstado)
                If Not _DetalleIngreso.Err Then
                    If CuentaEI > 0 Then
                        If Cuenta = CuentaEI Then
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.Recibido)
                        Else
                            _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                        End If
                    Else
                        _ModificaEstadoDocumentoIngreso(EstadoIngreso.RecibidoParcial)
                    End If
                Else
                    _Err = _DetalleIngreso.Err
                    _ErrorStr = _DetalleIngreso.ErrorStr
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngreso para el IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso
            End If
        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Writes only the state column of the header, through TipoModificacion.EstadoIngreso.
    ''' </summary>
    Protected Sub _ModificaEstadoDocumentoIngreso(ByVal iIDEstadoIngreso As EstadoIngreso)

        _DocumentoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        _DocumentoIngreso.IDEstadoIngreso = iIDEstadoIngreso
        _DocumentoIngreso.Modifica(DocumentoIngreso_Class.TipoModificacion.EstadoIngreso)
        If Not _DocumentoIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DocumentoIngreso.Err
            _ErrorStr = _DocumentoIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Runs only when DistribucionIngreso is "SI"; the distribution row is keyed by document, line,
    ''' destination and warehouse and receives this receipt's Cantidad.
    ''' </summary>
    Private Sub _ModificaDistribucionIngreso()
        Dim _DistribucionIngreso As DistribucionIngreso_Class
        _DistribucionIngreso = New DistribucionIngreso_Class
        _DistribucionIngreso.Comando = _DocumentoIngreso.Comando
        _DistribucionIngreso.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso
        _DistribucionIngreso.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        _DistribucionIngreso.IDDestino = IDDestino
        _DistribucionIngreso.IDBodega = IDBodega
        _DistribucionIngreso.CantidadRecibida = Cantidad
        _DistribucionIngreso.Modifica(DistribucionIngreso_Class.TipoModificacion.Recibida)
        If Not _DistribucionIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DistribucionIngreso.Err
            _ErrorStr = _DistribucionIngreso.ErrorStr
        End If
        _DistribucionIngreso = Nothing
    End Sub
    ''' <summary>
    ''' History row copied from the detail line after _ModificaDetalleIngreso updated it, so it
    ''' carries the new state and cumulative amount; the row's own CantidadRecibida is just this
    ''' receipt and CantidadAduana is zero.
    ''' </summary>
    Protected Sub _AgregaTransDetalleIngreso()
        Dim _TransDetalleIngreso As TransDetalleIngreso_Class

        _TransDetalleIngreso = New TransDetalleIngreso_Class
        _TransDetalleIngreso.Comando = _DocumentoIngreso.Comando
        _TransDetalleIngreso.CopiaDetalle(_DetalleIngreso)
        _TransDetalleIngreso.FechaHora = Date.Now
        _TransDetalleIngreso.IDUsuario = IDUsuario
        _TransDetalleIngreso.IDTipoTransaccion = IDTipoTransaccion
        _TransDetalleIngreso.CantidadRecibida = Cantidad
        _TransDetalleIngreso.CantidadAduana = 0
        _TransDetalleIngreso.Agrega()
        If Not _TransDetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _TransDetalleIngreso.Err
            _ErrorStr = _TransDetalleIngreso.ErrorStr
        End If
        _TransDetalleIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Same upsert pattern as the reception detail, applied to the received-by-quality-status row.
    ''' </summary>
    Protected Sub _ModificaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        DetalleIngresoRecibido.CantidadRecibida = Cantidad
        DetalleIngresoRecibido.Modifica(DetalleIngresoRecibido_Class.TipoModificacion.Recibida)
        If Not DetalleIngresoRecibido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
        DetalleIngresoRecibido = Nothing
    End Sub
    Protected Sub _AgregaDetalleIngresoRecibido(ByVal DetalleIngresoRecibido As DetalleIngresoRecibido_Class)
        DetalleIngresoRecibido.CantidadRecibida = Cantidad
        DetalleIngresoRecibido.Agrega()
        If Not DetalleIngresoRecibido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = DetalleIngresoRecibido.Err
            _ErrorStr = DetalleIngresoRecibido.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Keyed by quality status and warehouse, so receipts under different IDEstadoCalidad values
    ''' land in separate rows. It uses the IDEstadoCalidad field, not the quality-control status
    ''' given to sampled pallets.
    ''' </summary>
    Protected Sub _DatosDetalleIngresoRecibido()
        Dim _DetalleIngresoRecibido As DetalleIngresoRecibido_Class
        Dim Cuenta As Double

        _DetalleIngresoRecibido = New DetalleIngresoRecibido_Class
        _DetalleIngresoRecibido.Comando = _DocumentoIngreso.Comando
        _DetalleIngresoRecibido.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso
        _DetalleIngresoRecibido.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        _DetalleIngresoRecibido.IDEstadoCalidad = IDEstadoCalidad
        _DetalleIngresoRecibido.IDBodega = IDBodega
        Cuenta = _DetalleIngresoRecibido.CuentaPorCondicion(DetalleIngresoRecibido_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DetalleIngresoRecibido.Err Then
            If Cuenta > 0 Then
                _DetalleIngresoRecibido.SeleccionaProceso()
                If Not _DetalleIngresoRecibido.Err Then
                    _ModificaDetalleIngresoRecibido(_DetalleIngresoRecibido)

                Else
                    _Err = _DetalleIngresoRecibido.Err
                    _ErrorStr = _DetalleIngresoRecibido.ErrorStr
                End If
            Else
                _AgregaDetalleIngresoRecibido(_DetalleIngresoRecibido)
            End If
        Else
            _Err = _DetalleIngresoRecibido.Err
            _ErrorStr = _DetalleIngresoRecibido.ErrorStr
        End If
        _DetalleIngresoRecibido = Nothing
    End Sub
    ''' <summary>
    ''' Updates the detail line with this receipt. The reception id is looked up first; if that
    ''' lookup fails, no error is raised and the line is saved with an empty reception id.
    ''' </summary>
    Protected Sub _ModificaDetalleIngreso()
        Dim _RecepcionDoctoIngreso As RecepcionDoctoIngreso_Class
        Dim sIDRecepcionTransporte As String

        _RecepcionDoctoIngreso = New RecepcionDoctoIngreso_Class
        _RecepcionDoctoIngreso.Comando = _DocumentoIngreso.Comando
        _RecepcionDoctoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        _RecepcionDoctoIngreso.SeleccionaProceso(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXDoctoIngreso)
        If Not _RecepcionDoctoIngreso.Err Then
            sIDRecepcionTransporte = _RecepcionDoctoIngreso.IDRecepcionTransporte.Trim
        End If
        _RecepcionDoctoIngreso = Nothing

        ' The new state is decided before accumulating. Ordered 100, received 60: Cantidad 40
        ' gives 100 >= 100 and Recibido, while Cantidad 30 gives 90 and RecibidoParcial. The IIf
        ' returns the same value in both branches.
        If (IIf(_DetalleIngreso.CantidadRecibida = 0, 0, _DetalleIngreso.CantidadRecibida) + Cantidad >= _DetalleIngreso.CantidadPedida) Then
            _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.Recibido
        Else
            _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial
        End If
        _DetalleIngreso.DocumentoAlternativo = DocumentoAlternativo
        _DetalleIngreso.LoteFabricante = LoteFabricante
        _DetalleIngreso.LoteProveedor = LoteProveedor
        _DetalleIngreso.FacturaOriginal = FacturaOriginal
        _DetalleIngreso.NumeroPartidaOriginal = NumeroPartidaOriginal
        _DetalleIngreso.FechaFactura = FechaFactura
        _DetalleIngreso.FechaCaducidad = FechaCaducidad
        ' Cumulative received amount, while the Cantidad property of the line holds only this
        ' receipt.
        _DetalleIngreso.CantidadRecibida += Cantidad
        _DetalleIngreso.Observacion = Observacion
        _DetalleIngreso.Cantidad = Cantidad
        _DetalleIngreso.IDRecepcionTransporte = sIDRecepcionTransporte

        _DetalleIngreso.Modifica()
        If Not _DetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Fixed order of the post-receipt updates, each running only if the previous left _Err False:
    ''' detail line, received-by-status row, history, optional distribution, document state,
    ''' transport reception. The detail must be saved first because the history copy and the
    ''' document-state count read its new state.
    ''' </summary>
    Protected Sub _ControlaDocumentoDetalleIngreso()
        _ModificaDetalleIngreso()
        If Not _Err Then
            _DatosDetalleIngresoRecibido()
            If Not _Err Then
                _AgregaTransDetalleIngreso()
                If Not _Err Then
                    If _ConfiguracionIngreso.DistribucionIngreso = "SI" Then
                        _ModificaDistribucionIngreso()
                    End If
                    If Not _Err Then
                        _RevisaDetalleIngreso()
                        If Not _Err Then
                            _ControlaRecepcion()
                            If _Err Then
                            End If
                        Else
                        End If
                    Else
                    End If
                Else
                End If
            Else
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Creates the first task for a new conjunto. Only the exact value "NO" in
    ''' AplicaPreVerificacion gives PorVerificarConjunto (1); any other value, including Nothing,
    ''' gives PorPreverificarConjunto (13). The task starts unassigned, with no final location and
    ''' nothing in transit.
    ''' </summary>
    Protected Sub _AgregaConjuntoTarea(ByVal sIDConjunto As String)
        Dim _ConjuntoTarea As ConjuntoTarea_Class

        _ConjuntoTarea = New ConjuntoTarea_Class
        _ConjuntoTarea.Comando = _DocumentoIngreso.Comando
        _ConjuntoTarea.IDConjunto = sIDConjunto
        If _ConfiguracionIngreso.AplicaPreVerificacion = "NO" Then
            _ConjuntoTarea.IDTipoTarea = TipoTarea.PorVerificarConjunto
        Else
            _ConjuntoTarea.IDTipoTarea = TipoTarea.PorPreverificarConjunto
        End If
        _ConjuntoTarea.IDBodega = IDBodega
        _ConjuntoTarea.IDUbicacionActual = IDUbicacion
        _ConjuntoTarea.IDUbicacionFinal = 0
        _ConjuntoTarea.IDEquipo = 0
        _ConjuntoTarea.IDEstadoTarea = EstadoTarea.PorEjecutarPorUsuario
        _ConjuntoTarea.CantidadTransito = 0
        _ConjuntoTarea.IDUsuario = Nothing
        _ConjuntoTarea.Agrega()
        If Not _ConjuntoTarea.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _ConjuntoTarea.Err
            _ErrorStr = _ConjuntoTarea.ErrorStr
        End If
        _ConjuntoTarea = Nothing
    End Sub
    ''' <summary>
    ''' History entry for a new conjunto, copied from it after Agrega; the output and
    ''' internal-movement references are blank because this is a creation.
    ''' </summary>
    Protected Sub _AgregaTransConjunto(ByVal Conjunto As Conjunto_Class)
        Dim _TransConjunto As TransConjunto_Class

        _TransConjunto = New TransConjunto_Class
        _TransConjunto.Comando = _DocumentoIngreso.Comando
        _TransConjunto.CopiaConjunto(Conjunto)
        _TransConjunto.FechaHora = Date.Now
        _TransConjunto.IDUsuario = IDUsuario
        _TransConjunto.IDTipoTransaccion = IDTipoTransaccion
        _TransConjunto.IDDocumentoMovimientoInterno = Nothing
        _TransConjunto.IDDocumentoSalida = Nothing
        _TransConjunto.IDDetalleSalida = 0
        _TransConjunto.IDSubdetalleSalida = 0
        _TransConjunto.IDRol = IDRol
        _TransConjunto.IDEquipo = 0
        _TransConjunto.Agrega()
        If Not _TransConjunto.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _TransConjunto.Err
            _ErrorStr = _TransConjunto.ErrorStr
        End If
        _TransConjunto = Nothing
    End Sub
    ''' <summary>
    ''' Returns the destination to store on a conjunto, or Nothing when none is set or when it is a
    ''' warehouse equal to the current IDBodega. Destination "12" of type Almacen received in
    ''' warehouse 12 gives Nothing. CDbl raises if such a destination is not numeric.
    ''' </summary>
    Protected Function _ValidaDestino() As String

        If IDDestino = Nothing Then
            _ValidaDestino = Nothing
        Else
            If _IDTipoDestino = TipoDestino.Almacen Then
                If CDbl(IDDestino) = IDBodega Then
                    _ValidaDestino = Nothing
                Else
                    _ValidaDestino = IDDestino
                End If
            Else
                _ValidaDestino = IDDestino
            End If
        End If
    End Function
    ''' <summary>
    ''' Mirrors _ValidaDestino: when the destination is this same warehouse the container type
    ''' becomes 1, otherwise IDTipoContenedor is kept. The two functions must keep the same test so
    ''' destination and container type agree.
    ''' </summary>
    Protected Function _ValidaTipoContenedor() As Integer

        If IDDestino = Nothing Then
            _ValidaTipoContenedor = IDTipoContenedor
        Else
            If _IDTipoDestino = TipoDestino.Almacen Then
                If CDbl(_IDDestino) = IDBodega Then
                    _ValidaTipoContenedor = 1
                Else
                    _ValidaTipoContenedor = IDTipoContenedor
                End If
            Else
                _ValidaTipoContenedor = IDTipoContenedor
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the manufacture date of the current line through its own DBNew_Class instance rather
    ''' than TransaccionDB's command; quotes in the document id are doubled before being placed in
    ''' the SQL. The caller checks the result with IsDate.
    ''' </summary>
    Protected Function _ObtieneFechaFabricacion() As String
        Dim _DBNew As DBNew_Class
        Dim SQL As String
        _DBNew = New DBNew_Class
        SQL = "  SELECT FechaFabricacion FROM DetalleIngreso(NOLOCK)"
        SQL = SQL & " WHERE IDCompania = " & _DocumentoIngreso.IDCompania
        SQL = SQL & " AND IDDocumentoIngreso='" & Replace(_DocumentoIngreso.IDDocumentoIngreso, "'", "''") & "'"
        SQL = SQL & " AND IDDetalleIngreso=" & _DetalleIngreso.IDDetalleIngreso
        _ObtieneFechaFabricacion = _DBNew.ObtienePrimerDato(SQL)
        _DBNew.Dispose()
    End Function
    ''' <summary>
    ''' An empty id counts as existing, so the caller reports it as a duplicate. Otherwise it is
    ''' true only when the first value returned for that id, company and warehouse equals the id.
    ''' </summary>
    Protected Function _ExisteConjuntoVigente(ByRef _IDConjunto As String) As Boolean
        Dim _DBNew As DBNew_Class
        Dim SQL As String
        If Len(_IDConjunto) = 0 Then
            _ExisteConjuntoVigente = True
            Exit Function
        End If
        _DBNew = New DBNew_Class
        _ExisteConjuntoVigente = False
        SQL = "  SELECT IDConjunto FROM Conjunto(NOLOCK)"
        SQL = SQL & " WHERE IDCompania = " & _DocumentoIngreso.IDCompania
        SQL = SQL & " AND IDBodega=" & _DocumentoIngreso.IDBodega
        SQL = SQL & " AND IDConjunto='" & Replace(_IDConjunto, "'", "''") & "'"
        If _DBNew.ObtienePrimerDato(SQL) = _IDConjunto Then
            _ExisteConjuntoVigente = True
        End If
        _DBNew.Dispose()
    End Function
    ''' <summary>
    ''' Creates one conjunto for quantity dCantidad in lot sIDLote and returns its id, or Nothing
    ''' when any check or insert fails. The optional argument, when given, replaces IDEstadoCalidad
    ''' on this conjunto.
    ''' </summary>
    Protected Function _AgregaConjunto(ByVal sIDLote As String, ByVal dCantidad As Double, Optional ByVal sControlCalidadIDEstadoCalidad As String = Nothing) As String
        Dim _Secuencia As Secuencia_Class
        Dim _Conjunto As Conjunto_Class
        Dim _Producto As Producto_Class
        Dim lFechaFabricacion As Date
        Dim sFechaFabricacion As String
        Dim _ConfiguracionBodegaCompania As ConfiguracionBodegaCompania_Class
        Dim _ArmadoOrigen As ArmadoOrigen_Class
        Dim Ds As DataSet = Nothing
        Dim _Tabla As DataTable = Nothing
        Dim bValido As Boolean = True

        _Secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaConjunto)
        _Conjunto = New Conjunto_Class
        _Producto = New Producto_Class
        _ConfiguracionBodegaCompania = New ConfiguracionBodegaCompania_Class
        _ArmadoOrigen = New ArmadoOrigen_Class
        _Secuencia.IDBodega = IDBodega
        _Secuencia.IDCompania = _DocumentoIngreso.IDCompania
        ' With LoteDeterminaConjunto "SI" the pallet id is taken from the field named in
        ' TipoLoteDeterminaConjunto, so LoteProveedor "ABC123" gives pallet "ABC123". A missing
        ' type, or a value over 15 characters, falls back to the sequence; an unknown type or an
        ' empty field leaves the id empty, which the check below also replaces with the sequence.
        If _ConfiguracionIngreso.LoteDeterminaConjunto = "SI" Then
            If _ConfiguracionIngreso.TipoLoteDeterminaConjunto = Nothing Then
                bValido = False
            ElseIf _ConfiguracionIngreso.TipoLoteDeterminaConjunto = "LoteProveedor" Then
                _Conjunto.IDConjunto = LoteProveedor
                If LoteProveedor <> Nothing Then
                    If LoteProveedor.Length > 15 Then
                        bValido = False
                    End If
                End If
            ElseIf _ConfiguracionIngreso.TipoLoteDeterminaConjunto = "LoteFabricante" Then
                _Conjunto.IDConjunto = LoteFabricante
                If LoteFabricante <> Nothing Then
                    If LoteFabricante.Length > 15 Then
                        bValido = False
                    End If
                End If
            ElseIf _ConfiguracionIngreso.TipoLoteDeterminaConjunto = "Nota1" Then
                _Conjunto.IDConjunto = _DetalleIngreso.Nota1
                If _DetalleIngreso.Nota1 <> Nothing Then
                    If _DetalleIngreso.Nota1.Length > 15 Then
                        bValido = False
                    End If
                End If
            ElseIf _ConfiguracionIngreso.TipoLoteDeterminaConjunto = "Nota2" Then
                _Conjunto.IDConjunto = _DetalleIngreso.Nota2
                If _DetalleIngreso.Nota2 <> Nothing Then
                    If _DetalleIngreso.Nota2.Length > 15 Then
                        bValido = False
                    End If
                End If
            End If
        Else
            _Conjunto.IDConjunto = _Secuencia.GeneraSecuencia
        End If
        If Not bValido Then
            _Conjunto.IDConjunto = _Secuencia.GeneraSecuencia
        End If
        If _Conjunto.IDConjunto = Nothing Then
            _Conjunto.IDConjunto = _Secuencia.GeneraSecuencia
        End If
        ' An inactive or unreadable product sets the error but execution continues; creation is
        ' only skipped later by the If Not _Err check.
        _Producto.IDCompania = IDCompania
        _Producto.IDProducto = IDProducto
        _Producto.SeleccionaProceso()
        If Not _Producto.Err Then
            If _Producto.ProductoActivo <> "SI" Then
                _Err = True
                _ErrorStr = "El producto se encuentra inactivo, no se puede dar ingreso."
            End If
        Else
            _Err = True
            _ErrorStr = _Producto.ErrorStr
        End If

        ' Resolving -1 changes the shared IDArmado, so later conjuntos in the same loop skip this
        ' lookup. Only a volume-capacity warehouse with exactly one ArmadoOrigen row for company,
        ' product and origin gets a real pack; several rows leave -1, no rows is an error, and any
        ' other capacity mode sets 0.
        If IDArmado = -1 Then
            _ConfiguracionBodegaCompania.IDCompania = _DocumentoIngreso.IDCompania
            _ConfiguracionBodegaCompania.IDBodega = _DocumentoIngreso.IDBodega
            _ConfiguracionBodegaCompania.SeleccionaProceso()

            If _ConfiguracionBodegaCompania.CapacidadUbicacion = "VOLUMEN" Then
                _ArmadoOrigen.IDCompania = _DocumentoIngreso.IDCompania
                _ArmadoOrigen.IDProducto = _DetalleIngreso.IDProducto
                _ArmadoOrigen.IDOrigen = _DocumentoIngreso.IDOrigen

                Ds = _ArmadoOrigen.Selecciona(ArmadoOrigen_Class.TipoConsulta.PorOrigenProductoCompania)
                If Not _ArmadoOrigen.Err Then
                    _Tabla = Ds.Tables(0)
                    If _Tabla.Rows.Count > 0 Then
                        If _Tabla.Rows.Count = 1 Then
                            IDArmado = _Tabla.Rows(0).Item("IDArmado")
                        Else

                        End If
                    Else
                        _Err = True
                        _ErrorStr = "No hay valores disponibles en ArmadoOrigen relacionados a la Compañía: " & _ArmadoOrigen.IDCompania.ToString & " Origen: " & _ArmadoOrigen.IDOrigen.ToString & " Producto: " & _ArmadoOrigen.IDProducto
                    End If
                Else
                    _Err = True
                    _ErrorStr = _ArmadoOrigen.ErrorStr
                End If

            Else
                IDArmado = 0
            End If

        End If

        ' Rejects an id already present in the warehouse, including the empty-id case noted above.
        If _ExisteConjuntoVigente(_Conjunto.IDConjunto) Then
            _Err = True
            _ErrorStr = "El numero de pallet ya existe en el inventario."
        End If
        ' Every earlier failure (inactive product, pack lookup, duplicate) stops the insert here,
        ' so nothing is written for this pallet.
        If Not _Err Then
            If Not _Secuencia.Err Then
                'Modificación porque no hace nada con la fecha
                sFechaFabricacion = _ObtieneFechaFabricacion()
                If IsDate(sFechaFabricacion) Then lFechaFabricacion = CDate(sFechaFabricacion)

                _Conjunto.Comando = _DocumentoIngreso.Comando
                _Conjunto.IDBodega = IDBodega
                _Conjunto.IDCompania = _DocumentoIngreso.IDCompania
                ' Computed at insert time from the destination loaded by _DatosDestino.
                _Conjunto.IDTipoContenedor = _ValidaTipoContenedor()
                ' Without a caller-supplied container, the container id is the conjunto id itself.
                If IDContenedor <> Nothing Then
                    _Conjunto.IDContenedor = IDContenedor
                Else
                    _Conjunto.IDContenedor = _Conjunto.IDConjunto
                End If
                _Conjunto.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
                _Conjunto.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
                _Conjunto.IDEstadoCalidad = IIf(sControlCalidadIDEstadoCalidad = Nothing, IDEstadoCalidad, sControlCalidadIDEstadoCalidad)
                _Conjunto.IDProducto = _DetalleIngreso.IDProducto
                _Conjunto.IDUnidadMedida = _IDUnidadMedida
                _Conjunto.IDDestino = _ValidaDestino()
                ' Conjuntos start at location 0; the location of record lives on the task created
                ' by _AgregaConjuntoTarea.
                _Conjunto.IDUbicacion = 0
                _Conjunto.ConjuntoOrigen = Nothing
                _Conjunto.EtiquetaMaestra = Nothing
                _Conjunto.Posicion = Nothing
                _Conjunto.LoteInterno = sIDLote
                _Conjunto.LoteFabricante = LoteFabricante
                _Conjunto.LoteProveedor = LoteProveedor
                _Conjunto.FacturaOriginal = FacturaOriginal
                _Conjunto.IDRecepcionTransporte = IDRecepcionTransporte
                _Conjunto.CajaXConjunto = CajaXConjunto
                _Conjunto.UnidadXCaja = UnidadXCaja
                _Conjunto.Cantidad = dCantidad
                _Conjunto.FechaReanalisis = _FechaReanalisis
                _Conjunto.FechaCaducidad = FechaCaducidad
                _Conjunto.Observacion = Observacion
                _Conjunto.Nota1 = _DetalleIngreso.Nota1
                _Conjunto.Nota2 = _DetalleIngreso.Nota2
                ' An unparsable or missing manufacture date is stored as Nothing.
                _Conjunto.FechaFabricacion = IIf(Not IsDate(sFechaFabricacion), Nothing, lFechaFabricacion)
                ' Only a positive pack id is written; -1 left by an ambiguous ArmadoOrigen lookup
                ' and 0 leave the property untouched.
                If IDArmado > 0 Then
                    _Conjunto.IDArmadoOrigen = IIf(IDArmado = 0, Nothing, IDArmado)
                End If

                _Conjunto.Precio = _DetalleIngreso.Precio


                ' The id is returned only when both the conjunto and its history row were added.
                _Conjunto.Agrega()
                If Not _Conjunto.Err Then
                    _AgregaTransConjunto(_Conjunto)
                    If Not _Err Then
                        _AgregaConjunto = _Conjunto.IDConjunto
                    End If
                Else
                    _Err = _Conjunto.Err
                    _ErrorStr = _Conjunto.ErrorStr
                End If
            Else
                _Err = _Secuencia.Err
                _ErrorStr = _Secuencia.ErrorStr
            End If
        End If

        _Producto = Nothing
        _Secuencia = Nothing
        _Conjunto = Nothing
        _ConfiguracionBodegaCompania = Nothing
        _ArmadoOrigen = Nothing
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not _Tabla Is Nothing Then
            _Tabla.Dispose()
            _Tabla = Nothing
        End If
    End Function
    ''' <summary>
    ''' Creates a lot with a new id from the lot sequence, dated today, with the current supplier
    ''' and manufacturer lots and expiry and reanalysis dates, and returns the id, or Nothing with
    ''' _Err set on failure. On success it does not clear _Err.
    ''' </summary>
    Protected Function _AgregaLote() As String
        Dim _Secuencia As Secuencia_Class
        Dim _Lote As Lote_Class

        _Secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaLote)
        _Lote = New Lote_Class
        _Secuencia.IDBodega = IDBodega
        _Secuencia.IDCompania = _DocumentoIngreso.IDCompania
        _Lote.IDLote = _Secuencia.GeneraSecuencia
        If Not _Secuencia.Err Then
            _Lote.Comando = _DocumentoIngreso.Comando
            _Lote.IDBodega = IDBodega
            _Lote.IDCompania = _DocumentoIngreso.IDCompania
            _Lote.IDProducto = _DetalleIngreso.IDProducto
            _Lote.LoteFabricante = LoteFabricante
            _Lote.LoteProveedor = LoteProveedor
            _Lote.FechaReanalisis = _FechaReanalisis
            _Lote.FechaCaducidad = FechaCaducidad
            _Lote.FechaIngreso = System.DateTime.Today
            _Lote.Agrega()
            If Not _Lote.Err Then
                _AgregaLote = _Lote.IDLote
            Else
                _Err = _Lote.Err
                _ErrorStr = _Lote.ErrorStr
            End If
        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr
        End If
        _Secuencia = Nothing
        _Lote = Nothing
    End Function
    ''' <summary>
    ''' Decides whether the next pallet starts a new lot. With 10 units per box and 4 boxes, a next
    ''' quantity of 40 is a full pallet and follows NuevoLoteArmadoCompleto; 15 is partial and
    ''' follows NuevoLoteArmadoIncompleto. When the applicable flag is not "SI", sIDLote is kept.
    ''' </summary>
    Protected Sub _ValidaAgregaLote(ByVal dCantidad As Double, ByRef sIDLote As String)

        If UnidadXCaja * CajaXConjunto = dCantidad Then
            If _ConfiguracionIngreso.NuevoLoteArmadoCompleto = "SI" Then sIDLote = _AgregaLote()
        Else
            If _ConfiguracionIngreso.NuevoLoteArmadoIncompleto = "SI" Then sIDLote = _AgregaLote()
        End If
    End Sub
    ''' <summary>
    ''' Creates all conjuntos for one receipt from the per-pallet quantities. It optionally records
    ''' quality sampling and picks pallet indexes to inspect, chooses the starting lot, creates
    ''' pallets from the last array index down to 0, and only after all succeed updates detail,
    ''' document and reception. The ids are returned comma-joined through slstConjuntos.
    ''' </summary>
    Protected Sub _ControlaIngreso(ByVal ArregloCantidadConjunto() As Double, ByRef slstConjuntos As String)
        Dim i As Integer
        Dim dCantidad As Double
        Dim sIDLote As String
        Dim sIDConjunto As String

        Dim sConjuntos As New System.Text.StringBuilder
        Dim ListaRegistros As New ArrayList
        Dim cuentaHilos As Double = 0
        Dim rnd As New Random()

        Dim numero As Integer
        Dim limiteInferior As Integer = 0
        Dim Contador As Integer

        ' Highest array index; it is both the starting point of the creation loop and the upper
        ' bound of the random sample.
        Contador = ArregloCantidadConjunto.GetUpperBound(0)

        'Agg calculo de la cantidad de pallets por hilo
        If (_ConfiguracionIngreso.AplicaControlCalidad = "SI") Then
            ' Quality-control block: works out how many whole pallets must be inspected for the
            ' configured percentage and stores the inspection amount through ValidaCalidad_Class.
            Dim cantidadCajasPallet = 0.0
            Dim controlcalidadporcentaje = 0.0
            Dim cajaspallet = 0.0
            Dim cajastotal = 0.0
            Dim porcentajedividido = 0.0
            Dim porcentaje = 0.0


            Dim dsInspeccion As DataSet = Nothing
            Dim dsHilos As DataSet = Nothing

            ' Units on a full pallet, despite the name.
            cajaspallet = CajaXConjunto * UnidadXCaja

            Dim _ValidaCalidadClass As New ValidaCalidad_Class

            _ValidaCalidadClass.IDTipoIngreso = IDTipoIngreso
            _ValidaCalidadClass.IDArmado = IDArmado
            _ValidaCalidadClass.IDCompania = IDCompania
            _ValidaCalidadClass.IDBodega = IDBodega
            _ValidaCalidadClass.IDProducto = IDProducto
            ' Four-digit year followed by the month padded to two digits.
            _ValidaCalidadClass.AnoMes = CStr(Year(Date.Today)) & Month(Date.Today).ToString("D2")
            _ValidaCalidadClass.Porcentaje = 0

            _ValidaCalidadClass.IDDocumentoIngreso = IDDocumentoIngreso
            dsInspeccion = _ValidaCalidadClass.buscaDocumentoIngreso()

            Dim _IDOrigen As String

            ' When several rows come back, the origin of the last row is the one kept.
            If dsInspeccion.Tables(0).Rows.Count() > 0 Then
                For Each row As DataRow In dsInspeccion.Tables(0).Rows
                    _IDOrigen = row.Item("IDOrigen").ToString()
                    _ValidaCalidadClass.IDOrigen = _IDOrigen
                Next
            End If
            ''busca el porcentaje desde el armado
            dsInspeccion = _ValidaCalidadClass.buscaArmadoDatos()
            ' The percentage defined on the pack wins; without pack data the configured
            ' ControlCalidadPorcentaje is converted with CInt.
            If dsInspeccion.Tables(0).Rows.Count() > 0 Then
                For Each row As DataRow In dsInspeccion.Tables(0).Rows
                    porcentaje = Val(row("ControlCalidadPorcentaje"))
                Next
            Else
                porcentaje = CInt(_ConfiguracionIngreso.ControlCalidadPorcentaje)
            End If

            _ValidaCalidadClass.Porcentaje = porcentaje
            _ValidaCalidadClass.CantidadRecibida = Cantidad


            ' Received 1000 at 10 percent gives 100 units; at 40 units per pallet that is
            ' Ceiling(2.5) = 3 pallets, so 120 units are inspected. Received 30 at 10 percent
            ' gives 1 pallet of 40, which exceeds 30, so the inspection amount is capped at 30.
            porcentajedividido = Cantidad * porcentaje / 100

            cantidadCajasPallet = Math.Ceiling(porcentajedividido / cajaspallet)

            If (cantidadCajasPallet * cajaspallet > Cantidad) Then
                _ValidaCalidadClass.Inspeccion = Cantidad
            Else
                _ValidaCalidadClass.Inspeccion = cantidadCajasPallet * cajaspallet
            End If

            'inserta el control de calidad 

            Dim QuienAgrega As Boolean = _ValidaCalidadClass.agregaControlCalidad()

            ' After the control record is inserted, random indexes between 0 and Contador are
            ' drawn until the list holds that many distinct values; these are positions in
            ' ArregloCantidadConjunto, not pallet ids.
            If (QuienAgrega = True) Then


                cuentaHilos = cantidadCajasPallet


                While (ListaRegistros.Count < cuentaHilos)

                    numero = rnd.Next(limiteInferior, Contador + 1)

                    If Not ListaRegistros.Contains(numero) Then
                        ListaRegistros.Add(numero)
                    End If
                End While

            End If

            'busca los pallets ya generados para esa orden ahora ingresan de 2 pallets 

            dsHilos = _ValidaCalidadClass.buscaControlCalidad()

            If dsHilos.Tables(0).Rows.Count() > 0 Then

                If dsHilos.Tables(0).Rows.Count() > 0 Then
                    For Each row As DataRow In dsHilos.Tables(0).Rows

                        porcentaje = Val(row("Porcentaje"))
                        _ValidaCalidadClass.Porcentaje = porcentaje
                        _ValidaCalidadClass.CantidadRecibida = Cantidad

                        cantidadCajasPallet = Math.Ceiling(Cantidad * porcentaje / 100 / cajaspallet)


                        ' If the cumulative amount at the percentage still fits the recorded
                        ' inspection, only the received amount grows. Previous 300 received, 40
                        ' inspected, new 80 at 10 percent: 38 <= 40, so inspection stays 40. With
                        ' new 200 it is 50 > 40, so one more pallet (40) is added, giving 80.
                        If (CDbl(row("CantidadRecibida") + Cantidad) * porcentaje / 100 <= CDbl(row("Inspeccion"))) Then
                            _ValidaCalidadClass.id = row("id")
                            ' CantidadRecibida was set to Cantidad just above, so adding the
                            ' stored value makes it cumulative.
                            _ValidaCalidadClass.CantidadRecibida += CDbl(row("CantidadRecibida"))
                            _ValidaCalidadClass.Inspeccion = row("Inspeccion")
                            If (_ValidaCalidadClass.actualizaControlCalidad() = True) Then
                            End If
                        Else
                            If (cantidadCajasPallet * cajaspallet > Cantidad) Then
                                _ValidaCalidadClass.Inspeccion = Cantidad
                            Else
                                _ValidaCalidadClass.Inspeccion = cantidadCajasPallet * cajaspallet
                            End If

                            _ValidaCalidadClass.id = row("id")
                            _ValidaCalidadClass.CantidadRecibida += CDbl(row("CantidadRecibida"))
                            _ValidaCalidadClass.Inspeccion += CDbl(row("Inspeccion"))

                            If (_ValidaCalidadClass.actualizaControlCalidad() = True) Then

                                cuentaHilos = cantidadCajasPallet
                                ' Draws only as many new indexes as needed to reach the pallet
                                ' count; indexes already chosen by the first block count toward
                                ' it, so this may add none.
                                While (ListaRegistros.Count < cuentaHilos)

                                    numero = rnd.Next(limiteInferior, Contador + 1)

                                    If Not ListaRegistros.Contains(numero) Then
                                        ListaRegistros.Add(numero)
                                    End If
                                End While
                            End If
                        End If
                    Next

                End If
            Else
                ' With no existing control records, the percentage and inspection amount are
                ' worked out again on the ValidaCalidad_Class object the same way as at the top of
                ' this block.
                dsInspeccion = _ValidaCalidadClass.buscaArmadoDatos()
                If dsInspeccion.Tables(0).Rows.Count() > 0 Then
                    For Each row As DataRow In dsInspeccion.Tables(0).Rows
                        porcentaje = Val(row("ControlCalidadPorcentaje"))
                    Next
                Else
                    porcentaje = CInt(_ConfiguracionIngreso.ControlCalidadPorcentaje)
                End If

                _ValidaCalidadClass.Porcentaje = porcentaje
                _ValidaCalidadClass.CantidadRecibida = Cantidad

                porcentajedividido = Cantidad * porcentaje / 100
                cantidadCajasPallet = Math.Ceiling(porcentajedividido / cajaspallet)

                If (cantidadCajasPallet * cajaspallet > Cantidad) Then
                    _ValidaCalidadClass.Inspeccion = Cantidad
                Else
                    _ValidaCalidadClass.Inspeccion = cantidadCajasPallet * cajaspallet
                End If

            End If


        End If

        'Busca si es un producto con rotacion FEFO
        'Se valida por que al momento de generar el lote para los pallets sera diferente
        Dim _configCompania As New ConfiguracionCompania_Class
        Dim _Conjunto As Conjunto_Class
        Dim _tmpDt As New DataSet()
        Dim _tmpds As New DataSet()

        _Conjunto = New Conjunto_Class()
        _configCompania.IDCompania = Me.IDCompania
        ' For companies whose TipoRotacion is "FEFO", the lot of an existing conjunto with the
        ' same product, expiry date and supplier lot (first row) is reused, so pallets expiring
        ' together share one internal lot; otherwise a new lot is created.
        If _configCompania.SeleccionaLlave().Tables(0).Rows(0).Item("TipoRotacion").ToString() = "FEFO" Then
            _Conjunto.IDCompania = CInt(Me.IDCompania)
            _Conjunto.IDProducto = Me.IDProducto
            _Conjunto.FechaCaducidad = Me.FechaCaducidad
            _Conjunto.LoteProveedor = Me.LoteProveedor
            _tmpds = _Conjunto.SeleccionaLoteInterno()


            If _tmpds.Tables(0).Rows.Count() = 0 Then
                sIDLote = _AgregaLote()
            Else
                sIDLote = _tmpds.Tables(0).Rows(0).Item("LoteInterno").ToString()
            End If
        Else
            sIDLote = _AgregaLote()
        End If

        If Not _Err Then
            ' Walks from the highest index down and stops at the first error, leaving the
            ' remaining quantities without pallets.
            While Contador >= 0 And Not _Err
                dCantidad = ArregloCantidadConjunto(Contador)

                ' Only pallets whose index was drawn for sampling get the configured
                ' quality-control status.
                If _ConfiguracionIngreso.AplicaControlCalidad = "SI" And ListaRegistros.Contains(Contador) Then
                    sIDConjunto = _AgregaConjunto(sIDLote, dCantidad, _ConfiguracionIngreso.ControlCalidadIDEstadoCalidad)
                Else
                    sIDConjunto = _AgregaConjunto(sIDLote, dCantidad)
                End If

                ' Each id is preceded by a comma, so two pallets give ",P1,P2". A failed task
                ' insert sets _Err and ends the loop.
                If Not _Err Then
                    sConjuntos.Append(",")
                    sConjuntos.Append(sIDConjunto)
                    _AgregaConjuntoTarea(sIDConjunto)
                End If
                ' Looks ahead at the quantity of the next pallet to decide on a new lot before
                ' creating it, so the first pallet created always uses the starting lot. For [15,
                ' 40, 40], after index 2 it checks 40 (full rule) and after index 1 it checks 15
                ' (partial rule).
                If Contador > 0 Then
                    dCantidad = ArregloCantidadConjunto(Contador - 1)
                    _ValidaAgregaLote(dCantidad, sIDLote)
                End If
                Contador -= 1
            End While
            ' Document and detail records are updated once for the full Cantidad, after every
            ' pallet exists; the list is returned only when this also succeeds.
            If Not _Err Then
                _ControlaDocumentoDetalleIngreso()
                slstConjuntos = sConjuntos.ToString
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the per-pallet quantities: the remainder goes into index 0 and full capacity into the
    ''' rest. Three pallets with remainder 20 and capacity 40 give [20, 40, 40]. With
    ''' dNumeroConjunto at 0 the array keeps its single element at 0.
    ''' </summary>
    Protected Sub _ArmaConjuntos(ByVal dNumeroConjunto As Double, ByVal dRestoConjunto As Double, ByRef ArregloCantidadConjunto() As Double)
        Dim dCantidadTotalXConjunto As Double
        Dim dCantidad As Double
        Dim iCantidadConjunto As Integer

        Try
            ReDim ArregloCantidadConjunto(0)
            dCantidadTotalXConjunto = UnidadXCaja * CajaXConjunto

            Do While dNumeroConjunto > 0
                ' Grows the array one slot at a time while keeping earlier values; slot 0 already
                ' exists from the ReDim above.
                If iCantidadConjunto > 0 Then ReDim Preserve ArregloCantidadConjunto(iCantidadConjunto)
                If dRestoConjunto > 0 Then
                    dCantidad = dRestoConjunto
                    dRestoConjunto = 0
                Else
                    dCantidad = dCantidadTotalXConjunto
                End If
                ArregloCantidadConjunto(iCantidadConjunto) = dCantidad
                iCantidadConjunto += 1
                dNumeroConjunto -= 1
            Loop
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Splits Cantidad into the number of pallets and the partial remainder. At capacity 40, 100
    ''' gives Fix(2.5) = 2 full pallets and 100 - 80 = 20 left, so 3 pallets with remainder 20; 80
    ''' gives 2 pallets with remainder 0. A zero capacity gives 0 and 0.
    ''' </summary>
    Protected Sub _CalculaConjuntos(ByRef dNumeroConjunto As Double, ByRef dRestoConjunto As Double)
        Dim dCantidadTotal As Double
        Dim dCantidadTotalXConjunto As Double

        Try
            ' Both branches take Cantidad, so CantidadImportada does not change the total.
            If _DetalleIngreso.CantidadImportada <> 0 Then
                dCantidadTotal = Cantidad
            Else
                dCantidadTotal = Cantidad
            End If
            dCantidadTotalXConjunto = UnidadXCaja * CajaXConjunto
            If dCantidadTotal > dCantidadTotalXConjunto Then
                If dCantidadTotalXConjunto > 0 Then
                    dNumeroConjunto = dCantidadTotal / dCantidadTotalXConjunto
                    dNumeroConjunto = Fix(dNumeroConjunto)

                    dRestoConjunto = dNumeroConjunto * dCantidadTotalXConjunto
                    dRestoConjunto = dCantidadTotal - dRestoConjunto

                    If dRestoConjunto > 0 Then dNumeroConjunto += 1
                Else
                    dNumeroConjunto = 0
                    dRestoConjunto = 0
                End If
            Else
                ' Within one pallet: an exact fit is a full pallet with no remainder, and anything
                ' smaller becomes the remainder of the single pallet.
                If dCantidadTotal = dCantidadTotalXConjunto Then
                    dRestoConjunto = 0
                Else
                    dRestoConjunto = dCantidadTotal
                End If
                dNumeroConjunto = 1
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the pack for an explicit positive IDArmado into CajaXConjunto and UnidadXCaja.
    ''' </summary>
    Protected Sub _DatosArmado()
        Dim _Armado As Armado_Class

        _Armado = New Armado_Class
        _Armado.IDArmado = IDArmado
        _Armado.SeleccionaProceso(Armado_Class.TipoConsulta.PorLlave)
        If Not _Armado.Err Then
            CajaXConjunto = _Armado.CajaXConjunto
            UnidadXCaja = _Armado.UnidadXCaja
        Else
            _Err = _Armado.Err
            _ErrorStr = _Armado.ErrorStr
        End If
        _Armado = Nothing
    End Sub
    ''' <summary>
    ''' True when the pack is linked to the document's origin in ArmadoOrigen; the error is cleared
    ''' in both outcomes of a successful count.
    ''' </summary>
    Protected Function _DatosArmadoOrigen(ByVal lIDArmado As Long) As Boolean
        Dim _ArmadoOrigen As ArmadoOrigen_Class
        Dim Cuenta As Long

        _ArmadoOrigen = New ArmadoOrigen_Class
        _ArmadoOrigen.IDArmado = lIDArmado
        _ArmadoOrigen.IDOrigen = _DocumentoIngreso.IDOrigen
        Cuenta = _ArmadoOrigen.CuentaPorCondicion(ArmadoOrigen_Class.OpcionCuenta.CuentaPorLlave)
        If Not _ArmadoOrigen.Err Then
            If Cuenta > 0 Then
                _DatosArmadoOrigen = True
                _Err = False
                _ErrorStr = Nothing
            Else
                _DatosArmadoOrigen = False
                _Err = False
                _ErrorStr = Nothing
            End If
        Else
            _Err = _ArmadoOrigen.Err
            _ErrorStr = _ArmadoOrigen.ErrorStr
        End If
        _ArmadoOrigen = Nothing
    End Function

    ''' <summary>
    ''' Picks the pack from the product's maximum-presentation rows in the order returned: with
    ''' IDArmado -2 the first row wins, otherwise the first row linked to the document origin. Only
    ''' CajaXConjunto and UnidadXCaja are set; the IDArmado field is not changed. If no row
    ''' qualifies, the error names the last pack tried.
    ''' </summary>
    Protected Sub _BuscaArmado(ByVal Producto As Producto_Class)
        Dim _Armado As Armado_Class
        Dim Ds As DataSet
        Dim _Tabla As DataTable
        Dim Dr As DataRow
        Dim iRow As Integer = 0
        Dim bValido As Boolean

        _Armado = New Armado_Class
        _Armado.IDCompania = Producto.IDCompania
        _Armado.IDProducto = Producto.IDProducto
        Ds = _Armado.Selecciona(Armado_Class.TipoConsulta.MaxPresentacion)
        If Not _Armado.Err Then
            _Tabla = Ds.Tables(0)
            If _Tabla.Rows.Count > 0 Then
                For Each Dr In _Tabla.Rows
                    _Armado.IDArmado = _Tabla.Rows(iRow).Item("IDArmado")
                    _Armado.CajaXConjunto = _Tabla.Rows(iRow).Item("CajaXConjunto")
                    _Armado.UnidadXCaja = _Tabla.Rows(iRow).Item("UnidadXCaja")
                    If IDArmado = -2 Then
                        bValido = True
                    Else
                        bValido = _DatosArmadoOrigen(_Armado.IDArmado)
                    End If
                    ' A failed origin count ends the search with that error instead of trying
                    ' further rows.
                    If _Err Then Exit For
                    If bValido Then
                        CajaXConjunto = _Armado.CajaXConjunto
                        UnidadXCaja = _Armado.UnidadXCaja
                        Exit For
                    End If
                    iRow += 1
                Next
                If Not bValido Then
                    _Err = True
                    _ErrorStr = "Falta información en la entidad ArmadoOrigen" & " para el IDArmado " & _Armado.IDArmado.ToString & " IDOrigen " & _DocumentoIngreso.IDOrigen
                End If
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Armado" & " para el IDCompania" & _Armado.IDCompania.ToString & " IDProducto " & _Armado.IDProducto
            End If
        Else
            _Err = _Armado.Err
            _ErrorStr = _Armado.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not _Tabla Is Nothing Then
            _Tabla.Dispose()
            _Tabla = Nothing
        End If
        _Armado = Nothing
    End Sub
    ''' <summary>
    ''' Expiry is filled only when the caller left it empty; the reanalysis date is always taken
    ''' from the expiry rule.
    ''' </summary>
    Protected Sub _DatosCaducidad(ByVal Producto As Producto_Class)
        Dim _Caducidad As Caducidad_Class

        _Caducidad = New Caducidad_Class
        _Caducidad.IDCaducidad = Producto.IDCaducidad
        _Caducidad.FechasCaducidad()
        If Not _Caducidad.Err Then
            If FechaCaducidad = CDate(Nothing) Then
                FechaCaducidad = _Caducidad.FechaCaducidad
            End If
            _FechaReanalisis = _Caducidad.FechaReanalisis
        Else
            _Err = _Caducidad.Err
            _ErrorStr = _Caducidad.ErrorStr
        End If
        _Caducidad = Nothing
    End Sub
    ''' <summary>
    ''' The unit stored on conjuntos is the receiving unit of the product's unit record.
    ''' </summary>
    Protected Sub _DatosUnidadMedida(ByVal UnidadProducto As UnidadProducto_Class)
        Dim _UnidadMedida As UnidadMedida_Class

        _UnidadMedida = New UnidadMedida_Class
        _UnidadMedida.IDUnidadMedida = UnidadProducto.IDUnidadMedidaIngreso
        _UnidadMedida.SeleccionaProceso()
        If Not _UnidadMedida.Err Then
            _IDUnidadMedida = _UnidadMedida.IDUnidadMedida
        Else
            _Err = _UnidadMedida.Err
            _ErrorStr = _UnidadMedida.ErrorStr
        End If
        _UnidadMedida = Nothing
    End Sub
    ''' <summary>
    ''' Loads the unit record of the product and then its receiving unit; an error in either stops
    ''' the chain.
    ''' </summary>
    Protected Sub _DatosUnidadProducto(ByVal Producto As Producto_Class)
        Dim _UnidadProducto As UnidadProducto_Class

        _UnidadProducto = New UnidadProducto_Class
        _UnidadProducto.IDUnidadProducto = Producto.IDUnidadProducto
        _UnidadProducto.SeleccionaProceso()
        If Not _UnidadProducto.Err Then
            _FactorIngresoAlmacen = _UnidadProducto.FactorIngresoAlmacen
            _DatosUnidadMedida(_UnidadProducto)
        Else
            _Err = _UnidadProducto.Err
            _ErrorStr = _UnidadProducto.ErrorStr
        End If
        _UnidadProducto = Nothing
    End Sub
    ''' <summary>
    ''' Loads product data in a fixed order: units, then dates, then pack. And binds tighter than
    ''' Or, so the pack is searched when both pack values are zero or when IDArmado is -2; a pack
    ''' already set with IDArmado 0 or -1 is kept.
    ''' </summary>
    Protected Sub _DatosProducto()
        Dim _Producto As Producto_Class

        _Producto = New Producto_Class
        _Producto.IDCompania = _DetalleIngreso.IDCompania
        _Producto.IDProducto = _DetalleIngreso.IDProducto
        _Producto.SeleccionaProceso()
        If Not _Producto.Err Then
            _DatosUnidadProducto(_Producto)
            If Not _Err Then
                _DatosCaducidad(_Producto)
                If Not _Err Then
                    If IDArmado > 0 Then
                        _DatosArmado()
                    Else
                        If CajaXConjunto = 0 And UnidadXCaja = 0 Or IDArmado = -2 Then
                            _BuscaArmado(_Producto)
                        End If
                    End If
                Else
                End If
            Else
            End If
        Else
            _Err = _Producto.Err
            _ErrorStr = _Producto.ErrorStr
        End If
        _Producto = Nothing
    End Sub
    ''' <summary>
    ''' Called once per detail line because the configuration depends on the product; IDBodega,
    ''' IDCompania and IDTipoIngreso must already be set.
    ''' </summary>
    Protected Sub _DatosConfiguracionIngreso()
        Dim _ConfiguracionIngresoDatos As ConfiguracionIngreso_Class

        _ConfiguracionIngresoDatos = New ConfiguracionIngreso_Class
        _ConfiguracionIngresoDatos.IDBodega = IDBodega
        _ConfiguracionIngresoDatos.IDCompania = IDCompania
        _ConfiguracionIngresoDatos.IDTipoIngreso = IDTipoIngreso
        _ConfiguracionIngresoDatos.IDProducto = IDProducto
        _ConfiguracionIngresoDatos.SeleccionaProceso()
        If Not _ConfiguracionIngresoDatos.Err Then
            _ConfiguracionIngreso.Reinicia()
            _ConfiguracionIngreso.Asigna(_ConfiguracionIngresoDatos)
        Else
            _Err = _ConfiguracionIngresoDatos.Err
            _ErrorStr = _ConfiguracionIngresoDatos.ErrorStr
        End If
        _ConfiguracionIngresoDatos = Nothing
    End Sub
    ''' <summary>
    ''' Checks the receiving window only when both dates are set; both ends are inclusive, and a
    ''' missing date skips the check.
    ''' </summary>
    Protected Sub RevisaFechasDoctoIngreso()
        If _DocumentoIngreso.FechaInicio <> CDate(Nothing) And _DocumentoIngreso.FechaFin <> CDate(Nothing) Then
            If Today.Date >= _DocumentoIngreso.FechaInicio Then
                If Today.Date <= _DocumentoIngreso.FechaFin Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = True
                    _ErrorStr = "No se puede recibir el IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso & " ya que tiene fecha fin de recibo " & _DocumentoIngreso.FechaFin
                End If
            Else
                _Err = True
                _ErrorStr = "No se puede recibir el IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso & " ya que tiene fecha inicio de recibo " & _DocumentoIngreso.FechaInicio
            End If
        Else
            _Err = False
            _ErrorStr = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Rules are tried in order; the first whose condition holds sets _Err and stops the rest
    ''' through bSale. A state of PorRecibir (1) passes at the first rule whatever the condition,
    ''' and if no rule matches _Err keeps its previous value.
    ''' </summary>
    Protected Sub RevisaCondicionIngreso(ByVal iIDDocumentoIngreso As String, ByVal iIDEstadoIngreso As Integer, ByVal iIDCondicionIngreso As Integer)
        Dim bSale As Boolean = False

        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.PorRecibir Or iIDCondicionIngreso = CondicionIngreso.IngresoTotal) Then
            _Err = False
            _ErrorStr = Nothing
            bSale = True
        End If
        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.PorRecibir Or iIDCondicionIngreso = CondicionIngreso.IngresoParcialUnico) Then
            _Err = False
            _ErrorStr = Nothing
            bSale = True
        End If
        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.PorRecibir Or iIDCondicionIngreso = CondicionIngreso.IngresoParcialMultiple) Then
            _Err = False
            _ErrorStr = Nothing
            bSale = True
        End If
        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.RecibidoParcial Or iIDCondicionIngreso = CondicionIngreso.IngresoTotal) Then
            _Err = True
            _ErrorStr = "El documento con IDDocumentoIngreso " & iIDDocumentoIngreso & " tiene condicion de ingreso total" & " y su estado ingreso es recibido parcial"
            bSale = True
        End If
        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.RecibidoParcial Or iIDCondicionIngreso = CondicionIngreso.IngresoParcialUnico) Then
            _Err = True
            _ErrorStr = "El documento con IDDocumentoIngreso " & iIDDocumentoIngreso & " tiene condicion de ingreso parcial unico" & " y su estado ingreso es recibido parcial"
            bSale = True
        End If
        If bSale = False And (iIDEstadoIngreso = EstadoIngreso.RecibidoParcial Or iIDCondicionIngreso = CondicionIngreso.IngresoParcialMultiple) Then
            _Err = False
            _ErrorStr = Nothing
            bSale = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the destination type that _ValidaDestino and _ValidaTipoContenedor compare with
    ''' Almacen.
    ''' </summary>
    Protected Sub _DatosDestino()
        Dim _Destino As Destino_Class

        _Destino = New Destino_Class
        _Destino.IDDestino = IDDestino
        _Destino.SeleccionaProceso()
        If Not _Destino.Err Then
            _IDTipoDestino = _Destino.IDTipoDestino
        Else
            _Err = _Destino.Err
            _ErrorStr = _Destino.ErrorStr
        End If
        _Destino = Nothing
    End Sub
    ''' <summary>
    ''' Loads the header and accepts it only in state 1 or 2, then checks the condition rule and the
    ''' date window. Company and receipt type are copied into the fields that
    ''' _DatosConfiguracionIngreso later uses, and a destination given by the caller takes priority
    ''' over the document's.
    ''' </summary>
    Protected Sub _DatosDocumentoIngreso()
        _DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
        If Not _DocumentoIngreso.Err Then
            If _DocumentoIngreso.IDEstadoIngreso = 1 Or _DocumentoIngreso.IDEstadoIngreso = 2 Then
                RevisaCondicionIngreso(_DocumentoIngreso.IDDocumentoIngreso, _DocumentoIngreso.IDEstadoIngreso, _DocumentoIngreso.IDCondicionIngreso)
                If Not Me.Err Then
                    RevisaFechasDoctoIngreso()
                    If Not Me.Err Then
                        IDCompania = _DocumentoIngreso.IDCompania
                        IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
                        If IDDestino = Nothing Then
                            ' Both branches of the IIf yield the document's destination.
                            IDDestino = IIf(_DocumentoIngreso.IDDestino = Nothing, Nothing, _DocumentoIngreso.IDDestino)
                        End If
                        If IDDestino <> Nothing Then
                            _DatosDestino()
                        End If
                    End If
                End If
            Else
                _Err = True
                _ErrorStr = "Ya está recibido el documento con IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso

            End If
        Else
            _Err = _DocumentoIngreso.Err
            _ErrorStr = _DocumentoIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Document-level label request; the fixed 1 and the print level are passed through as they
    ''' are.
    ''' </summary>
    Protected Sub _EtiquetaDocto()
        Dim GeneraEtiqueta As GeneraEtiqueta_Class
        GeneraEtiqueta = New GeneraEtiqueta_Class
        'dentro del metodo GeneraEtiqueta.DocumentoIngreso se encarga de validar si se esta usando o no la impresión automatica
        'para determinar si se imprime la etiqueta o se guarda el registro para la impresión automatica
        GeneraEtiqueta.DocumentoIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDUsuario, 1, IDNivelImpresionEtiqueta)
        If Not GeneraEtiqueta.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = GeneraEtiqueta.Err
            _ErrorStr = GeneraEtiqueta.ErrorStr
        End If
        GeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Line-level label request limited to the conjuntos in the list, sent to the given printer.
    ''' </summary>
    Protected Sub _EtiquetaDetalle(Optional ByVal _lstConjuntos As String = Nothing)
        Dim GeneraEtiqueta As GeneraEtiqueta_Class

        GeneraEtiqueta = New GeneraEtiqueta_Class
        'dentro del metodo GeneraEtiqueta.DetalleIngreso se encarga de validar si se esta usando o no la impresión automatica
        'para determinar si se imprime la etiqueta o se guarda el registro para la impresión automatica
        GeneraEtiqueta.lstConjuntos = _lstConjuntos
        GeneraEtiqueta.DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDDetalleIngreso, IDUsuario, 1, IDNivelImpresionEtiqueta, IDImpresora)
        If Not GeneraEtiqueta.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = GeneraEtiqueta.Err
            _ErrorStr = GeneraEtiqueta.ErrorStr
        End If
        GeneraEtiqueta = Nothing
    End Sub
    ''' <summary>
    ''' Used by the whole-document flow: the quantity is whatever is still pending on the line.
    ''' Ordered 100, received 60 gives 40; nothing pending is an error. The conjunto list built here
    ''' is not passed back.
    ''' </summary>
    Protected Sub _ControlaDetalleIngreso()
        RevisaCondicionIngreso(_DocumentoIngreso.IDDocumentoIngreso, _DetalleIngreso.IDEstadoIngreso, _DocumentoIngreso.IDCondicionIngreso)
        If Not _Err Then
            Cantidad = _DetalleIngreso.CantidadPedida - _DetalleIngreso.CantidadRecibida
            If Cantidad > 0 Then
                _DatosProducto()
                If Not _Err Then
                    Dim dNumeroConjunto As Double
                    Dim dRestoConjunto As Double
                    _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)
                    If Not _Err Then
                        Dim ArregloCantidadConjunto() As Double
                        _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)
                        If Not _Err Then
                            Dim slstConjuntos As String

                            _ControlaIngreso(ArregloCantidadConjunto, slstConjuntos)

                        Else
                        End If
                    Else
                    End If
                Else
                End If
            Else
                _Err = True
                _ErrorStr = "La cantidad no es válida en la entidad DetalleIngreso" & " para el IDDocumentoIngreso " & _DetalleIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Processes a line in state 1 or 2 unless weighing is configured and the line is marked to be
    ''' weighed. Contador is the caller's row index and is advanced on every path except an order
    ''' quantity of zero or less, which is an error and ends the caller's loop.
    ''' </summary>
    Protected Sub RevisaPesar(ByVal Pesar As String, ByRef Contador As Integer)
        If _DetalleIngreso.CantidadPedida > 0 Then
            If _ConfiguracionIngreso.PesarProducto = "SI" Then
                If Pesar = "NO" Then
                    If _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir Or _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial Then
                        _ControlaDetalleIngreso()
                    Else
                    End If
                    Contador += 1
                Else
                    Contador += 1
                End If
            Else
                If _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir Or _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial Then
                    _ControlaDetalleIngreso()
                Else
                End If
                Contador += 1
            End If
        Else
            _Err = True
            _ErrorStr = "La cantidad es igual o menor a cero" & " para el IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
        End If
    End Sub
    ''' <summary>
    ''' Receives every line of the document through the shared _DetalleIngreso. _Err is cleared at
    ''' the start of each row, but any error ends the loop, so one failing line stops the rest.
    ''' </summary>
    Protected Sub _DetallesIngreso()
        Dim Ds As DataSet
        Dim _Tabla As DataTable
        Dim Dr As DataRow
        Dim iRow As Integer = 0
        Dim sPesar As String

        _DetalleIngreso.Comando = _DocumentoIngreso.Comando
        _DetalleIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        Ds = _DetalleIngreso.SeleccionaBuscaGeneral()
        If Not _DetalleIngreso.Err Then
            _Tabla = Ds.Tables(0)
            If _Tabla.Rows.Count > 0 Then
                For Each Dr In _Tabla.Rows
                    _Err = False
                    _ErrorStr = Nothing
                    ' iRow is advanced by RevisaPesar through its ByRef argument, which keeps this
                    ' indexed access aligned with the For Each row.
                    _DetalleIngreso.IDDetalleIngreso = _Tabla.Rows(iRow).Item("IDDetalleIngreso")
                    _DetalleIngreso.IDCompania = _Tabla.Rows(iRow).Item("IDCompania")
                    _DetalleIngreso.IDProducto = _Tabla.Rows(iRow).Item("IDProducto")
                    _DetalleIngreso.IDEstadoIngreso = _Tabla.Rows(iRow).Item("IDEstadoIngreso")
                    _DetalleIngreso.CantidadImportada = IIf(_Tabla.Rows(iRow).IsNull("CantidadImportada"), Nothing, _Tabla.Rows(iRow).Item("CantidadImportada"))
                    _DetalleIngreso.CantidadPedida = _Tabla.Rows(iRow).Item("CantidadPedida")
                    ' A NULL received amount becomes Nothing, which is 0 for the numeric property.
                    _DetalleIngreso.CantidadRecibida = IIf(_Tabla.Rows(iRow).IsNull("CantidadRecibida"), Nothing, _Tabla.Rows(iRow).Item("CantidadRecibida"))
                    ' Lot, invoice and batch values go into the class fields because
                    ' _ModificaDetalleIngreso and _AgregaConjunto read them from there.
                    LoteFabricante = IIf(_Tabla.Rows(iRow).IsNull("LoteFabricante"), Nothing, _Tabla.Rows(iRow).Item("LoteFabricante"))
                    LoteProveedor = IIf(_Tabla.Rows(iRow).IsNull("LoteProveedor"), Nothing, _Tabla.Rows(iRow).Item("LoteProveedor"))
                    FacturaOriginal = IIf(_Tabla.Rows(iRow).IsNull("FacturaOriginal"), Nothing, _Tabla.Rows(iRow).Item("FacturaOriginal"))
                    NumeroPartidaOriginal = IIf(_Tabla.Rows(iRow).IsNull("NumeroPartidaOriginal"), Nothing, _Tabla.Rows(iRow).Item("NumeroPartidaOriginal"))
                    FechaFactura = IIf(_Tabla.Rows(iRow).IsNull("FechaFactura"), Nothing, _Tabla.Rows(iRow).Item("FechaFactura"))
                    sPesar = _Tabla.Rows(iRow).Item("Pesar")
                    IDProducto = _DetalleIngreso.IDProducto
                    _DatosConfiguracionIngreso()
                    If _Err Then Exit For
                    RevisaPesar(sPesar, iRow)
                    If Err Then Exit For
                Next
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleIngreso" & " para el IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
            End If
        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not _Tabla Is Nothing Then
            _Tabla.Dispose()
            _Tabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Receives the whole document inside a transaction the caller already owns; nothing is
    ''' committed or rolled back here. The Boolean only selects this overload and is not read.
    ''' </summary>
    Protected Sub _CreaIngresoDocumento(ByVal bTransaccionIntermedia As Boolean)
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If Not _Err Then
            _DetallesIngreso()
        Else
        End If
    End Sub
    ''' <summary>
    ''' Receives the whole document and, with FinTransaccion "SI", commits; a label for the document
    ''' is produced only after a successful commit, when the print level is not Ninguna and
    ''' DistribucionIngreso is "NO" in the configuration left by the last line processed.
    ''' </summary>
    Protected Sub _CreaIngresoDocumento()
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If Not _Err Then
            _DetallesIngreso()
        Else
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
            If Not _Err Then
                'dentro de GeneraEtiqueta.DocumentoIngreso se valida si se realiza la impresión o el agregado a la cola de impresión automática
                If IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                    If _ConfiguracionIngreso.DistribucionIngreso = "NO" Then
                        _EtiquetaDocto()
                    End If
                End If
            End If
        Else
            ' With FinTransaccion not "SI", a clean run leaves the transaction open for the caller
            ' and only an error rolls it back here.
            If _Err Then _Rollback()
        End If
    End Sub
    ''' <summary>
    ''' Loads the line whose IDDetalleIngreso the caller set beforehand and accepts it only in state
    ''' 1 or 2, then loads its configuration. Cantidad is not derived here; it stays whatever the
    ''' caller supplied.
    ''' </summary>
    Protected Sub _DatosDetalleIngreso()
        _DetalleIngreso.Comando = _DocumentoIngreso.Comando
        _DetalleIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        _DetalleIngreso.SeleccionaProceso()
        If Not _DetalleIngreso.Err Then
            If _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.PorRecibir Or _DetalleIngreso.IDEstadoIngreso = EstadoIngreso.RecibidoParcial Then
                IDProducto = _DetalleIngreso.IDProducto
                _DatosConfiguracionIngreso()
            Else
                _Err = True
                _ErrorStr = "Ya está recibido el documento con IDDocumentoIngreso " & _DocumentoIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
            End If
        Else
            _Err = _DetalleIngreso.Err
            _ErrorStr = _DetalleIngreso.ErrorStr
        End If
    End Sub
    ''' <summary>
    ''' Single-line receipt inside the caller's transaction. The caller must have set
    ''' IDDetalleIngreso and a positive Cantidad, and the Boolean is not read. The conjunto list
    ''' built here is not passed back.
    ''' </summary>
    Protected Sub _CreaIngresoDetalle(ByVal bTransaccionIntermedia As Boolean)
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If Not _Err Then
            _DatosDetalleIngreso()
            If Not _Err Then
                If Cantidad > 0 Then
                    _DatosProducto()
                    If Not _Err Then
                        Dim dNumeroConjunto As Double
                        Dim dRestoConjunto As Double
                        _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)
                        If Not _Err Then
                            Dim ArregloCantidadConjunto() As Double
                            _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)
                            If Not _Err Then
                                Dim slstConjuntos As String

                                _ControlaIngreso(ArregloCantidadConjunto, slstConjuntos)

                            Else
                            End If
                        Else
                        End If
                    Else
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La cantidad no es válida en la entidad DetalleIngreso" & " para el IDDocumentoIngreso " & _DetalleIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
                End If
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Single-line receipt that can own the transaction and returns the created conjunto ids
    ''' through _lstConjuntos. Label work happens before the commit, so a failure to queue the label
    ''' rolls back the whole receipt.
    ''' </summary>
    Protected Sub _CreaIngresoDetalle(ByRef _lstConjuntos As String)
        IDTipoTransaccion = TipoTransaccion.CreaConjunto
        Dim _ImpresionEtiqueta As ImpresionEtiqueta_Class
        _ImpresionEtiqueta = New ImpresionEtiqueta_Class
        Dim _DB As DBNew_Class
        _DB = New DBNew_Class

        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")
        _DocumentoIngreso.Comando = TransaccionDB.cmd
        _DatosDocumentoIngreso()
        If Not _Err Then
            _DatosDetalleIngreso()
            If Not _Err Then
                If Cantidad > 0 Then
                    _DatosProducto()
                    If Not _Err Then
                        Dim dNumeroConjunto As Double
                        Dim dRestoConjunto As Double
                        _CalculaConjuntos(dNumeroConjunto, dRestoConjunto)
                        If Not _Err Then
                            Dim ArregloCantidadConjunto() As Double
                            _ArmaConjuntos(dNumeroConjunto, dRestoConjunto, ArregloCantidadConjunto)
                            If Not _Err Then
                                _ControlaIngreso(ArregloCantidadConjunto, _lstConjuntos)
                            Else
                            End If
                        Else
                        End If
                    Else
                    End If
                Else
                    _Err = True
                    _ErrorStr = "La cantidad no es válida en la entidad DetalleIngreso" & " para el IDDocumentoIngreso " & _DetalleIngreso.IDDocumentoIngreso & " IDDetalleIngreso " & _DetalleIngreso.IDDetalleIngreso.ToString
                End If
            Else
            End If
        Else
        End If
        If FinTransaccion = "SI" Then
            If Not _Err Then
                'dentro de GeneraEtiqueta.DetallleIngreso se valida si se realiza la impresión o el agregado a la cola de impresión automática
                If IDNivelImpresionEtiqueta <> NivelImpresionEtiqueta.Ninguna Then
                    ' Reads the ASP.NET session through HttpContext.Current, so this path needs a
                    ' current web request. "SI" queues a print record with the conjunto list;
                    ' otherwise a direct label is produced when DistribucionIngreso is "NO".
                    If System.Web.HttpContext.Current.Session("ImpresionIngreso") = "SI" Then
                        ' Without an explicit printer, the first printer name linked to the user
                        ' is taken; quotes in the user id are doubled.
                        If IDImpresora = Nothing Then
                            Dim SQL As String = ""
                            SQL = SQL & "select i.nombre from impresora i inner join usuarioimpresora ui on i.idimpresora = ui.idimpresora and ui.idusuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                            IDImpresora = _DB.ObtienePrimerDato(SQL)
                        End If
                        _ImpresionEtiqueta.IDTipoEtiqueta = 2
                        _ImpresionEtiqueta.Valor = CType(_lstConjuntos, String).ToString
                        _ImpresionEtiqueta.Impresora = IDImpresora
                        _ImpresionEtiqueta.IDEstadoImpresion = 1
                        _ImpresionEtiqueta.IDUsuario = IDUsuario
                        _ImpresionEtiqueta.Referencia = IDDocumentoIngreso
                        _ImpresionEtiqueta.IDDetalleIngreso = IDDetalleIngreso
                        _ImpresionEtiqueta.IDBodega = IDBodega
                        _ImpresionEtiqueta.IDCompania = IDCompania
                        _ImpresionEtiqueta.IDTipoIngreso = IDTipoIngreso
                        _ImpresionEtiqueta.IDTipoTransaccion = IDTipoTransaccion
                        _ImpresionEtiqueta.IDNivelImpresionEtiqueta = IDNivelImpresionEtiqueta

                        _ImpresionEtiqueta.Cantidad = CInt(Cantidad)
                        If Not _ImpresionEtiqueta.agrega() Then
                            _Err = True
                            _ErrorStr = _ImpresionEtiqueta.ErrorStr
                        End If
                    Else
                        If _ConfiguracionIngreso.DistribucionIngreso = "NO" Then
                            _EtiquetaDetalle(_lstConjuntos)
                        End If
                    End If
                End If
            End If
            If _Err Then
                _Rollback()
            Else
                _Procesa()
            End If
        Else
            If _Err Then
                _Rollback()
            End If
        End If
        _DB.Dispose()
    End Sub

    ''' <summary>
    ''' Queues a pallet-label print record for the given conjunto list outside the receipt flow and
    ''' returns True only when it was added. Exceptions are turned into _Err/_ErrorStr instead of
    ''' propagating.
    ''' </summary>
    Public Function creaRegistroImpresionPallets(ByRef _lstConjuntos As String) As Boolean
        Dim creado As Boolean = False

        Dim _ImpresionEtiqueta As ImpresionEtiqueta_Class
        _ImpresionEtiqueta = New ImpresionEtiqueta_Class
        Dim _DB As DBNew_Class
        _DB = New DBNew_Class


        Try
            If IDImpresora = Nothing Then
                Dim SQL As String = ""
                SQL = SQL & "select i.nombre from impresora i inner join usuarioimpresora ui on i.idimpresora = ui.idimpresora and ui.idusuario = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                IDImpresora = _DB.ObtienePrimerDato(SQL)
            End If
            _ImpresionEtiqueta.IDTipoEtiqueta = 2
            _ImpresionEtiqueta.Valor = CType(_lstConjuntos, String).ToString
            _ImpresionEtiqueta.Impresora = IDImpresora
            _ImpresionEtiqueta.IDEstadoImpresion = 1
            _ImpresionEtiqueta.IDUsuario = IDUsuario
            _ImpresionEtiqueta.Referencia = IDDocumentoIngreso
            _ImpresionEtiqueta.IDDetalleIngreso = IDDetalleIngreso
            _ImpresionEtiqueta.IDBodega = IDBodega
            _ImpresionEtiqueta.IDCompania = IDCompania
            _ImpresionEtiqueta.IDTipoIngreso = IDTipoIngreso
            _ImpresionEtiqueta.IDTipoTransaccion = IDTipoTransaccion
            _ImpresionEtiqueta.IDNivelImpresionEtiqueta = IDNivelImpresionEtiqueta
            _ImpresionEtiqueta.Cantidad = CInt(Cantidad)

            If Not _ImpresionEtiqueta.agrega() Then
                _Err = True
                _ErrorStr = _ImpresionEtiqueta.ErrorStr
            Else
                creado = True
            End If

        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            creado = False
        Finally
            _ImpresionEtiqueta = Nothing
            _DB.Dispose()
            _DB = Nothing
        End Try

        Return creado
    End Function

    ''' <summary>
    ''' Creates the header record: a caller-supplied id is kept, otherwise one is drawn from the
    ''' document sequence. The new document starts in state 1 with procedencia 2 and copies the rest
    ''' from _DocumentoIngreso; the id is returned, or Nothing with _Err set.
    ''' </summary>
    Protected Function _AgregaDocumentoIngreso() As String
        Dim _Secuencia As Secuencia_Class
        Dim _NuevoDocumentoIngreso As DocumentoIngreso_Class

        _Secuencia = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaDocumentoIngreso)
        _NuevoDocumentoIngreso = New DocumentoIngreso_Class
        If _DocumentoIngreso.IDDocumentoIngreso <> Nothing Then
            _NuevoDocumentoIngreso.IDDocumentoIngreso = _DocumentoIngreso.IDDocumentoIngreso
        Else
            _Secuencia.IDBodega = _DocumentoIngreso.IDBodega
            _Secuencia.IDCompania = _DocumentoIngreso.IDCompania
            _NuevoDocumentoIngreso.IDDocumentoIngreso = _Secuencia.GeneraSecuencia
        End If
        If Not _Secuencia.Err Then
            _NuevoDocumentoIngreso.Comando = TransaccionDB.cmd
            _NuevoDocumentoIngreso.IDBodega = _DocumentoIngreso.IDBodega
            _NuevoDocumentoIngreso.IDCompania = _DocumentoIngreso.IDCompania
            _NuevoDocumentoIngreso.IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
            _NuevoDocumentoIngreso.IDEstadoIngreso = 1
            _NuevoDocumentoIngreso.IDProcedencia = 2
            _NuevoDocumentoIngreso.IDOrigen = _DocumentoIngreso.IDOrigen
            _NuevoDocumentoIngreso.IDCondicionIngreso = _DocumentoIngreso.IDCondicionIngreso
            _NuevoDocumentoIngreso.IDDestino = _DocumentoIngreso.IDDestino
            _NuevoDocumentoIngreso.DocumentoReferencia = _DocumentoIngreso.DocumentoReferencia
            _NuevoDocumentoIngreso.FechaDocumento = _DocumentoIngreso.FechaDocumento
            _NuevoDocumentoIngreso.FechaInicio = _DocumentoIngreso.FechaInicio
            _NuevoDocumentoIngreso.FechaFin = _DocumentoIngreso.FechaFin
            _NuevoDocumentoIngreso.Observacion = _DocumentoIngreso.Observacion
            _NuevoDocumentoIngreso.Nota1 = _DocumentoIngreso.Nota1
            _NuevoDocumentoIngreso.Nota2 = _DocumentoIngreso.Nota2
            _NuevoDocumentoIngreso.Agrega()
            If Not _NuevoDocumentoIngreso.Err Then
                _Err = False
                _ErrorStr = Nothing
                _AgregaDocumentoIngreso = _NuevoDocumentoIngreso.IDDocumentoIngreso
            Else
                _Err = _NuevoDocumentoIngreso.Err
                _ErrorStr = _NuevoDocumentoIngreso.ErrorStr
            End If
        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr
        End If
        _NuevoDocumentoIngreso = Nothing
        _Secuencia = Nothing
    End Function
    ''' <summary>
    ''' Applies one configured default to an empty header field. The text "NULL" means keep it
    ''' empty, date fields go through ValorDefaultFecha, and fields already holding a value are
    ''' never overwritten.
    ''' </summary>
    Protected Sub ValorDefaultDocIng(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim sValor As String
        Dim dFecha As Date = CDate(Nothing)

        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "IDDestino"
                If _DocumentoIngreso.IDDestino = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.IDDestino = Nothing
                    Else
                        _DocumentoIngreso.IDDestino = sValor
                    End If
                End If
            Case "DocumentoReferencia"
                If _DocumentoIngreso.DocumentoReferencia = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.DocumentoReferencia = Nothing
                    Else
                        _DocumentoIngreso.DocumentoReferencia = sValor
                    End If
                End If
            Case "FechaDocumento"
                If _DocumentoIngreso.FechaDocumento = CDate(Nothing) Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        sValor = Nothing
                    ElseIf sValor <> Nothing Then
                        _DocumentoIngreso.FechaDocumento = ValorDefaultFecha(sValor)
                    End If
                End If
            Case "FechaInicio"
                If _DocumentoIngreso.FechaInicio = CDate(Nothing) Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.FechaInicio = dFecha
                    ElseIf sValor <> Nothing Then
                        _DocumentoIngreso.FechaInicio = ValorDefaultFecha(sValor)
                    End If
                End If
            Case "FechaFin"
                If _DocumentoIngreso.FechaFin = CDate(Nothing) Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.FechaFin = dFecha
                    ElseIf sValor <> Nothing Then
                        _DocumentoIngreso.FechaFin = ValorDefaultFecha(sValor)
                    End If
                End If
            Case "Observacion"
                If _DocumentoIngreso.Observacion = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.Observacion = Nothing
                    Else
                        _DocumentoIngreso.Observacion = sValor
                    End If
                End If
            Case "Nota1"
                If _DocumentoIngreso.Nota1 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.Nota1 = Nothing
                    Else
                        _DocumentoIngreso.Nota1 = sValor
                    End If
                End If
            Case "Nota2"
                If _DocumentoIngreso.Nota2 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DocumentoIngreso.Nota2 = Nothing
                    Else
                        _DocumentoIngreso.Nota2 = sValor
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Reads the field configuration for entity "DocumentoIngreso" and applies each non-empty
    ''' default in row order. Visible, Editable and Modificable are copied onto the object, but only
    ''' Campo and ValorDefault drive the defaults here.
    ''' </summary>
    Protected Sub ConfiguracionDocumentoIngresoDocIng()
        Dim _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class
        Dim Ds As DataSet
        Dim _Tabla As DataTable
        Dim Dr As DataRow
        Dim iRow As Integer = 0

        _ConfiguracionDocumentoIngreso = New ConfiguracionDocumentoIngreso_Class
        _ConfiguracionDocumentoIngreso.IDBodega = _DocumentoIngreso.IDBodega
        _ConfiguracionDocumentoIngreso.IDCompania = _DocumentoIngreso.IDCompania
        _ConfiguracionDocumentoIngreso.IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
        _ConfiguracionDocumentoIngreso.Entidad = "DocumentoIngreso"
        Ds = _ConfiguracionDocumentoIngreso.SeleccionaBuscaGeneral()
        If Not _ConfiguracionDocumentoIngreso.Err Then
            _Tabla = Ds.Tables(0)
            If _Tabla.Rows.Count > 0 Then
                For Each Dr In _Tabla.Rows
                    _ConfiguracionDocumentoIngreso.Campo = _Tabla.Rows(iRow).Item("Campo")
                    _ConfiguracionDocumentoIngreso.Visible = _Tabla.Rows(iRow).Item("Visible")
                    _ConfiguracionDocumentoIngreso.Editable = _Tabla.Rows(iRow).Item("Editable")
                    _ConfiguracionDocumentoIngreso.Modificable = _Tabla.Rows(iRow).Item("Modificable")
                    _ConfiguracionDocumentoIngreso.ValorDefault = IIf(_Tabla.Rows(iRow).IsNull("ValorDefault"), Nothing, _Tabla.Rows(iRow).Item("ValorDefault"))
                    If _ConfiguracionDocumentoIngreso.ValorDefault <> Nothing Then
                        ValorDefaultDocIng(_ConfiguracionDocumentoIngreso)
                    End If
                    iRow += 1
                Next
            End If
        Else
            _Err = _ConfiguracionDocumentoIngreso.Err
            _ErrorStr = _ConfiguracionDocumentoIngreso.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not _Tabla Is Nothing Then
            _Tabla.Dispose()
            _Tabla = Nothing
        End If
        _ConfiguracionDocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Runs after the defaults, so a document with an id gets it as DocumentoReferencia whatever
    ''' the default or caller set. Empty document, start and end dates become
    ''' ConvierteFecha(Date.Now).
    ''' </summary>
    Protected Sub RevisaValoresDocIng()
        If _DocumentoIngreso.IDDocumentoIngreso <> Nothing Then
            _DocumentoIngreso.DocumentoReferencia = _DocumentoIngreso.IDDocumentoIngreso
        End If
        If _DocumentoIngreso.FechaDocumento = CDate(Nothing) Then
            _DocumentoIngreso.FechaDocumento = ConvierteFecha(Date.Now)
        End If
        If _DocumentoIngreso.FechaInicio = CDate(Nothing) Then
            _DocumentoIngreso.FechaInicio = ConvierteFecha(Date.Now)
        End If
        If _DocumentoIngreso.FechaFin = CDate(Nothing) Then
            _DocumentoIngreso.FechaFin = ConvierteFecha(Date.Now)
        End If
    End Sub
    ''' <summary>
    ''' Creates a document in order: defaults, then reference and dates, then insert. A
    ''' configuration error skips the insert and the transaction is then closed or rolled back
    ''' according to FinTransaccion.
    ''' </summary>
    Protected Sub _CreaDocumentoIngreso()
        If InicioTransaccion = "SI" Then _TransaccionDB = TipoTransaccionDB("strConnSQL")
        ConfiguracionDocumentoIngresoDocIng()
        If Not _Err Then
            RevisaValoresDocIng()
            _DocumentoIngreso.IDDocumentoIngreso = _AgregaDocumentoIngreso()
        Else
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does its work only when FinTransaccion is "NO"; with "SI" it only commits or rolls back what
    ''' earlier calls left pending. The Boolean is not read.
    ''' </summary>
    Protected Sub _CreaDocumentoIngreso(ByVal bTransaccionIntermedia As Boolean)
        If InicioTransaccion = "SI" Then _TransaccionDB = TipoTransaccionDB("strConnSQL")
        If FinTransaccion = "NO" Then
            ConfiguracionDocumentoIngresoDocIng()
            If Not _Err Then
                RevisaValoresDocIng()
                _DocumentoIngreso.IDDocumentoIngreso = _AgregaDocumentoIngreso()
            Else
            End If
        Else
        End If
        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a new line in state 1 with imported, received and customs amounts at zero, taking
    ''' keys and values from _DetalleIngreso as the caller set them.
    ''' </summary>
    Protected Sub _AgregaDetalleIngreso()
        Dim _NuevoDetalleIngreso As DetalleIngreso_Class

        _NuevoDetalleIngreso = New DetalleIngreso_Class
        _NuevoDetalleIngreso.Comando = TransaccionDB.cmd
        _NuevoDetalleIngreso.IDDocumentoIngreso = _DetalleIngreso.IDDocumentoIngreso
        _NuevoDetalleIngreso.IDDetalleIngreso = _DetalleIngreso.IDDetalleIngreso
        _NuevoDetalleIngreso.IDCompania = _DetalleIngreso.IDCompania
        _NuevoDetalleIngreso.IDProducto = _DetalleIngreso.IDProducto
        _NuevoDetalleIngreso.IDEstadoIngreso = 1
        _NuevoDetalleIngreso.LoteFabricante = _DetalleIngreso.LoteFabricante
        _NuevoDetalleIngreso.LoteProveedor = _DetalleIngreso.LoteProveedor
        _NuevoDetalleIngreso.FacturaOriginal = _DetalleIngreso.FacturaOriginal
        _NuevoDetalleIngreso.NumeroPartidaOriginal = _DetalleIngreso.NumeroPartidaOriginal
        _NuevoDetalleIngreso.FechaFactura = _DetalleIngreso.FechaFactura
        _NuevoDetalleIngreso.FechaCaducidad = _DetalleIngreso.FechaCaducidad
        _NuevoDetalleIngreso.Costo = _DetalleIngreso.Costo
        _NuevoDetalleIngreso.CantidadImportada = 0
        _NuevoDetalleIngreso.CantidadPedida = _DetalleIngreso.CantidadPedida
        _NuevoDetalleIngreso.CantidadRecibida = 0
        _NuevoDetalleIngreso.CantidadAduana = 0
        _NuevoDetalleIngreso.Observacion = _DetalleIngreso.Observacion
        _NuevoDetalleIngreso.Nota1 = _DetalleIngreso.Nota1
        _NuevoDetalleIngreso.Nota2 = _DetalleIngreso.Nota2
        _NuevoDetalleIngreso.Agrega()
        If Not _NuevoDetalleIngreso.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _NuevoDetalleIngreso.Err
            _ErrorStr = _NuevoDetalleIngreso.ErrorStr
        End If
        _NuevoDetalleIngreso = Nothing
    End Sub

    ''' <summary>
    ''' Detail-level counterpart of ValorDefaultDocIng: numeric fields treat 0 as empty, and CLng or
    ''' CDbl raise on a non-numeric default.
    ''' </summary>
    Protected Sub ValorDefaultDetIng(ByVal _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class)
        Dim sValor As String

        Select Case _ConfiguracionDocumentoIngreso.Campo
            Case "LoteFabricante"
                If _DetalleIngreso.LoteFabricante = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.LoteFabricante = Nothing
                    Else
                        _DetalleIngreso.LoteFabricante = sValor
                    End If
                End If
            Case "LoteProveedor"
                If _DetalleIngreso.LoteProveedor = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.LoteProveedor = Nothing
                    Else
                        _DetalleIngreso.LoteProveedor = sValor
                    End If
                End If
            Case "FacturaOriginal"
                If _DetalleIngreso.FacturaOriginal = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.FacturaOriginal = Nothing
                    Else
                        _DetalleIngreso.FacturaOriginal = sValor
                    End If
                End If
            Case "NumeroPartidaOriginal"
                If _DetalleIngreso.NumeroPartidaOriginal = 0 Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.NumeroPartidaOriginal = 0
                    Else
                        _DetalleIngreso.NumeroPartidaOriginal = CLng(sValor)
                    End If
                End If
            Case "FechaFactura"
                If _DetalleIngreso.FechaFactura = CDate(Nothing) Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        sValor = Nothing
                    ElseIf sValor <> Nothing Then
                        _DetalleIngreso.FechaFactura = ValorDefaultFecha(sValor)
                    End If
                End If
            Case "FechaCaducidad"
                If _DetalleIngreso.FechaCaducidad = CDate(Nothing) Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        sValor = Nothing
                    ElseIf sValor <> Nothing Then
                        _DetalleIngreso.FechaCaducidad = ValorDefaultFecha(sValor)
                    End If
                End If

            Case "Costo"
                If _DetalleIngreso.Costo = 0 Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.Costo = 0
                    Else
                        _DetalleIngreso.Costo = CDbl(sValor)
                    End If
                End If
            Case "Observacion"
                If _DetalleIngreso.Observacion = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.Observacion = Nothing
                    Else
                        _DetalleIngreso.Observacion = sValor
                    End If
                End If
            Case "Nota1"
                If _DetalleIngreso.Nota1 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.Nota1 = Nothing
                    Else
                        _DetalleIngreso.Nota1 = sValor
                    End If
                End If
            Case "Nota2"
                If _DetalleIngreso.Nota2 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoIngreso.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoIngreso.ValorDefault)
                    If sValor = "NULL" Then
                        _DetalleIngreso.Nota2 = Nothing
                    Else
                        _DetalleIngreso.Nota2 = sValor
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Reads the configuration for entity "DetalleIngreso", using warehouse and company from the
    ''' detail line but receipt type from the header, so both objects must be filled first.
    ''' </summary>
    Protected Sub ConfiguracionDocumentoIngresoDetIng()
        Dim _ConfiguracionDocumentoIngreso As ConfiguracionDocumentoIngreso_Class
        Dim Ds As DataSet
        Dim _Tabla As DataTable
        Dim Dr As DataRow
        Dim iRow As Integer = 0

        _ConfiguracionDocumentoIngreso = New ConfiguracionDocumentoIngreso_Class
        _ConfiguracionDocumentoIngreso.IDBodega = _DetalleIngreso.IDBodega
        _ConfiguracionDocumentoIngreso.IDCompania = _DetalleIngreso.IDCompania
        _ConfiguracionDocumentoIngreso.IDTipoIngreso = _DocumentoIngreso.IDTipoIngreso
        _ConfiguracionDocumentoIngreso.Entidad = "DetalleIngreso"
        Ds = _ConfiguracionDocumentoIngreso.SeleccionaBuscaGeneral()
        If Not _ConfiguracionDocumentoIngreso.Err Then
            _Tabla = Ds.Tables(0)
            If _Tabla.Rows.Count > 0 Then
                For Each Dr In _Tabla.Rows
                    _ConfiguracionDocumentoIngreso.Campo = _Tabla.Rows(iRow).Item("Campo")
                    _ConfiguracionDocumentoIngreso.Visible = _Tabla.Rows(iRow).Item("Visible")
                    _ConfiguracionDocumentoIngreso.Editable = _Tabla.Rows(iRow).Item("Editable")
                    _ConfiguracionDocumentoIngreso.Modificable = _Tabla.Rows(iRow).Item("Modificable")
                    _ConfiguracionDocumentoIngreso.ValorDefault = IIf(_Tabla.Rows(iRow).IsNull("ValorDefault"), Nothing, _Tabla.Rows(iRow).Item("ValorDefault"))
                    If _ConfiguracionDocumentoIngreso.ValorDefault <> Nothing Then
                        ValorDefaultDetIng(_ConfiguracionDocumentoIngreso)
                    End If
                    iRow += 1
                Next
            End If
        Else
            _Err = _ConfiguracionDocumentoIngreso.Err
            _ErrorStr = _ConfiguracionDocumentoIngreso.ErrorStr
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not _Tabla Is Nothing Then
            _Tabla.Dispose()
            _Tabla = Nothing
        End If
        _ConfiguracionDocumentoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Applies the detail defaults and inserts the line, then commits or rolls back according to
    ''' _FinTransaccion.
    ''' </summary>
    Protected Sub _CreaDetalleIngreso()
        If _InicioTransaccion = "SI" Then _TransaccionDB = TipoTransaccionDB("strConnSQL")
        ConfiguracionDocumentoIngresoDetIng()
        If Not _Err Then
            _AgregaDetalleIngreso()
        End If
        If _FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like the document overload, it inserts only when _FinTransaccion is "NO"; with "SI" it just
    ''' commits or rolls back pending work.
    ''' </summary>
    Protected Sub _CreaDetalleIngreso(ByVal bTransaccionIntermedia As Boolean)
        If _InicioTransaccion = "SI" Then _TransaccionDB = TipoTransaccionDB("strConnSQL")
        If _FinTransaccion = "NO" Then
            ConfiguracionDocumentoIngresoDetIng()
            If Not _Err Then
                _AgregaDetalleIngreso()
            End If
        End If
        If _FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub

End Class
