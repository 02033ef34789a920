Partial Public Class Salida_Class
    Inherits ErrorGenerica_Class

    '	Variables Privadas ( ByVal Argumento As Tipo ) 

#Region "Metodos Privados"

    Private Sub ValorDefaultDetEmb(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)
        Dim sValor As String


        ' CargaPiso, CargaCamion, Observacion, Nota1 and Nota2 keep a value that is already set.
        ' FactorPeso, FactorVolumen, MultipleAnden, Placas and NumeroEconomico are always
        ' overwritten by the configured default. Unknown Campo names are ignored.
        Select Case _ConfiguracionDocumentoEmbarque.Campo
            Case "CargaPiso"
                If DetalleEmbarque.CargaPiso = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                    If sValor = "NULL" Then
                        DetalleEmbarque.CargaPiso = Nothing
                    Else
                        DetalleEmbarque.CargaPiso = sValor
                    End If
                End If
            Case "CargaCamion"
                If DetalleEmbarque.CargaCamion = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                    If sValor = "NULL" Then
                        DetalleEmbarque.CargaCamion = Nothing
                    Else
                        DetalleEmbarque.CargaCamion = sValor
                    End If
                End If
            Case "FactorPeso"
                sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValor = "NULL" Then
                    DetalleEmbarque.FactorPeso = 0
                Else
                    ' CDbl throws InvalidCastException when the configured text is neither numeric
                    ' nor "NULL".
                    DetalleEmbarque.FactorPeso = CDbl(sValor)
                End If
            Case "FactorVolumen"
                sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValor = "NULL" Then
                    DetalleEmbarque.FactorVolumen = 0
                Else
                    DetalleEmbarque.FactorVolumen = CDbl(sValor)
                End If
            Case "MultipleAnden"
                sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValor = "NULL" Then
                    DetalleEmbarque.MultipleAnden = Nothing
                Else
                    DetalleEmbarque.MultipleAnden = sValor
                End If
            Case "Placas"
                sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValor = "NULL" Then
                    DetalleEmbarque.Placas = Nothing
                Else
                    DetalleEmbarque.Placas = sValor
                End If
            Case "NumeroEconomico"
                sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                If sValor = "NULL" Then
                    DetalleEmbarque.NumeroEconomico = Nothing
                Else
                    DetalleEmbarque.NumeroEconomico = sValor
                End If
            Case "Observacion"
                If DetalleEmbarque.Observacion = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                    If sValor = "NULL" Then
                        DetalleEmbarque.Observacion = Nothing
                    Else
                        DetalleEmbarque.Observacion = sValor
                    End If
                End If
            Case "Nota1"
                If DetalleEmbarque.Nota1 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                    If sValor = "NULL" Then
                        DetalleEmbarque.Nota1 = Nothing
                    Else
                        DetalleEmbarque.Nota1 = sValor
                    End If
                End If
            Case "Nota2"
                If DetalleEmbarque.Nota2 = Nothing Then
                    sValor = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)
                    If sValor = "NULL" Then
                        DetalleEmbarque.Nota2 = Nothing
                    Else
                        DetalleEmbarque.Nota2 = sValor
                    End If
                End If
        End Select
    End Sub
    Private Sub ConfiguracionDocumentoEmbarqueDetEmb()
        Dim ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim r As Integer = 0

        ' The shared Conexion is passed only when _ConConexion is True. Otherwise the lookup uses
        ' its own connection.
        If _ConConexion = True Then ConfiguracionDocumentoEmbarque.Conexion = Conexion
        ConfiguracionDocumentoEmbarque.IDBodega = DetalleEmbarque.IDBodega
        ConfiguracionDocumentoEmbarque.IDCompania = Me.Embarque.IDCompania
        ConfiguracionDocumentoEmbarque.IDTipoEmbarque = Me.Embarque.IDTipoEmbarque
        ConfiguracionDocumentoEmbarque.Entidad = "DetalleEmbarque"
        ds = ConfiguracionDocumentoEmbarque.SeleccionaBuscaGeneral()
        ' On a lookup error, the error is copied and no defaults are applied. The caller then
        ' skips to Salir without adding the detail. Zero rows is not an error.
        If ConfiguracionDocumentoEmbarque.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' r advances once per row, so dt.Rows(r) is the same row as dr. The one
                ' configuration object is overwritten for each row before ValorDefaultDetEmb reads
                ' it.
                For Each dr As DataRow In dt.Rows
                    ConfiguracionDocumentoEmbarque.Campo = dt.Rows(r).Item("Campo")
                    ConfiguracionDocumentoEmbarque.Visible = dt.Rows(r).Item("Visible")
                    ConfiguracionDocumentoEmbarque.Editable = dt.Rows(r).Item("Editable")
                    ConfiguracionDocumentoEmbarque.Modificable = dt.Rows(r).Item("Modificable")
                    ConfiguracionDocumentoEmbarque.ValorDefault = IIf(dt.Rows(r).IsNull("ValorDefault"), Nothing, dt.Rows(r).Item("ValorDefault"))
                    ' Rows whose ValorDefault is DB null are skipped, so they never clear a field.
                    ' The literal text "NULL" is the only way for configuration to blank a field,
                    ' or to zero FactorPeso and FactorVolumen.
                    If ConfiguracionDocumentoEmbarque.ValorDefault <> Nothing Then
                        Me.ValorDefaultDetEmb(ConfiguracionDocumentoEmbarque)
                    End If
                    r = CInt(r + 1)
                Next
            End If
        Else
            Me._Err = ConfiguracionDocumentoEmbarque.Err
            Me._ErrorStr = ConfiguracionDocumentoEmbarque.ErrorStr
        End If
        'Destruye objeto

        ConfiguracionDocumentoEmbarque = Nothing


        ' ds and dt stay Nothing if the lookup failed before assigning them, so both are checked
        ' before Dispose.
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If


    End Sub

    Private Sub RevisaValoresDetEmb()
        ' These fallbacks apply only to fields still empty after the configured defaults.
        If DetalleEmbarque.IDEstadoEmbarque = Nothing Then DetalleEmbarque.IDEstadoEmbarque = EstadoEmbarque.Creado

        If DetalleEmbarque.IDTipoAgrupacion = Nothing Then DetalleEmbarque.IDTipoAgrupacion = TipoAgrupacion.Consolidado

        If DetalleEmbarque.IDTipoSecuenciaCarga = Nothing Then DetalleEmbarque.IDTipoSecuenciaCarga = TipoSecuenciaCarga.PorDestino

        If DetalleEmbarque.IDEstadoSurtido = Nothing Then DetalleEmbarque.IDEstadoSurtido = EstadoSurtido.PorSurtir

        If DetalleEmbarque.IDEstadoCarga = Nothing Then DetalleEmbarque.IDEstadoCarga = EstadoCarga.PorCargar

        If DetalleEmbarque.IDEstadoPresurtido = Nothing Then DetalleEmbarque.IDEstadoPresurtido = EstadoPresurtido.PorPresurtir

        If DetalleEmbarque.IDEstadoEmpaque = Nothing Then DetalleEmbarque.IDEstadoEmpaque = EstadoEmpaque.SinEmpacar

        If DetalleEmbarque.CargaPiso = Nothing Then DetalleEmbarque.CargaPiso = "SI"
        If DetalleEmbarque.CargaCamion = Nothing Then DetalleEmbarque.CargaCamion = "NO"



    End Sub

    Private Sub _CreaDetalleEmbarque()
        'Antes de comenzar la transacción
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' Configured defaults must run before RevisaValoresDetEmb. For CargaPiso, CargaCamion,
        ' Observacion, Nota1 and Nota2, a configured default is applied only while the field is
        ' still empty. Filling the fixed fallbacks first would make CargaPiso "SI" and CargaCamion
        ' "NO", and the configured values for those two would then be skipped.
        Call ConfiguracionDocumentoEmbarqueDetEmb() 'Campos requeridos
        If _Err Then GoTo Salir
        Call RevisaValoresDetEmb()                  'Pone valores default

        '	Regresa metodo completo 
        Call _AgregaDetalleEmbarque()


