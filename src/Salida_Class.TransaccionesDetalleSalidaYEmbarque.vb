' Builds and saves DetalleSalida lines and Embarque records inside one shared database
' transaction, and runs existence assignment for a DocumentoSalida. Each _Crea... method follows
' the same sequence. It opens TransaccionDB when InicioTransaccion is "SI", loads per-field
' defaults from configuration rows, and fills the remaining empty fields. It then inserts through
' a helper object bound to TransaccionDB.cmd. Finally it either hands off to _Procesa when
' FinTransaccion is "SI", or rolls back on error and otherwise leaves the transaction open for the
' next call. Every step reports through the shared _Err and _ErrorStr fields, and later steps
' check _Err before doing work.
Option Strict Off
Option Explicit On
Partial Public Class Salida_Class
	Inherits ErrorGenerica_Class

#Region " Transacciones Detalle de Salidas "
    ''' <summary>
    ''' Copies the shared DetalleSalida into a new DetalleSalida_Class and inserts it. Whatever the
    ''' caller set, the line is always saved with no Embarque link and with every progress quantity
    ''' at 0; only CantidadRequerida is carried over.
    ''' </summary>
    Private Sub _AgregaDetalleSalida()
        Dim Detalle As New DetalleSalida_Class

        ' Binding to TransaccionDB.cmd puts the insert inside the open transaction, so
        ' TransaccionDB must already have been assigned by a _Crea... method.
        Detalle.Comando = TransaccionDB.cmd

        Detalle.IDDocumentoSalida = DetalleSalida.IDDocumentoSalida
        Detalle.IDDetalleSalida = DetalleSalida.IDDetalleSalida
        ' Detail receives its document and detail IDs before this call. The computed value is
        ' written back to the shared DetalleSalida as well as to Detalle, so the caller can read
        ' the new sub-detail number.
        DetalleSalida.IDSubDetalleSalida = _ValorSubdetalleSalida(Detalle)

        ' Stops before the insert when the sub-detail lookup reported an error on Detalle.
        If Detalle.Err Then
            Exit Sub
        End If

        Detalle.IDSubDetalleSalida = DetalleSalida.IDSubDetalleSalida
        Detalle.IDCompania = DetalleSalida.IDCompania
        Detalle.IDProducto = DetalleSalida.IDProducto
        Detalle.IDTipoContenedor = DetalleSalida.IDTipoContenedor
        Detalle.Lote = DetalleSalida.Lote
        Detalle.IDTipoLote = DetalleSalida.IDTipoLote
        Detalle.UnidadXCaja = DetalleSalida.UnidadXCaja
        Detalle.CajaXConjunto = DetalleSalida.CajaXConjunto
        Detalle.IDMotivoCancelacion = DetalleSalida.IDMotivoCancelacion
        Detalle.IDEstadoCalidad = DetalleSalida.IDEstadoCalidad
        Detalle.IDEstadoAsignacion = DetalleSalida.IDEstadoAsignacion
        Detalle.IDEstadoSurtido = DetalleSalida.IDEstadoSurtido
        Detalle.IDEstadoEmpaque = DetalleSalida.IDEstadoEmpaque
        Detalle.IDEstadoCarga = DetalleSalida.IDEstadoCarga
        Detalle.IDProcedencia = DetalleSalida.IDProcedencia
        Detalle.IDEmbarque = Nothing
        Detalle.IDDetalleEmbarque = 0
        Detalle.SecuenciaCarga = DetalleSalida.SecuenciaCarga
        Detalle.CantidadImportada = 0
        Detalle.CantidadRequerida = DetalleSalida.CantidadRequerida
        Detalle.CantidadAsignada = 0
        Detalle.CantidadXPresurtir = 0
        Detalle.CantidadPresurtida = 0
        Detalle.CantidadSurtida = 0
        Detalle.CantidadEmpacada = 0
        Detalle.CantidadCargada = 0
        Detalle.EtiquetaMaestra = DetalleSalida.EtiquetaMaestra
        Detalle.Observacion = DetalleSalida.Observacion
        Detalle.Nota1 = DetalleSalida.Nota1
        Detalle.Nota2 = DetalleSalida.Nota2

        ' The insert outcome replaces _Err and _ErrorStr entirely, so a success clears any earlier
        ' error text.
        Detalle.Agrega()

        If Not Detalle.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Detalle.Err
            _ErrorStr = Detalle.ErrorStr
        End If

        Detalle = Nothing
    End Sub

    ''' <summary>
    ''' Applies one configuration row's default to the matching DetalleSalida field, but only when
    ''' that field is still empty. The text "NULL" means empty (0 or Nothing). For example, Campo
    ''' "Lote" with ValorDefault "A1" sets Lote to "A1" when Lote is empty. If Lote already holds
    ''' "B2", nothing changes. A Campo matching no case is ignored.
    ''' </summary>
    Private Sub ValorDefaultDetSal(ByVal _ConfiguracionDocumentoSalida As ConfiguracionDocumentoSalida_Class)
        Dim _ValorDefault As String
        With _ConfiguracionDocumentoSalida
            Select Case .Campo
                Case "IDMotivoCancelacion"
                    ' With Option Strict Off, the integer is tested as a Boolean, so any nonzero
                    ' ID counts as already set and the default is skipped.
                    If DetalleSalida.IDMotivoCancelacion Then _
                    Exit Sub
                    ' Both IIf branches produce the configured value, so _ValorDefault simply
                    ' holds ValorDefault.
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.IDMotivoCancelacion = 0
                    Else
                        ' CInt raises an exception for non-numeric text, and this method does not
                        ' catch it.
                        DetalleSalida.IDMotivoCancelacion = CInt(_ValorDefault)
                    End If
                Case "IDTipoContenedor"
                    If DetalleSalida.IDTipoContenedor Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.IDTipoContenedor = 0
                    Else
                        DetalleSalida.IDTipoContenedor = CInt(_ValorDefault)
                    End If
                Case "IDTipoLote"
                    If DetalleSalida.IDTipoLote <> Nothing Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.IDTipoLote = Nothing
                    Else
                        DetalleSalida.IDTipoLote = _ValorDefault
                    End If
                Case "Lote"
                    If DetalleSalida.Lote <> Nothing Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.Lote = Nothing
                    Else
                        DetalleSalida.Lote = _ValorDefault
                    End If
                ' Rows for "Armado" are matched and deliberately do nothing.
                Case "Armado"
                Case "Observacion"
                    If DetalleSalida.Observacion <> Nothing Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.Observacion = Nothing
                    Else
                        DetalleSalida.Observacion = _ValorDefault
                    End If

                Case "Nota1"
                    If DetalleSalida.Nota1 <> Nothing Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.Nota1 = Nothing
                    Else
                        DetalleSalida.Nota1 = _ValorDefault
                    End If
                Case "Nota2"
                    If DetalleSalida.Nota2 <> Nothing Then _
                    Exit Sub
                    _ValorDefault = IIf(_ConfiguracionDocumentoSalida.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoSalida.ValorDefault)

                    If _ValorDefault = "NULL" Then
                        DetalleSalida.Nota2 = Nothing
                    Else
                        DetalleSalida.Nota2 = _ValorDefault
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Loads the configuration rows for entity "DetalleSalida", keyed by the detail's bodega and
    ''' compania and the document's IDTipoSalida. Each row with a non-empty default is pushed into
    ''' DetalleSalida through ValorDefaultDetSal. A single configuration object is reused for all
    ''' rows, and its fields are overwritten before each call so ValorDefaultDetSal sees the current
    ''' row.
    ''' </summary>
    Private Sub ConfiguracionDocumentoSalidaDetSal()
        Dim _ConfiguracionDocumentoSalida As New ConfiguracionDocumentoSalida_Class
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        Dim i As Integer = 0

        With _ConfiguracionDocumentoSalida
            .IDBodega = DetalleSalida.IDBodega
            .IDCompania = DetalleSalida.IDCompania
            .IDTipoSalida = DocumentoSalida.IDTipoSalida
            .Entidad = "DetalleSalida"
            _Ds = .SeleccionaBuscaGeneral
            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    ' Rows are read through the index i, which is incremented once per pass so it
                    ' always points at the row of the current iteration.
                    For Each _Renglon As DataRow In _Dt.Rows
                        .Campo = _Dt.Rows(i).Item("Campo")
                        .Visible = _Dt.Rows(i).Item("Visible")
                        .Editable = _Dt.Rows(i).Item("Editable")
                        .Modificable = _Dt.Rows(i).Item("Modificable")
                        ' A DBNull default becomes Nothing, so the test below skips rows that have
                        ' no default.
                        .ValorDefault = IIf(_Dt.Rows(i).IsNull("ValorDefault"), Nothing, _Dt.Rows(i).Item("ValorDefault"))
                        If .ValorDefault <> Nothing Then
                            ValorDefaultDetSal(_ConfiguracionDocumentoSalida)
                        End If
                        i += 1
                    Next
                End If
            Else
                ' A failed query sets _Err, which makes _CreaDetalleSalida skip the insert and
                ' roll back.
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        _ConfiguracionDocumentoSalida = Nothing
        ' _Dt stays unassigned when the query fails, so both disposals are guarded.
        If _Ds IsNot Nothing Then
            _Ds.Dispose()
        End If
        _Ds = Nothing
        If _Dt IsNot Nothing Then
            _Dt.Dispose()
        End If
        _Dt = Nothing
    End Sub
    ''' <summary>
    ''' Runs after the configuration defaults and fills any state ID still at 0 with 1, and
    ''' IDProcedencia with 2. The insert therefore never receives a zero state ID from
    ''' DetalleSalida.
    ''' </summary>
    Private Sub RevisaValoresDetSal()
        If DetalleSalida.IDEstadoAsignacion = Nothing Then
            DetalleSalida.IDEstadoAsignacion = 1
        End If

        If DetalleSalida.IDEstadoSurtido = Nothing Then
            DetalleSalida.IDEstadoSurtido = 1
        End If

        If DetalleSalida.IDEstadoEmpaque = Nothing Then
            DetalleSalida.IDEstadoEmpaque = 1
        End If

        If DetalleSalida.IDEstadoCarga = Nothing Then
            DetalleSalida.IDEstadoCarga = 1
        End If

        If DetalleSalida.IDProcedencia = Nothing Then
            DetalleSalida.IDProcedencia = 2
        End If
    End Sub

    ''' <summary>
    ''' The order matters: configuration defaults come first, then the state fallback, then the
    ''' insert. Swapping the first two would let the fixed fallbacks be applied before configured
    ''' values. Calls with InicioTransaccion "NO" and FinTransaccion "NO" can add several lines to
    ''' one transaction. When FinTransaccion is "SI", the ending is left to _Procesa whether or not
    ''' _Err is set.
    ''' </summary>
    Private Sub _CreaDetalleSalida()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        ConfiguracionDocumentoSalidaDetSal()  'Aqui cargo los valores default.
        If Not _Err Then
            RevisaValoresDetSal()
            _AgregaDetalleSalida()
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
    ''' Unlike the parameterless overload, the insert runs only when FinTransaccion is "NO". A call
    ''' with "SI" adds nothing and only closes the transaction through _Procesa. With any other
    ''' value it neither inserts nor commits.
    ''' </summary>
    Private Sub _CreaDetalleSalida(ByVal bTransaccionIntermedia As Boolean)
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then
            ConfiguracionDocumentoSalidaDetSal()  'Aqui cargo los valores default.
            If Not _Err Then
                RevisaValoresDetSal()
                _AgregaDetalleSalida()
            End If
        End If

        If FinTransaccion = "SI" Then
            _Procesa()
        Else
            If _Err Then
                _Rollback()
            End If
        End If
    End Sub
#End Region

#Region " Existencias "
    ''' <summary>
    ''' Gives TransaccionDB to AsignaDocumentoCompleto so the assignment for the whole
    ''' DocumentoSalida joins the current transaction. The helper's error state is then copied into
    ''' _Err and _ErrorStr.
    ''' </summary>
    Private Sub _AsignaExistenciasCompleto()
        Dim Existencia As New AsignaExistencia_Class

        Existencia.IDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
        Existencia.AsignaDocumentoCompleto(TransaccionDB)

        If Not Existencia.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Existencia.Err
            _ErrorStr = Existencia.ErrorStr
        End If

        Existencia = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same open/work/close pattern as the bTransaccionIntermedia overloads: the
    ''' assignment runs only when FinTransaccion is "NO", and "SI" only closes the transaction
    ''' through _Procesa.
    ''' </summary>
    Private Sub _AsignaExistenciasDocumentoSalidaCompleto()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then
            _AsignaExistenciasCompleto()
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
    ''' Unlike _AsignaExistenciasCompleto, no transaction object is passed here, because
    ''' AsignaDocumento is called without arguments.
    ''' </summary>
    Private Sub _AsignaExistenciasDocumentoSalida()
        Dim Existencia As New AsignaExistencia_Class

        Existencia.IDDocumentoSalida = DocumentoSalida.IDDocumentoSalida
        Existencia.AsignaDocumento()

        If Not Existencia.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = Existencia.Err
            _ErrorStr = Existencia.ErrorStr
        End If

        Existencia = Nothing
    End Sub
#End Region

#Region " Transacciones de Embarque "
    ''' <summary>
    ''' Draws a new IDEmbarque from the sequence scoped by Embarque's bodega and compania, then
    ''' inserts the record inside the transaction. It returns the new ID only on success. On any
    ''' failure the return value is never assigned, so the String result is Nothing.
    ''' </summary>
    Private Function _AgregaEmbarque() As String
        Dim _Secuencia As New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaEmbarque)
        Dim _Embarque As New Embarque_Class

        _Secuencia.IDBodega = Embarque.IDBodega
        _Secuencia.IDCompania = Embarque.IDCompania
        ' The sequence is generated before the command is bound, and _Secuencia is not handed
        ' TransaccionDB here.
        _Embarque.IDEmbarque = _Secuencia.GeneraSecuencia()

        If Not _Secuencia.Err Then
            _Embarque.Comando = TransaccionDB.cmd

            _Embarque.IDBodega = Embarque.IDBodega
            _Embarque.IDCompania = Embarque.IDCompania
            _Embarque.IDTipoEmbarque = Embarque.IDTipoEmbarque
            _Embarque.FechaSurtido = Embarque.FechaSurtido
            _Embarque.FechaEntrega = Embarque.FechaEntrega
            _Embarque.Observacion = Embarque.Observacion
            _Embarque.Nota1 = Embarque.Nota1
            _Embarque.Nota2 = Embarque.Nota2

            _Embarque.Agrega()

            If Not _Embarque.Err Then
                _Err = False
                _ErrorStr = Nothing
                _AgregaEmbarque = _Embarque.IDEmbarque
            Else
                _Err = _Embarque.Err
                _ErrorStr = _Embarque.ErrorStr
            End If
        Else
            _Err = _Secuencia.Err
            _ErrorStr = _Secuencia.ErrorStr
        End If

        _Embarque = Nothing
        _Secuencia = Nothing
    End Function

    ''' <summary>
    ''' Applies one configuration row's default to the matching Embarque field, but only when that
    ''' field is still empty. For the dates, "NULL" sets the zero Date value, and other text is
    ''' turned into a date by ValorDefaultFecha. For example, a FechaSurtido that is still at the
    ''' zero date receives ValorDefaultFecha of the configured text.
    ''' </summary>
    Private Sub ValorDefaultEmb(ByVal _ConfiguracionDocumentoEmbarque As ConfiguracionDocumentoEmbarque_Class)
        Dim _ValorDefaultStr As String
        Dim _ValorDefaultDate As Date = Nothing
        With _ConfiguracionDocumentoEmbarque
            Select Case .Campo
                Case "FechaSurtido"
                    ' For a Date, Nothing is the zero date, so any real date already set is kept.
                    If Embarque.FechaSurtido <> Nothing Then _
                    Exit Sub
                    _ValorDefaultStr = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)

                    If _ValorDefaultStr = "NULL" Then
                        Embarque.FechaSurtido = _ValorDefaultDate
                    ElseIf _ValorDefaultStr <> Nothing Then
                        Embarque.FechaSurtido = ValorDefaultFecha(_ValorDefaultStr)
                    End If
                Case "FechaEntrega"
                    If Embarque.FechaEntrega <> Nothing Then _
                    Exit Sub
                    _ValorDefaultStr = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)

                    If _ValorDefaultStr = "NULL" Then
                        Embarque.FechaEntrega = _ValorDefaultDate
                    ElseIf _ValorDefaultStr <> Nothing Then
                        Embarque.FechaEntrega = ValorDefaultFecha(_ValorDefaultStr)
                    End If
                Case "Observacion"
                    If Embarque.Observacion <> Nothing Then _
                    Exit Sub
                    _ValorDefaultStr = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)

                    If _ValorDefaultStr = "NULL" Then
                        Embarque.Observacion = Nothing
                    Else
                        Embarque.Observacion = _ValorDefaultStr
                    End If
                Case "Nota1"
                    If Embarque.Nota1 <> Nothing Then _
                    Exit Sub
                    _ValorDefaultStr = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)

                    If _ValorDefaultStr = "NULL" Then
                        Embarque.Nota1 = Nothing
                    Else
                        Embarque.Nota1 = _ValorDefaultStr
                    End If
                Case "Nota2"
                    If Embarque.Nota2 <> Nothing Then _
                    Exit Sub
                    _ValorDefaultStr = IIf(_ConfiguracionDocumentoEmbarque.ValorDefault = Nothing, Nothing, _ConfiguracionDocumentoEmbarque.ValorDefault)

                    If _ValorDefaultStr = "NULL" Then
                        Embarque.Nota2 = Nothing
                    Else
                        Embarque.Nota2 = _ValorDefaultStr
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Mirrors ConfiguracionDocumentoSalidaDetSal for entity "Embarque", keyed by bodega, compania
    ''' and IDTipoEmbarque, with ValorDefaultEmb as the per-row step.
    ''' </summary>
    Private Sub ConfiguracionDocumentoEmbarqueEmb()
        Dim _ConfiguracionDocumentoEmbarque As New ConfiguracionDocumentoEmbarque_Class
        Dim _Ds As DataSet
        Dim _Dt As DataTable
        Dim i As Integer = 0

        With _ConfiguracionDocumentoEmbarque
            ' The existing Conexion is handed over only when _ConConexion is set; otherwise the
            ' configuration object keeps its own connection setting.
            If _ConConexion Then
                .Conexion = Conexion
            End If

            .IDBodega = Embarque.IDBodega
            .IDCompania = Embarque.IDCompania
            .IDTipoEmbarque = Embarque.IDTipoEmbarque
            .Entidad = "Embarque"
            _Ds = .SeleccionaBuscaGeneral
            If Not .Err Then
                _Dt = _Ds.Tables(0)
                If _Dt.Rows.Count > 0 Then
                    ' As in the detail version, the index i advances once per pass and stays
                    ' aligned with the For Each row.
                    For Each _Renglon As DataRow In _Dt.Rows
                        .Campo = _Dt.Rows(i).Item("Campo")
                        .Visible = _Dt.Rows(i).Item("Visible")
                        .Editable = _Dt.Rows(i).Item("Editable")
                        .Modificable = _Dt.Rows(i).Item("Modificable")
                        .ValorDefault = IIf(_Dt.Rows(i).IsNull("ValorDefault"), Nothing, _Dt.Rows(i).Item("ValorDefault"))
                        If .ValorDefault <> Nothing Then
                            ValorDefaultEmb(_ConfiguracionDocumentoEmbarque)
                        End If
                        i += 1
                    Next
                End If
            Else
                _Err = .Err
                _ErrorStr = .ErrorStr
            End If
        End With

        _ConfiguracionDocumentoEmbarque = Nothing
        If _Ds IsNot Nothing Then
            _Ds.Dispose()
        End If
        _Ds = Nothing
        If _Dt IsNot Nothing Then
            _Dt.Dispose()
        End If
        _Dt = Nothing
    End Sub
    ''' <summary>
    ''' The order is configuration defaults, then date fallbacks, then the insert. Any FechaSurtido
    ''' or FechaEntrega still at the zero date gets the current moment passed twice through
    ''' ConvierteFecha, so the saved record always carries both dates.
    ''' </summary>
    Private Sub _CreaEmbarque()
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        ConfiguracionDocumentoEmbarqueEmb()  'Aqui cargo los valores default.

        If Not _Err Then
            If Embarque.FechaSurtido = Nothing Then
                Embarque.FechaSurtido = ConvierteFecha(ConvierteFecha(Now))
            End If
            If Embarque.FechaEntrega = Nothing Then
                Embarque.FechaEntrega = ConvierteFecha(ConvierteFecha(Now))
            End If
            ' The result is written back to the shared Embarque so later calls can read the new
            ' ID. On failure, the Nothing return clears IDEmbarque, and _Err holds the cause.
            Embarque.IDEmbarque = _AgregaEmbarque()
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
    ''' Same gating as the other bTransaccionIntermedia overload: the shipment is created only when
    ''' FinTransaccion is "NO", and a call with "SI" only closes the transaction through _Procesa.
    ''' </summary>
    Private Sub _CreaEmbarque(ByVal bTransaccionIntermedia As Boolean)
        If InicioTransaccion = "SI" Then
            TransaccionDB = TipoTransaccionDB("strConnSQL")
        End If

        If FinTransaccion = "NO" Then
            ConfiguracionDocumentoEmbarqueEmb()  'Aqui cargo los valores default.
            If Not _Err Then
                If Embarque.FechaSurtido = Nothing Then
                    Embarque.FechaSurtido = ConvierteFecha(ConvierteFecha(Now))
                End If
                If Embarque.FechaEntrega = Nothing Then
                    Embarque.FechaEntrega = ConvierteFecha(ConvierteFecha(Now))
                End If
                Embarque.IDEmbarque = _AgregaEmbarque()
            End If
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
    ''' Copies the shared DetalleEmbarque into a new DetalleEmbarque_Class bound to the transaction
    ''' and inserts it. IDTipoAgrupacion is always saved as 1 and IDUbicacion as 0, whatever the
    ''' caller set, and the insert result becomes _Err and _ErrorStr.
    ''' </summary>
    Private Sub _AgregaDetalleEmbarque()
        Dim _DetalleEmbarque As New DetalleEmbarque_Class

        ' Without TransaccionDB assigned beforehand, reading .cmd here fails, so a _Crea... method
        ' or equivalent must have opened the transaction first.
        _DetalleEmbarque.Comando = TransaccionDB.cmd

        _DetalleEmbarque.IDEmbarque = DetalleEmbarque.IDEmbarque
        _DetalleEmbarque.IDDetalleEmbarque = DetalleEmbarque.IDDetalleEmbarque
        _DetalleEmbarque.IDEstadoEmbarque = DetalleEmbarque.IDEstadoEmbarque
        _DetalleEmbarque.IDTipoAgrupacion = 1
        _DetalleEmbarque.IDTipoTransporte = DetalleEmbarque.IDTipoTransporte
        _DetalleEmbarque.IDUnidadTransporte = DetalleEmbarque.IDUnidadTransporte
        _DetalleEmbarque.IDRecepcionTransporte = DetalleEmbarque.IDRecepcionTransporte
        _DetalleEmbarque.IDBodega = DetalleEmbarque.IDBodega
        _DetalleEmbarque.IDAnden = DetalleEmbarque.IDAnden
        _DetalleEmbarque.IDTipoSecuenciaCarga = DetalleEmbarque.IDTipoSecuenciaCarga
        _DetalleEmbarque.IDUbicacion = 0
        _DetalleEmbarque.IDEstadoSurtido = DetalleEmbarque.IDEstadoSurtido
        _DetalleEmbarque.IDEstadoCarga = DetalleEmbarque.IDEstadoCarga
        _DetalleEmbarque.IDEstadoPresurtido = DetalleEmbarque.IDEstadoPresurtido
        _DetalleEmbarque.IDEstadoEmpaque = DetalleEmbarque.IDEstadoEmpaque
        _DetalleEmbarque.Placas = DetalleEmbarque.Placas
        _DetalleEmbarque.NumeroEconomico = DetalleEmbarque.NumeroEconomico
        _DetalleEmbarque.Peso = DetalleEmbarque.Peso
        _DetalleEmbarque.Volumen = DetalleEmbarque.Volumen
        _DetalleEmbarque.CargaPiso = DetalleEmbarque.CargaPiso
        _DetalleEmbarque.CargaCamion = DetalleEmbarque.CargaCamion
        _DetalleEmbarque.AplicaSurtidoConsolidado = DetalleEmbarque.AplicaSurtidoConsolidado
        _DetalleEmbarque.CierraEmbarqueAutomatico = DetalleEmbarque.CierraEmbarqueAutomatico
        _DetalleEmbarque.FactorPeso = DetalleEmbarque.FactorPeso
        _DetalleEmbarque.FactorVolumen = DetalleEmbarque.FactorVolumen
        _DetalleEmbarque.MultipleAnden = DetalleEmbarque.MultipleAnden
        _DetalleEmbarque.Observacion = DetalleEmbarque.Observacion
        _DetalleEmbarque.Nota1 = DetalleEmbarque.Nota1
        _DetalleEmbarque.Nota2 = DetalleEmbarque.Nota2

        _DetalleEmbarque.Agrega()
        If Not _DetalleEmbarque.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DetalleEmbarque.Err
            _ErrorStr = _DetalleEmbarque.ErrorStr
        End If

        _DetalleEmbarque = Nothing

    End Sub
#End Region

End Class