Salir:
        '?Ya se ha terminado el batch
        If FinTransaccion = "SI" Then

            ' Haciendo el proceso de Commit de la Transaccion 
            Call _Procesa()

            '	Usada en los metodos creacion de trabajo Intermedios 
        Else
            If _Err = True Then
                Call _Rollback()
            End If
        End If

        Exit Sub

    End Sub

    '	Este metodo se debe ejecutar solamente si el metodo sera una transaccion de paso intermedio o TI
    '	Se debe checar a que estado llega la variable de _
    '	Caso 1:_
    '	Esta en la transaccion pero no es el ultimo elemento del batch la transaccion., 
    '	Caso 2:_
    '	Esta en la transaccion pero no es el ultimo elemento del batch la transaccion., 
    Private Sub _CreaDetalleEmbarque(ByVal bTransaccionIntermedia As Boolean)
        'Antes de comenzar la transacción 
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' When FinTransaccion is "SI", no detail is created and only _Procesa runs.
        ' bTransaccionIntermedia only selects this overload.
        If FinTransaccion = "NO" Then 'Ejecuta el metodo solo si es parte de una transaccion intermedia

            Call ConfiguracionDocumentoEmbarqueDetEmb() 'Campos requeridos
            If _Err Then GoTo Salir
            Call RevisaValoresDetEmb()                  'Pone valores default

            '	Regresa metodo completo 
            Call _AgregaDetalleEmbarque()
        End If


Salir:
        '?Ya se ha terminado el batch
        If FinTransaccion = "SI" Then

            ' Haciendo el proceso de Commit de la Transaccion 
            Call _Procesa()

            '	Usada en los metodos creacion de trabajo Intermedios 
        Else
            If _Err = True Then
                Call _Rollback()
            End If
        End If

        Exit Sub

    End Sub

    Private Sub _AsignaEmbarqueAlDocumentoSalida(ByVal sAsignaExistencias As String)
        ' This local DetalleSalida hides the field of the same name. The field (Me.DetalleSalida)
        ' supplies the document, shipment and detail IDs, and the local object is reused for every
        ' row.
        Dim DetalleSalida As New DetalleSalida_Class
        Dim ds As DataSet
        Dim dt As DataTable
        Dim r As Integer = 0

        'Parametros para busqueda y filtros
        Dim l_iIDDetalleSalida As Integer
        Dim l_iIDSubdetalleSalida As Integer
        Dim l_dQtyTotalEmbarcar As Double

        '	Actualiza el LE 
        DetalleSalida.Comando = TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = Me.DetalleSalida.IDDocumentoSalida
        DetalleSalida.IDCompania = Me.DetalleSalida.IDCompania

        ' With "SI", only lines from the PorEmbarcar query are read, and their Cantidad column is
        ' used. Otherwise every line of the document is read and CantidadRequerida is used.
        If sAsignaExistencias = "SI" Then
            ds = DetalleSalida.Selecciona(DetalleSalida_Class.TipoConsulta.PorEmbarcar)
        Else
            ds = DetalleSalida.Selecciona()
        End If


        If DetalleSalida.Err = False Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    ' A DBNull ID in the row throws on conversion to Integer.
                    l_iIDDetalleSalida = dt.Rows(r).Item("IDDetalleSalida")
                    l_iIDSubdetalleSalida = dt.Rows(r).Item("IDSubdetalleSalida")

                    If sAsignaExistencias = "SI" Then
                        l_dQtyTotalEmbarcar = CDbl(dt.Rows(r).Item("Cantidad"))
                    Else
                        l_dQtyTotalEmbarcar = CDbl(dt.Rows(r).Item("CantidadRequerida"))
                    End If

                    ' Lines whose quantity is 0 or negative are skipped. If every line is skipped,
                    ' nothing is modified and _Err keeps its previous value.
                    If l_dQtyTotalEmbarcar > 0 Then
                        DetalleSalida.IDDetalleSalida = l_iIDDetalleSalida
                        DetalleSalida.IDSubDetalleSalida = l_iIDSubdetalleSalida
                        DetalleSalida.IDEmbarque = Me.DetalleSalida.IDEmbarque
                        DetalleSalida.IDDetalleEmbarque = Me.DetalleSalida.IDDetalleEmbarque
                        ' Each success resets _Err. The first failure stops the loop, and lines
                        ' already modified stay changed inside the open transaction until a
                        ' rollback.
                        DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.AsignaEmbarque)
                        If DetalleSalida.Err = False Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else
                            Me._Err = DetalleSalida.Err
                            Me._ErrorStr = DetalleSalida.ErrorStr
                            GoTo Salir
                        End If
                    End If
                    r = CInt(r + 1)
                Next
            Else
                ' An empty result counts as an error. This is different from positive-quantity
                ' filtering, which fails silently.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad DetalleSalida para el IDDocumentoSalida " & Me.DetalleSalida.IDDocumentoSalida
                Me._ErrorStr &= ". No existen registros o no se les ha asignado existencias. "
            End If
        Else
            Me._Err = DetalleSalida.Err
            Me._ErrorStr = DetalleSalida.ErrorStr
        End If

Salir:

        'Destruye objeto
        DetalleSalida = Nothing
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Sub

    Private Sub _AsignaEmbarqueAlDocumentoSalidaUnPaso()
        Dim DetalleSalida As New DetalleSalida_Class

        '	Actualiza el LE 
        DetalleSalida.Comando = TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = Me.DetalleSalida.IDDocumentoSalida
        DetalleSalida.IDEmbarque = Me.DetalleSalida.IDEmbarque
        DetalleSalida.IDDetalleEmbarque = Me.DetalleSalida.IDDetalleEmbarque
        ' One Modifica covers the whole document, with no per-line quantity check and no
        ' empty-document error.
        DetalleSalida.Modifica(DetalleSalida_Class.TipoModificacion.AsignaEmbarqueTodoElDocumento)
        If DetalleSalida.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            Me._Err = DetalleSalida.Err
            Me._ErrorStr = DetalleSalida.ErrorStr
            GoTo Salir
        End If


Salir:
        'Destruye objeto
        DetalleSalida = Nothing

    End Sub

    Private Sub _AsignaEmbarque(ByVal sAsignaExistencias As String)
        'Antes de comenzar la transacción
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")

        ' This overload always assigns, whatever FinTransaccion holds, unlike the two-argument
        ' overload.
        Call _AsignaEmbarqueAlDocumentoSalida(sAsignaExistencias)
        '	Regresa metodo completo 



Salir:
        '?Ya se ha terminado el batch
        If FinTransaccion = "SI" Then

            ' Haciendo el proceso de Commit de la Transaccion 
            Call _Procesa()

            '	Usada en los metodos creacion de trabajo Intermedios 
        Else
            If _Err = True Then Call _Rollback()
        End If

        Exit Sub

    End Sub


    '	Este metodo se debe ejecutar solamente si el metodo sera una transaccion de paso intermedio o TI
    '	Se debe checar a que estado llega la variable de _
    '	Caso 1:_
    '	Esta en la transaccion pero no es el ultimo elemento del batch la transaccion., 
    '	Caso 2:_
    '	Esta en la transaccion pero no es el ultimo elemento del batch la transaccion., 
    Private Sub _AsignaEmbarque(ByVal sConAsignaExistencias As String, ByVal bTransaccionIntermedia As Boolean)
        'Antes de comenzar la transacción
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")


        ' When FinTransaccion is "SI", nothing is assigned and only _Procesa runs.
        If FinTransaccion = "NO" Then 'Ejecuta el metodo solo si es parte de una transaccion intermedia
            '	Pueden no haber mas TI en el Batch o hay que forzar antes de que continue la continuacion 
            Call _AsignaEmbarqueAlDocumentoSalida(sConAsignaExistencias)

        End If

        '?Ya se ha terminado el batch
        If FinTransaccion = "SI" Then

            ' Haciendo el proceso de Commit de la Transaccion 
            Call _Procesa()

            '	Usada en los metodos creacion de trabajo Intermedios 
        Else
            If _Err = True Then Call _Rollback()
        End If

        '	Regresa al proceso 
        Exit Sub

    End Sub

    Private Sub _AsignaEmbarqueUnPaso()
        'Antes de comenzar la transacción
        If InicioTransaccion = "SI" Then TransaccionDB = TipoTransaccionDB("strConnSQL")


        ' The whole-document assignment runs only on intermediate steps. On the final step only
        ' _Procesa runs.
        If FinTransaccion = "NO" Then 'Ejecuta el metodo solo si es parte de una transaccion intermedia
            '	Pueden no haber mas TI en el Batch o hay que forzar antes de que continue la continuacion 
            Call _AsignaEmbarqueAlDocumentoSalidaUnPaso()

        End If

        '?Ya se ha terminado el batch
        If FinTransaccion = "SI" Then

            ' Haciendo el proceso de Commit de la Transaccion 
            Call _Procesa()

            '	Usada en los metodos creacion de trabajo Intermedios 
        Else
            If _Err = True Then Call _Rollback()
        End If

        '	Regresa al proceso 
        Exit Sub

    End Sub

    Private Sub CambioUnidadTransporteLE(ByVal _UnidadTransporte As UnidadTransporte_Class)
        'Este caso se presenta cuando se requiere cambiar el estado de una unidad seleccionada a LE

        'Pasar los valores al _UnidadTransporte. El IDAnden se obtiene del detalle del embarque
        _UnidadTransporte.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            ' The new unit is claimed first, so a unit already taken fails before the previous
            ' unit is released. If a later step fails, the new unit stays in LE until the
            ' transaction is rolled back.
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    'Libera unidad anterior
                    _UnidadTransporte.IDUnidadTransporte = _IDUnidadTransporte
                    _UnidadTransporte.SeleccionaProceso()
                    If _UnidadTransporte.Err = False Then
                        _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                        _UnidadTransporte.Modifica()
                        If _UnidadTransporte.Err = False Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else 'Hubo error en cambio de estado de la unidad en el _UnidadTransporte Anterior
                            Me._Err = _UnidadTransporte.Err
                            Me._ErrorStr = _UnidadTransporte.ErrorStr
                        End If
                    Else 'Hubo error al seleccionar la unidad anterior
                        Me._Err = _UnidadTransporte.Err
                        Me._ErrorStr = _UnidadTransporte.ErrorStr
                    End If
                Else 'Hubo error en cambio de estado de la unidad en el _UnidadTransporte Actual
                    Me._Err = _UnidadTransporte.Err
                    Me._ErrorStr = _UnidadTransporte.ErrorStr
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "La unidad de transporte " & DetalleEmbarque.IDUnidadTransporte & " ya se encuentra asignada por otro usuario"
            End If
        Else
            Me._Err = _UnidadTransporte.Err
            Me._ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    Private Sub UnidadTransporteDesasignadaLE(ByVal _UnidadTransporte As UnidadTransporte_Class)
        _UnidadTransporte.IDUnidadTransporte = _IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            ' A previous unit in any state other than LE is left unchanged, with no error and _Err
            ' untouched.
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else 'Hubo error en cambio de estado de la unidad en el _UnidadTransporte
                    Me._Err = _UnidadTransporte.Err
                    Me._ErrorStr = _UnidadTransporte.ErrorStr
                End If
            End If
        Else 'Hubo error al seleccionar la unidad
            Me._Err = _UnidadTransporte.Err
            Me._ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    Private Sub UnidadTransporteAsignadaLE(ByVal _UnidadTransporte As UnidadTransporte_Class)
        'Este caso se presenta cuando se requiere un estado Libre de la Unidad de transporte
        'y se encuentra en LE_Inventario
        'Pasar los valores al _UnidadTransporte.

        _UnidadTransporte.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        _UnidadTransporte.SeleccionaProceso()
        If _UnidadTransporte.Err = False Then
            If _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.SinAsignar Then
                _UnidadTransporte.IDEstadoUnidadTransporte = EstadoUnidadTransporte.Asignado
                _UnidadTransporte.Modifica()
                If _UnidadTransporte.Err = False Then
                    _Err = False
                    _ErrorStr = Nothing
                Else 'Hubo error en cambio de estado de la unidad en el _UnidadTransporte
                    Me._Err = _UnidadTransporte.Err
                    Me._ErrorStr = _UnidadTransporte.ErrorStr
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "La unidad de transporte " & DetalleEmbarque.IDUnidadTransporte _
                                        & " ya se encuentra asignada por otro usuario"
            End If
        Else 'Hubo error en la selección de la unidad en el _UnidadTransporte
            Me._Err = _UnidadTransporte.Err
            Me._ErrorStr = _UnidadTransporte.ErrorStr
        End If
    End Sub

    Private Sub UnidadTransporteLE()
        '	Inicio de variables de UnidadTransporte 
        Dim _UnidadTransporte As New UnidadTransporte_Class
        '	Actualiza el LE 
        _UnidadTransporte.Comando = TransaccionDB.cmd

        ' _IDUnidadTransporte is an Integer, so comparing it to Nothing means comparing it to 0,
        ' and 0 means no unit. The branches compare the new unit (DetalleEmbarque) with the
        ' previous one. None and none does nothing. New only claims the new unit. Previous only
        ' releases the old unit. Both set and different swaps them. Example: previous 5 and new 7
        ' puts 7 in LE and returns 5 to Libre.
        If DetalleEmbarque.IDUnidadTransporte = Nothing And _IDUnidadTransporte = Nothing Then

            '	No hace nada 
            _Err = False
            _ErrorStr = Nothing

            '	INICIO: La UnidadTransporte se asigna desde el punto de vista del usuario 
        ElseIf DetalleEmbarque.IDUnidadTransporte <> Nothing And _IDUnidadTransporte = Nothing Then
            Call UnidadTransporteAsignadaLE(_UnidadTransporte)

            '	FIN: La UnidadTransporte se asigna desde el punto de vista del usuario 
            '	Inicio: No existe la UnidadTransporte en la transaccion actual, por lo tanto se libera 
        ElseIf DetalleEmbarque.IDUnidadTransporte = Nothing And _IDUnidadTransporte <> Nothing Then
            Call UnidadTransporteDesasignadaLE(_UnidadTransporte)

            '	Fin: No existe la UnidadTransporte en la transaccion actual, por lo tanto se libera 
            '	Inicio: Existe la UnidadTransporte y se modifica a otra UnidadTransporte (no de estado) 
        ElseIf DetalleEmbarque.IDUnidadTransporte <> Nothing And _IDUnidadTransporte <> Nothing Then
            '	Se modifica la UnidadTransporte anterior y la UnidadTransporte actual 
            If DetalleEmbarque.IDUnidadTransporte = _IDUnidadTransporte Then
                _Err = False
                _ErrorStr = Nothing
                '	Se cambia a diferente UnidadTransporte 
            Else
                '	Hace el cambio en el LE 
                Call CambioUnidadTransporteLE(_UnidadTransporte)
            End If

            '	Fin: Existe la UnidadTransporte y se modifica a otra UnidadTransporte (no de estado) 
        End If

        '	Destruye objeto 
        _UnidadTransporte = Nothing

    End Sub

    Private Sub CambioAndenLE(ByVal _Anden As Anden_Class)
        _Anden.IDBodega = DetalleEmbarque.IDBodega
        _Anden.IDAnden = DetalleEmbarque.IDAnden
        _Anden.SeleccionaProceso()
        If _Anden.Err = False Then
            ' The new dock must be Libre. It is occupied before the previous dock is freed, so a
            ' busy dock fails with nothing released.
            If _Anden.IDEstadoAnden = EstadoAnden.Libre Then
                _Anden.IDEstadoAnden = EstadoAnden.Ocupado
                _Anden.Modifica()
                If _Anden.Err = False Then
                    'Libera anden anterior
                    _Anden.IDBodega = DetalleEmbarque.IDBodega
                    _Anden.IDAnden = _IDAnden
                    _Anden.SeleccionaProceso()
                    If _Anden.Err = False Then
                        _Anden.IDEstadoAnden = EstadoAnden.Libre
                        _Anden.Modifica()
                        If _Anden.Err = False Then
                            _Err = False
                            _ErrorStr = Nothing
                        Else 'Hubo error en cambio de estado del andén anterior
                            Me._Err = _Anden.Err
                            Me._ErrorStr = _Anden.ErrorStr
                        End If
                    Else 'Hubo error al seleccionar el anden anterior
                        Me._Err = _Anden.Err
                        Me._ErrorStr = _Anden.ErrorStr
                    End If
                Else 'Hubo error en cambio de estado del andén actual 
                    Me._Err = _Anden.Err
                    Me._ErrorStr = _Anden.ErrorStr
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "El anden " & DetalleEmbarque.IDAnden & " ya se encuentra ocupado por otro usuario"
            End If
        Else
            Me._Err = _Anden.Err
            Me._ErrorStr = _Anden.ErrorStr
        End If

    End Sub

    Private Sub AndenOcupadoLE(ByVal _Anden As Anden_Class)
        _Anden.Comando = TransaccionDB.cmd
        _Anden.IDBodega = DetalleEmbarque.IDBodega
        _Anden.IDAnden = DetalleEmbarque.IDAnden
        _Anden.SeleccionaProceso()
        If Not _Anden.Err Then
            If _Anden.IDEstadoAnden = EstadoAnden.Libre Then
                _Anden.IDEstadoAnden = EstadoAnden.Ocupado
                _Anden.Modifica()
                If Not _Anden.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else 'Hubo error en cambio de estado del andén 
                    Me._Err = _Anden.Err
                    Me._ErrorStr = _Anden.ErrorStr
                End If
            Else
                Me._Err = True
                Me._ErrorStr = "El anden " & DetalleEmbarque.IDAnden & " ya se encuentra ocupado por otro usuario"
            End If
        Else
            Me._Err = _Anden.Err
            Me._ErrorStr = _Anden.ErrorStr
        End If
    End Sub

    Private Sub AndenLE()
        '	Inicio de variables de anden
        Dim _Anden As New Anden_Class
        '	Actualiza el LE 
        _Anden.Comando = TransaccionDB.cmd

        '	INICIO: La existencia del _ANDEN se asigna el punto de vista del usuario 
        If DetalleEmbarque.IDAnden <> Nothing And _IDAnden = Nothing Then
            Call AndenOcupadoLE(_Anden)

            '	FIN: La existencia del _ANDEN se asigna el punto de vista del usuario 
            '	Inicio: Existe el anden y se modifica a otro _ANDEN 
        ElseIf DetalleEmbarque.IDAnden <> Nothing And _IDAnden <> Nothing Then

            '	Se modifica el _ANDEN operativo anterior y el _ANDEN actual 
            If _IDAnden = DetalleEmbarque.IDAnden Then
                _Err = False
                _ErrorStr = Nothing
                '	Hace el cambio en el LE 
            Else
                Call CambioAndenLE(_Anden)
            End If
        End If

        '	Destruye objeto 
        _Anden = Nothing

    End Sub

    Private Sub _Liberacion()
        'Deshabilita las relaciones cuando se rompen y se elimina la asignacion de embarques

        Dim oLiberacionEmbarque As New LiberacionEmbarque_Class

        oLiberacionEmbarque.IDEmbarque = Me.DetalleEmbarque.IDEmbarque
        oLiberacionEmbarque.IDDetalleEmbarque = Me.DetalleEmbarque.IDDetalleEmbarque
        ' TransaccionDB is passed so that the release runs in the same transaction as the other
        ' steps.
        oLiberacionEmbarque.PreparaEmbarque(TransaccionDB)
        If oLiberacionEmbarque.Err = False Then

            _Err = False
            _ErrorStr = Nothing
        Else
            Me._Err = oLiberacionEmbarque.Err
            Me._ErrorStr = oLiberacionEmbarque.ErrorStr
        End If
        oLiberacionEmbarque = Nothing
    End Sub

#End Region

End Class
