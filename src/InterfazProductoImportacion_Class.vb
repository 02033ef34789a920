''' <summary>
''' Imports pending product rows from an interface staging table into the product catalog, and then
''' stamps each staging row with a result state. Each row's afectación letter chooses the action:
''' add, delete or modify. CatalogoProducto drives a run in this order: it quarantines old rows,
''' re-queues rows that failed before, makes sure each catalog has a generic row keyed -1, and then
''' walks the pending rows up to a configured maximum. Each row passes existence checks and
''' classification mapping before it is copied into a Producto_Class; unknown classification codes
''' are resolved through the *Importacion link tables or created anew. New products can also receive
''' storage, picking and receiving settings taken from the interface configuration, and added or
''' modified products get their conversion codes rebuilt. The steps report through the inherited
''' _Err and _ErrorStr fields, and most later steps run only while _Err is False, so the order of
''' calls decides what runs.
''' </summary>
Public Class InterfazProductoImportacion_Class
    Inherits InterfazComun_Class

    Private Enum ClaseTipoProducto As Integer
        Secos = 1
    End Enum
    ''' <summary>
    ''' Selector passed as _TipoClasificacion to the classification helpers below. Each value picks
    ''' both the catalog object (TipoProducto_Class or an EntidadABC_Class entity) and the matching
    ''' *Importacion link entity. TipoProducto is the one case that also carries a class ID and uses
    ''' the overloads that take True. Those helpers leave their object unset for any value outside
    ''' these five, so callers must pass one of them.
    ''' </summary>
    Private Enum TipoClasificacion As Integer
        TipoProducto = 0
        DivisionProducto = 1
        GrupoProducto = 2
        FamiliaProducto = 3
        LineaVenta = 4
    End Enum
    ''' <summary>
    ''' Cubing unit codes. Caja is the default that _ValidaAgregaProducto gives a new product whose
    ''' row arrives without IDUnidadCubicacion; modifications keep the stored unit instead.
    ''' </summary>
    Private Enum UnidadCubicacion As Integer
        Caja = 1
        Pieza = 2
    End Enum
    ''' <summary>
    ''' Stamps the staging row with the outcome of its processing, judged from the shared _Err left
    ''' by the steps before it. _ValidaProductoImportacion calls this after its validation chain
    ''' whether the chain finished or stopped early. A row therefore leaves the pending state 1
    ''' unless this update itself fails.
    ''' </summary>
    Private Sub _MarcaProductoImportacion(ByVal _IDCompania As Long, _
    ByVal _IDProducto As String, ByVal _IDTipoAfectacion As String, _
    ByVal _FechaHoraCondicion As Date)
        Dim _DBProductoImportacion As New ProductoImportacion_Class
        _DBProductoImportacion.IDCompania = _IDCompania
        _DBProductoImportacion.IDProducto = _IDProducto
        ' The stored FechaHora is the run's shared _FechaHora field, while the _FechaHoraCondicion
        ' parameter is used only to build the window that locates the row.
        _DBProductoImportacion.FechaHora = _FechaHora
        ' Condition state 1 limits the update to rows still pending, the same state
        ' _DatosProductoImportacion selects.
        _DBProductoImportacion.IDEstadoInterfazCondicion = 1
        ' The window runs from the row's own timestamp to the value AgregaHoraAFecha returns for
        ' (0,0,1). Together with company, product and the pending condition, this narrows the
        ' CondicionCiaProdEdoIntFecha update to the row that was just processed.
        _DBProductoImportacion.FechaHoraInicial = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 0)
        _DBProductoImportacion.FechaHoraFinal = AgregaHoraAFecha(_FechaHoraCondicion, 0, 0, 1)
        ' There are three outcomes. A failed delete ("B", or "b" through UCase) goes to
        ' Cuarentena, any success goes to ImportadoExportado, and any other failure goes to
        ' ErrorImportacionExportacion. _ReprocesoProductoImportacion re-queues only
        ' ErrorImportacionExportacion rows, so failed adds and modifies are retried on the next
        ' run, while failed deletes stay quarantined.
        If UCase(_IDTipoAfectacion) = "B" And _Err Then
            _DBProductoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        ElseIf Not _Err Then
            _DBProductoImportacion.IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
        Else
            _DBProductoImportacion.IDEstadoInterfaz = EstadoInterfaz.ErrorImportacionExportacion
        End If
        _DBProductoImportacion.Modifica(ProductoImportacion_Class.TipoModificacion.CondicionCiaProdEdoIntFecha)
        ' The outcome is logged only once the stamp is stored. If the stamp update fails, its
        ' error replaces _Err and _ErrorStr, so the caller sees the stamping failure rather than
        ' the row's own result.
        If Not _DBProductoImportacion.Err Then
            Select Case _DBProductoImportacion.IDEstadoInterfaz
                Case EstadoInterfaz.ImportadoExportado
                    _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "---> Importado")
                Case EstadoInterfaz.ErrorImportacionExportacion
                    _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "---> Error Importacion")
                Case EstadoInterfaz.Cuarentena
                    _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "---> Cuarentena")
            End Select
        Else
            _Err = _DBProductoImportacion.Err
            _ErrorStr = _DBProductoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _DBProductoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Fills the gaps in an incoming modification with the product as stored, so a "C" row
    ''' overwrites only the fields it actually supplies. The stored copy is loaded into a separate
    ''' Producto_Class by company and product. If that load fails, _Err is set and logged, and
    ''' _ModificaProducto then skips the update entirely.
    ''' </summary>
    Private Sub _ValidaModificaProducto _
    (ByVal Producto As Producto_Class, ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _Producto As New Producto_Class
        _Producto.IDCompania = ProductoImportacion.IDCompania
        _Producto.IDProducto = ProductoImportacion.IDProducto
        _Producto.SeleccionaProceso()
        ' The load succeeded, so the error state is cleared before the merge. Absent
        ' classification and unit IDs arrive as -1 through the null mapping in
        ' _DatosProductoImportacion, while codes and measures arrive as Nothing. Fields not merged
        ' here are always taken from the import row as _RegistraProductoImportacion copied them:
        ' Nombre, the costs, Leyenda, Observacion, the notes, SeEmpaca, Etiqueta and
        ' ProductoActivo.
        If Not _Producto.Err Then
            _Err = False
            _ErrorStr = Nothing
            ' Example: the row has IDTipoProducto -1 and the stored product has 4, so the product
            ' keeps 4. A row carrying 7 leaves 7 in place, as _RegistraProductoImportacion set it.
            If ProductoImportacion.IDTipoProducto = -1 Then
                Producto.IDTipoProducto = _Producto.IDTipoProducto
            End If
            If ProductoImportacion.IDDivisionProducto = -1 Then
                Producto.IDDivisionProducto = _Producto.IDDivisionProducto
            End If
            If ProductoImportacion.IDGrupoProducto = -1 Then
                Producto.IDGrupoProducto = _Producto.IDGrupoProducto
            End If
            If ProductoImportacion.IDFamiliaProducto = -1 Then
                Producto.IDFamiliaProducto = _Producto.IDFamiliaProducto
            End If
            If ProductoImportacion.IDLineaVenta = -1 Then
                Producto.IDLineaVenta = _Producto.IDLineaVenta
            End If
            If ProductoImportacion.IDUnidadProducto = -1 Then
                Producto.IDUnidadProducto = _Producto.IDUnidadProducto
            End If
            If ProductoImportacion.IDDefinicionAlmacenaje = -1 Then
                Producto.IDDefinicionAlmacenaje = _Producto.IDDefinicionAlmacenaje
            End If
            If ProductoImportacion.IDCaducidad = -1 Then
                Producto.IDCaducidad = _Producto.IDCaducidad
            End If
            If ProductoImportacion.IDRotacionABC = -1 Then
                Producto.IDRotacionABC = _Producto.IDRotacionABC
            End If
            ' Like the other IDs, a missing IDUnidadCubicacion is taken from the stored
            ' product.
            If ProductoImportacion.IDUnidadCubicacion = -1 Then
                Producto.IDUnidadCubicacion = _Producto.IDUnidadCubicacion
            End If
            ' In Visual Basic "= Nothing" on a string also matches an empty string, so an EAN13 of
            ' "" counts as absent and the stored code is kept.
            If ProductoImportacion.EAN13 = Nothing Then
                Producto.EAN13 = _Producto.EAN13
            End If
            If ProductoImportacion.DUN14 = Nothing Then
                Producto.DUN14 = _Producto.DUN14
            End If
            If ProductoImportacion.UPC128 = Nothing Then
                Producto.UPC128 = _Producto.UPC128
            End If
            ' On a numeric property, Nothing is zero, so a supplied measure of 0 counts as absent.
            ' For example, a row with Largo 0 keeps a stored Largo of 35; a row with Largo 40
            ' replaces it.
            If ProductoImportacion.Largo = Nothing Then
                Producto.Largo = _Producto.Largo
            End If
            If ProductoImportacion.Ancho = Nothing Then
                Producto.Ancho = _Producto.Ancho
            End If
            If ProductoImportacion.Alto = Nothing Then
                Producto.Alto = _Producto.Alto
            End If
            If ProductoImportacion.LargoPieza = Nothing Then
                Producto.LargoPieza = _Producto.LargoPieza
            End If
            If ProductoImportacion.AnchoPieza = Nothing Then
                Producto.AnchoPieza = _Producto.AnchoPieza
            End If
            If ProductoImportacion.AltoPieza = Nothing Then
                Producto.AltoPieza = _Producto.AltoPieza
            End If
            If ProductoImportacion.Peso = Nothing Then
                Producto.Peso = _Producto.Peso
            End If
            If ProductoImportacion.PesoPieza = Nothing Then
                Producto.PesoPieza = _Producto.PesoPieza
            End If
            If ProductoImportacion.Volumen = Nothing Then
                Producto.Volumen = _Producto.Volumen
            End If
            If ProductoImportacion.VolumenPieza = Nothing Then
                Producto.VolumenPieza = _Producto.VolumenPieza
            End If
        Else
            _Err = _Producto.Err
            _ErrorStr = _Producto.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' Supplies defaults for a new product whose import row left classification or unit IDs at -1.
    ''' Each default comes from an interface configuration key with the same name as the field. A
    ''' key that yields nothing leaves its local at 0, and the "&lt;&gt; Nothing" tests treat 0 as
    ''' "no default". The five classification defaults are applied only if they exist in their
    ''' catalogs; unit, storage definition, expiry and ABC rotation defaults are applied without
    ''' that check. Where no default applies, the product keeps -1 and relies on the generic -1 rows
    ''' that _ValidaClasificacion creates.
    ''' </summary>
    Private Sub _ValidaAgregaProducto _
    (ByVal Producto As Producto_Class, ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _IDTipoProducto As Integer
        Dim _IDDivisionProducto As Integer
        Dim _IDGrupoProducto As Integer
        Dim _IDFamiliaProducto As Integer
        Dim _IDLineaVenta As Integer
        Dim _IDUnidadProducto As Integer
        Dim _IDDefinicionAlmacenaje As Integer
        Dim _IDCaducidad As Integer
        Dim _IDRotacionABC As Integer
        Dim _ValorConfiguracion As String
        ' Each string is converted implicitly when assigned to its Integer local. A value that
        ' does not convert throws, and the Catch turns that into _Err and a log line. The Finally
        ' blocks then skip every default, including those read successfully before the failure.
        Try
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDTipoProducto", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDTipoProducto = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDDivisionProducto", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDDivisionProducto = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDGrupoProducto", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDGrupoProducto = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDFamiliaProducto", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDFamiliaProducto = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDLineaVenta", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDLineaVenta = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDUnidadProducto", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDUnidadProducto = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDDefinicionAlmacenaje", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDDefinicionAlmacenaje = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDCaducidad", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDCaducidad = _ValorConfiguracion
            End If
            _ValorConfiguracion = _ValorConfiguracionInterfaz("IDRotacionABC", TipoIntercambio.CatalogoProductoImportacion)
            If _ValorConfiguracion <> Nothing Then
                _IDRotacionABC = _ValorConfiguracion
            End If
            ' All readings converted, so the error state is cleared for the Finally blocks that
            ' follow.
            _Err = False
            _ErrorStr = Nothing
        Catch e As Exception
            _Err = True
            _ErrorStr = e.Message
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        Finally
            ' Finally runs after both the Try and the Catch, and the Not _Err guards make it do
            ' nothing after an exception. Each later block re-tests _Err, so if an existence check
            ' leaves _Err set, the remaining defaults are not applied. Example: the row has
            ' IDGrupoProducto -1 and the setting is "5"; if GrupoProducto 5 exists, the product
            ' gets 5, and if the setting is empty, the product stays at -1.
            If Not _Err Then
                If ProductoImportacion.IDTipoProducto = -1 Then
                    If _IDTipoProducto <> Nothing Then
                        If _ExisteTipoProducto(_IDTipoProducto, TipoIntercambio.CatalogoProductoImportacion) Then
                            Producto.IDTipoProducto = _IDTipoProducto
                        End If
                    End If
                End If
            End If
            If Not _Err Then
                If ProductoImportacion.IDDivisionProducto = -1 Then
                    If _IDDivisionProducto <> Nothing Then
                        If _ExisteEntidadABC(_IDDivisionProducto, "DivisionProducto", _
                        TipoIntercambio.CatalogoProductoImportacion) Then
                            Producto.IDDivisionProducto = _IDDivisionProducto
                        End If
                    End If
                End If
            End If
            If Not _Err Then
                If ProductoImportacion.IDGrupoProducto = -1 Then
                    If _IDGrupoProducto <> Nothing Then
                        If _ExisteEntidadABC(_IDGrupoProducto, "GrupoProducto", _
                        TipoIntercambio.CatalogoProductoImportacion) Then
                            Producto.IDGrupoProducto = _IDGrupoProducto
                        End If
                    End If
                End If
            End If
            If Not _Err Then
                If ProductoImportacion.IDFamiliaProducto = -1 Then
                    If _IDFamiliaProducto <> Nothing Then
                        If _ExisteEntidadABC(_IDFamiliaProducto, "FamiliaProducto", _
                        TipoIntercambio.CatalogoProductoImportacion) Then
                            Producto.IDFamiliaProducto = _IDFamiliaProducto
                        End If
                    End If
                End If
            End If
            If Not _Err Then
                If ProductoImportacion.IDLineaVenta = -1 Then
                    If _IDLineaVenta <> Nothing Then
                        If _ExisteEntidadABC(_IDLineaVenta, "LineaVenta", _
                        TipoIntercambio.CatalogoProductoImportacion) Then
                            Producto.IDLineaVenta = _IDLineaVenta
                        End If
                    End If
                End If
            End If
            ' Unlike the classification IDs above, these four defaults are assigned with no
            ' catalog check, so a configured value is used as it stands.
            If Not _Err Then
                If ProductoImportacion.IDUnidadProducto = -1 Then
                    If _IDUnidadProducto <> Nothing Then
                        Producto.IDUnidadProducto = _IDUnidadProducto
                    End If
                End If
                If ProductoImportacion.IDDefinicionAlmacenaje = -1 Then
                    If _IDDefinicionAlmacenaje <> Nothing Then
                        Producto.IDDefinicionAlmacenaje = _IDDefinicionAlmacenaje
                    End If
                End If
                If ProductoImportacion.IDCaducidad = -1 Then
                    If _IDCaducidad <> Nothing Then
                        Producto.IDCaducidad = _IDCaducidad
                    End If
                End If
                If ProductoImportacion.IDRotacionABC = -1 Then
                    If _IDRotacionABC <> Nothing Then
                        Producto.IDRotacionABC = _IDRotacionABC
                    End If
                End If
                ' On add, a missing IDUnidadCubicacion becomes Caja. This needs no
                ' configuration.
                If ProductoImportacion.IDUnidadCubicacion = -1 Then
                    Producto.IDUnidadCubicacion = UnidadCubicacion.Caja
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs in a fixed order: merge the stored values, save, then rebuild the conversion codes.
    ''' Conversions are rebuilt only after a successful save. A failed merge leaves _Err set without
    ''' a further log line here, because _ValidaModificaProducto has already logged it.
    ''' _MarcaProductoImportacion later turns that _Err into ErrorImportacionExportacion.
    ''' </summary>
    Private Sub _ModificaProducto(ByVal Producto As Producto_Class, _
    ByVal ProductoImportacion As ProductoImportacion_Class)
        _ValidaModificaProducto(Producto, ProductoImportacion)
        If Not _Err Then
            Producto.Modifica()
            If Not Producto.Err Then
                ' On success, pending EAN13 rows for this product replace its conversion codes
                ' before the success state is reported.
                AgregaProductoConversion(Producto.IDCompania, Producto.IDProducto)
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Modificado")
            Else
                _Err = Producto.Err
                _ErrorStr = Producto.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the product identified by the Producto object built from the row. A failure here is
    ''' quarantined by _MarcaProductoImportacion rather than queued for retry.
    ''' </summary>
    Private Sub _EliminaProducto(ByVal Producto As Producto_Class)
        Producto.Elimina()
        If Not Producto.Err Then
            _Err = False
            _ErrorStr = Nothing
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Eliminado")
        Else
            _Err = Producto.Err
            _ErrorStr = Producto.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' Writes one CriterioSurtido row for the product from the settings that _ValidaCriterioSurtido
    ''' read. It logs nothing itself: _AgregaProducto logs success or _ErrorStr after the whole
    ''' step.
    ''' </summary>
    Private Sub _AgregaCriterioSurtido _
   (ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByVal _AplicaTipoContenedor As String, _
    ByVal _TipoContenedorObligatorio As String, _
    ByVal _AplicaEstadoCalidad As String, _
    ByVal _EstadoCalidadObligatorio As String, _
    ByVal _AplicaLote As String, _
    ByVal _LoteObligatorio As String, _
    ByVal _IDTipoLote As String, _
    ByVal _AplicaArmado As String, _
    ByVal _ArmadoObligatorio As String, _
    ByVal _AplicaCaducidad As String, _
    ByVal _CaducidadObligatoria As String, _
    ByVal _DiasCaducidad As Integer, _
    ByVal _GeneraMovPiezas As String, _
    ByVal _VerificaProductoSurtido As String, _
    ByVal _VerificaProductoCarga As String, _
    ByVal _Pesar As String, _
    ByVal _PorcentajeCancelacion As Double, _
    ByVal _PorcentajeSurtidoAdicional As Double, _
    ByVal _SurtidoConCajas As String, _
    ByVal _SeparaLoteSurtido As String, _
    ByVal _SolicitaLoteSurtido As String)

        Dim _DBCriterioSurtido As New CriterioSurtido_Class
        _DBCriterioSurtido.IDCompania = ProductoImportacion.IDCompania
        _DBCriterioSurtido.IDProducto = ProductoImportacion.IDProducto
        _DBCriterioSurtido.AplicaTipoContenedor = _AplicaTipoContenedor
        _DBCriterioSurtido.TipoContenedorObligatorio = _TipoContenedorObligatorio
        _DBCriterioSurtido.AplicaEstadoCalidad = _AplicaEstadoCalidad
        _DBCriterioSurtido.EstadoCalidadObligatorio = _EstadoCalidadObligatorio
        _DBCriterioSurtido.AplicaLote = _AplicaLote
        _DBCriterioSurtido.LoteObligatorio = _LoteObligatorio
        _DBCriterioSurtido.IDTipoLote = _IDTipoLote
        _DBCriterioSurtido.AplicaArmado = _AplicaArmado
        _DBCriterioSurtido.ArmadoObligatorio = _ArmadoObligatorio
        _DBCriterioSurtido.AplicaCaducidad = _AplicaCaducidad
        _DBCriterioSurtido.CaducidadObligatoria = _CaducidadObligatoria
        _DBCriterioSurtido.DiasCaducidad = _DiasCaducidad
        _DBCriterioSurtido.GeneraMovPiezas = _GeneraMovPiezas
        _DBCriterioSurtido.VerificaProductoSurtido = _VerificaProductoSurtido
        _DBCriterioSurtido.VerificaProductoCarga = _VerificaProductoCarga
        _DBCriterioSurtido.Pesar = _Pesar
        _DBCriterioSurtido.PorcentajeCancelacion = _PorcentajeCancelacion
        _DBCriterioSurtido.PorcentajeSurtidoAdicional = _PorcentajeSurtidoAdicional
        _DBCriterioSurtido.SurtidoConCajas = _SurtidoConCajas
        _DBCriterioSurtido.SeparaLoteSurtido = _SeparaLoteSurtido
        _DBCriterioSurtido.SolicitaLoteSurtido = _SolicitaLoteSurtido

        _DBCriterioSurtido.Agrega()
        If Not _DBCriterioSurtido.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DBCriterioSurtido.Err
            _ErrorStr = _DBCriterioSurtido.ErrorStr
        End If
        ' Only the outcome in _Err and _ErrorStr outlives this method; the object itself is
        ' dropped.
        _DBCriterioSurtido = Nothing
    End Sub
    ''' <summary>
    ''' Adds a picking criterion for a newly added product only when the "Alta" setting equals "SI"
    ''' exactly. With "si", an empty value or anything else, the step writes nothing and leaves _Err
    ''' as it was. The settings are then read one by one, each only while _Err stays False, and the
    ''' first failed read stops the chain with no row written.
    ''' </summary>
    Private Sub _ValidaCriterioSurtido(ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _Alta As String
        _Alta = _ValorConfiguracionInterfaz("Alta", TipoIntercambio.CatalogoProductoImportacion)
        If Not _Err Then
            If _Alta = "SI" Then
                Dim _AplicaTipoContenedor As String = _ValorConfiguracionInterfaz("AplicaTipoContenedor", TipoIntercambio.CatalogoProductoImportacion)
                If Not _Err Then
                    Dim _TipoContenedorObligatorio As String = _ValorConfiguracionInterfaz("TipoContenedorObligatorio", TipoIntercambio.CatalogoProductoImportacion)
                    If Not _Err Then
                        Dim _AplicaEstadoCalidad As String = _ValorConfiguracionInterfaz("AplicaEstadoCalidad", TipoIntercambio.CatalogoProductoImportacion)
                        If Not _Err Then
                            Dim _EstadoCalidadObligatorio As String = _ValorConfiguracionInterfaz("EstadoCalidadObligatorio", TipoIntercambio.CatalogoProductoImportacion)
                            If Not _Err Then
                                Dim _AplicaLote As String = _ValorConfiguracionInterfaz("AplicaLote", TipoIntercambio.CatalogoProductoImportacion)
                                If Not _Err Then
                                    Dim _LoteObligatorio As String = _ValorConfiguracionInterfaz("LoteObligatorio", TipoIntercambio.CatalogoProductoImportacion)
                                    If Not _Err Then
                                        Dim _IDTipoLote As String = _ValorConfiguracionInterfaz("IDTipoLote", TipoIntercambio.CatalogoProductoImportacion)
                                        If Not _Err Then
                                            Dim _AplicaArmado As String = _ValorConfiguracionInterfaz("AplicaArmado", TipoIntercambio.CatalogoProductoImportacion)
                                            If Not _Err Then
                                                Dim _ArmadoObligatorio As String = _ValorConfiguracionInterfaz("ArmadoObligatorio", TipoIntercambio.CatalogoProductoImportacion)
                                                If Not _Err Then
                                                    Dim _AplicaCaducidad As String = _ValorConfiguracionInterfaz("AplicaCaducidad", TipoIntercambio.CatalogoProductoImportacion)
                                                    If Not _Err Then
                                                        Dim _CaducidadObligatoria As String = _ValorConfiguracionInterfaz("CaducidadObligatoria", TipoIntercambio.CatalogoProductoImportacion)
                                                        If Not _Err Then
                                                            ' DiasCaducidad is held as Integer, and the two
                                                            ' percentages below as Double, so those settings are
                                                            ' converted from the configuration value on
                                                            ' assignment.
                                                            Dim _DiasCaducidad As Integer = _ValorConfiguracionInterfaz("DiasCaducidad", TipoIntercambio.CatalogoProductoImportacion)
                                                            If Not _Err Then
                                                                Dim _GeneraMovPiezas As String = _ValorConfiguracionInterfaz("GeneraMovPiezas", TipoIntercambio.CatalogoProductoImportacion)
                                                                If Not _Err Then
                                                                    Dim _VerificaProductoSurtido As String = _ValorConfiguracionInterfaz("VerificaProductoSurtido", TipoIntercambio.CatalogoProductoImportacion)
                                                                    If Not _Err Then
                                                                        Dim _VerificaProductoCarga As String = _ValorConfiguracionInterfaz("VerificaProductoCarga", TipoIntercambio.CatalogoProductoImportacion)
                                                                        If Not _Err Then
                                                                            Dim _Pesar As String = _ValorConfiguracionInterfaz("Pesar", TipoIntercambio.CatalogoProductoImportacion)
                                                                            If Not _Err Then
                                                                                Dim _PorcentajeCancelacion As Double = _ValorConfiguracionInterfaz("PorcentajeCancelacion", TipoIntercambio.CatalogoProductoImportacion)
                                                                                If Not _Err Then
                                                                                    Dim _PorcentajeSurtidoAdicional As Double = _ValorConfiguracionInterfaz("PorcentajeSurtidoAdicional", TipoIntercambio.CatalogoProductoImportacion)
                                                                                    If Not _Err Then
                                                                                        Dim _SurtidoConCajas As String = _ValorConfiguracionInterfaz("SurtidoConCajas", TipoIntercambio.CatalogoProductoImportacion)
                                                                                        If Not _Err Then
                                                                                            Dim _SeparaLoteSurtido As String = _ValorConfiguracionInterfaz("SeparaLoteSurtido", TipoIntercambio.CatalogoProductoImportacion)
                                                                                            If Not _Err Then
                                                                                                Dim _SolicitaLoteSurtido As String = _ValorConfiguracionInterfaz("SolicitaLoteSurtido", TipoIntercambio.CatalogoProductoImportacion)
                                                                                                If Not _Err Then
                                                                                                    ' Reached only when every read in the chain left
                                                                                                    ' _Err False; the row is written with those values
                                                                                                    ' in parameter order.
                                                                                                    _AgregaCriterioSurtido(ProductoImportacion, _AplicaTipoContenedor, _
                                                                                                    _TipoContenedorObligatorio, _AplicaEstadoCalidad, _
                                                                                                    _EstadoCalidadObligatorio, _AplicaLote, _LoteObligatorio, _
                                                                                                    _IDTipoLote, _AplicaArmado, _ArmadoObligatorio, _
                                                                                                    _AplicaCaducidad, _CaducidadObligatoria, _DiasCaducidad, _
                                                                                                    _GeneraMovPiezas, _VerificaProductoSurtido, _
                                                                                                    _VerificaProductoCarga, _Pesar, _PorcentajeCancelacion, _
                                                                                                    _PorcentajeSurtidoAdicional, _SurtidoConCajas, _
                                                                                                    _SeparaLoteSurtido, _SolicitaLoteSurtido)
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one CriterioAlmacenaje row for a single bodega, location-use and location-type
    ''' combination, with the mixing flags shared by all combinations. Success or failure is left in
    ''' _Err for the looping overload to test.
    ''' </summary>
    Private Sub _AgregaCriterioAlmacenaje _
    (ByVal ProductoImportacion As ProductoImportacion_Class, ByVal _IDBodega As Long, _
    ByVal _IDUsoUbicacion As Integer, ByVal _IDTipoUbicacion As Integer, _
    ByVal _MezclarProducto As String, ByVal _MezclarLote As String, _
    ByVal _MezclarArmado As String, ByVal _MezclarCaducidad As String, _
    ByVal _MezclarEstadoCalidad As String, ByVal _MezclarTipoContenedor As String)
        Dim _DBCriterioAlmacenaje As New CriterioAlmacenaje_Class
        _DBCriterioAlmacenaje.IDBodega = _IDBodega
        _DBCriterioAlmacenaje.IDCompania = ProductoImportacion.IDCompania
        _DBCriterioAlmacenaje.IDUsoUbicacion = _IDUsoUbicacion
        _DBCriterioAlmacenaje.IDTipoUbicacion = _IDTipoUbicacion
        _DBCriterioAlmacenaje.IDProducto = ProductoImportacion.IDProducto
        _DBCriterioAlmacenaje.MezclarProducto = _MezclarProducto
        _DBCriterioAlmacenaje.MezclarLote = _MezclarLote
        _DBCriterioAlmacenaje.MezclarArmado = _MezclarArmado
        _DBCriterioAlmacenaje.MezclarCaducidad = _MezclarCaducidad
        _DBCriterioAlmacenaje.MezclarEstadoCalidad = _MezclarEstadoCalidad
        _DBCriterioAlmacenaje.MezclarTipoContenedor = _MezclarTipoContenedor
        _DBCriterioAlmacenaje.Agrega()
        If Not _DBCriterioAlmacenaje.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DBCriterioAlmacenaje.Err
            _ErrorStr = _DBCriterioAlmacenaje.ErrorStr
        End If
        _DBCriterioAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' Expands comma-separated lists of bodegas, location uses and location types into every
    ''' combination and writes one criterion for each. If ObtieneSubCadena returns the first item
    ''' and removes it from its argument, "1,2" bodegas, "3" use and "4,5" types give four rows:
    ''' (1,3,4), (1,3,5), (2,3,4) and (2,3,5).
    ''' </summary>
    Private Sub _AgregaCriterioAlmacenaje _
    (ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByVal _sIDBodega As String, ByVal _sIDUsoUbicacion As String, _
    ByVal _sIDTipoUbicacion As String, _
    ByVal _MezclarProducto As String, ByVal _MezclarLote As String, _
    ByVal _MezclarArmado As String, ByVal _MezclarCaducidad As String, _
    ByVal _MezclarEstadoCalidad As String, ByVal _MezclarTipoContenedor As String)

        Dim _IDBodega As Long
        Dim _IDUsoUbicacion As Integer
        Dim _IDTipoUbicacion As Integer
        ' The loops work on copies because the inner lists must restart for every outer item. The
        ' original parameters stay untouched as the source for each reset.
        Dim _sIDBodegaFor As String = _sIDBodega
        Dim _sIDUsoUbicacionFor As String = _sIDUsoUbicacion
        Dim _sIDTipoUbicacionFor As String = _sIDTipoUbicacion
        ' Each loop ends only when its working copy becomes empty, so termination depends on
        ' ObtieneSubCadena shortening its first argument. The Not _Err test stops all three loops
        ' at the first failed insert. Rows already written stay in place.
        Do While _sIDBodegaFor <> Nothing And Not _Err
            _IDBodega = ObtieneSubCadena(_sIDBodegaFor, ",")
            Do While _sIDUsoUbicacionFor <> Nothing And Not _Err
                _IDUsoUbicacion = ObtieneSubCadena(_sIDUsoUbicacionFor, ",")
                Do While _sIDTipoUbicacionFor <> Nothing And Not _Err
                    _IDTipoUbicacion = ObtieneSubCadena(_sIDTipoUbicacionFor, ",")
                    _AgregaCriterioAlmacenaje(ProductoImportacion, _IDBodega, _
                    _IDUsoUbicacion, _IDTipoUbicacion, _
                    _MezclarProducto, _MezclarLote, _MezclarArmado, _MezclarCaducidad, _
                    _MezclarEstadoCalidad, _MezclarTipoContenedor)
                Loop
                ' Restores the type list so the next location-use item is paired with every type
                ' again.
                _sIDTipoUbicacionFor = _sIDTipoUbicacion
            Loop
            ' Restores both inner lists before the next bodega, so each bodega gets the full
            ' use-by-type grid.
            _sIDTipoUbicacionFor = _sIDTipoUbicacion
            _sIDUsoUbicacionFor = _sIDUsoUbicacion
        Loop
    End Sub
    ''' <summary>
    ''' Adds storage criteria for a new product only when "AplicaTipoContenedor" equals "SI". That
    ''' is the same key whose value _ValidaCriterioSurtido later stores as the picking flag.
    ''' IDBodega, IDUsoUbicacion and IDTipoUbicacion are read as strings so they can hold
    ''' comma-separated lists. Any failed read ends the chain without writing a row.
    ''' </summary>
    Private Sub _ValidaCriterioAlmacenaje(ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _AplicaTipoContenedor As String
        _AplicaTipoContenedor = _ValorConfiguracionInterfaz("AplicaTipoContenedor", TipoIntercambio.CatalogoProductoImportacion)
        If Not _Err Then
            If _AplicaTipoContenedor = "SI" Then
                Dim _IDBodega As String = _ValorConfiguracionInterfaz("IDBodega", TipoIntercambio.CatalogoProductoImportacion)
                If Not _Err Then
                    Dim _IDUsoUbicacion As String = _ValorConfiguracionInterfaz("IDUsoUbicacion", TipoIntercambio.CatalogoProductoImportacion)
                    If Not _Err Then
                        Dim _IDTipoUbicacion As String = _ValorConfiguracionInterfaz("IDTipoUbicacion", TipoIntercambio.CatalogoProductoImportacion)
                        If Not _Err Then
                            Dim _MezclarProducto As String = _ValorConfiguracionInterfaz("MezclarProducto", TipoIntercambio.CatalogoProductoImportacion)
                            If Not _Err Then
                                Dim _MezclarLote As String = _ValorConfiguracionInterfaz("MezclarLote", TipoIntercambio.CatalogoProductoImportacion)
                                If Not _Err Then
                                    Dim _MezclarArmado As String = _ValorConfiguracionInterfaz("MezclarArmado", TipoIntercambio.CatalogoProductoImportacion)
                                    If Not _Err Then
                                        Dim _MezclarCaducidad As String = _ValorConfiguracionInterfaz("MezclarCaducidad", TipoIntercambio.CatalogoProductoImportacion)
                                        If Not _Err Then
                                            Dim _MezclarEstadoCalidad As String = _ValorConfiguracionInterfaz("MezclarEstadoCalidad", TipoIntercambio.CatalogoProductoImportacion)
                                            If Not _Err Then
                                                Dim _MezclarTipoContenedor As String = _ValorConfiguracionInterfaz("MezclarTipoContenedor", TipoIntercambio.CatalogoProductoImportacion)
                                                If Not _Err Then
                                                    ' _IDBodega is a String here, so this call resolves
                                                    ' to the overload that expands the lists, not the
                                                    ' single-row overload.
                                                    _AgregaCriterioAlmacenaje(ProductoImportacion, _IDBodega, _
                                                    _IDUsoUbicacion, _IDTipoUbicacion, _
                                                    _MezclarProducto, _MezclarLote, _MezclarArmado, _MezclarCaducidad, _
                                                    _MezclarEstadoCalidad, _MezclarTipoContenedor)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies company-level template rows from CriterioAlmacenajeAux and CriterioSurtidoAux to
    ''' every product of that company that has no criterion yet. Both INSERT...SELECT statements go
    ''' to the database as one batch. The statements cover the whole Producto table, not only the
    ''' product just added. Nothing here touches _Err, and _AgregaProducto logs no outcome for this
    ''' branch.
    ''' </summary>
    Public Sub CargaConfiguracionProducto()
        Dim _DB As New DBNew_Class
        Dim _strSQL As String = _
        vbTab & "INSERT INTO CriterioAlmacenaje(IDBodega,IDCompania,IDUsoUbicacion,IDTipoUbicacion,IDProducto,MezclarProducto,MezclarLote,"
        _strSQL = _strSQL & "   MezclarArmado,MezclarCaducidad,MezclarEstadoCalidad,MezclarTipoContenedor)"
        _strSQL = _strSQL & " SELECT CAA.IDBodega ,CAA.IDCompania,CAA.IDUsoUbicacion,CAA.IDTipoUbicacion,P.IDProducto,CAA.MezclarProducto,CAA.MezclarLote,"
        _strSQL = _strSQL & "   CAA.MezclarArmado, CAA.MezclarCaducidad, CAA.MezclarEstadoCalidad, CAA.MezclarTipoContenedor"
        _strSQL = _strSQL & " FROM Producto P"
        ' The join is on company only, so every template row is paired with every product of that
        ' company. Example: two storage template rows for company 1 and three products without
        ' criteria give six inserted rows.
        _strSQL = _strSQL & "   " & vbTab & vbTab & "INNER JOIN CriterioAlmacenajeAux CAA On P.IDCompania=CAA.IDCompania"
        ' A product that already has any storage criterion for its company is skipped as a whole,
        ' so running the batch again adds nothing for it.
        _strSQL = _strSQL & " WHERE IDProducto NOT IN (SELECT IDProducto FROM CriterioAlmacenaje CA WHERE CA.IDCompania=P.IDCompania)"
        ' The second statement is appended after a space in the same string, so both run in one
        ' EjecutaQuery call.
        _strSQL = _strSQL & " INSERT INTO CriterioSurtido(IDCompania,IDProducto,AplicaTipoContenedor,TipoContenedorObligatorio,AplicaEstadoCalidad,EstadoCalidadObligatorio,AplicaLote,LoteObligatorio,"
        _strSQL = _strSQL & "   IDTipoLote,AplicaArmado,ArmadoObligatorio,AplicaCaducidad,CaducidadObligatoria,DiasCaducidad,GeneraMovPiezas,VerificaProductoSurtido,"
        _strSQL = _strSQL & "   VerificaProductoCarga,Pesar,PorcentajeCancelacion,PorcentajeSurtidoAdicional,SurtidoConCajas,SeparaLoteSurtido)"
        _strSQL = _strSQL & " SELECT CSA.IDCompania,P.IDProducto,CSA.AplicaTipoContenedor,CSA.TipoContenedorObligatorio,CSA.AplicaEstadoCalidad,CSA.EstadoCalidadObligatorio,CSA.AplicaLote,CSA.LoteObligatorio,"
        _strSQL = _strSQL & "   CSA.IDTipoLote,CSA.AplicaArmado,CSA.ArmadoObligatorio,CSA.AplicaCaducidad,CSA.CaducidadObligatoria,CSA.DiasCaducidad,CSA.GeneraMovPiezas,CSA.VerificaProductoSurtido,"
        _strSQL = _strSQL & "   CSA.VerificaProductoCarga, CSA.Pesar, CSA.PorcentajeCancelacion, CSA.PorcentajeSurtidoAdicional, CSA.SurtidoConCajas, CSA.SeparaLoteSurtido"
        _strSQL = _strSQL & " FROM Producto P"
        _strSQL = _strSQL & "       INNER JOIN CriterioSurtidoAux CSA On P.IDCompania=CSA.IDCompania"
        ' Same exclusion for picking criteria: a product that already has any CriterioSurtido row
        ' for its company gets no template copy.
        _strSQL = _strSQL & " WHERE IDProducto NOT IN (SELECT IDProducto FROM CriterioSurtido CA WHERE CA.IDCompania=P.IDCompania)"

        _DB.EjecutaQuery(_strSQL)
    End Sub
    ''' <summary>
    ''' Fills one ConfiguracionProductoIngreso object with the receiving settings, then inserts it
    ''' once per bodega of the product's company, changing only IDBodega between inserts. The first
    ''' failed insert stops the loop, and rows for earlier bodegas remain. A company with no bodegas
    ''' gets nothing written and leaves _Err as the caller had it.
    ''' </summary>
    Private Sub _AgregaConfiguracionProductoIngreso _
    (ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByRef _IDEstadoCalidad As String, _
    ByRef _IDTipoContenedorIngreso As String, _
    ByRef _IDNivelImpresion As String, _
    ByRef _IDCondicionIngreso As String, _
    ByRef _IDEtiqueta As String, _
    ByRef _AplicaModuloCitas As String, _
    ByRef _AplicaModuloPatios As String, _
    ByRef _CapturaDoctoEnLinea As String, _
    ByRef _TomarIDDoctoOriginal As String, _
    ByRef _PorcentajeReciboAdicional As String, _
    ByRef _GeneraConjuntoEnAduana As String, _
    ByRef _SolicitaEstadoCalidad As String, _
    ByRef _SolicitaTipoContenedor As String, _
    ByRef _SolicitaArmado As String, _
    ByRef _SolicitaLoteFabricante As String, _
    ByRef _SolicitaLoteProveedor As String, _
    ByRef _SolicitaFacturaOriginal As String, _
    ByRef _SolicitaFechaFactura As String, _
    ByRef _SolicitaFechaCaducidad As String, _
    ByRef _SolicitaObservacion As String, _
    ByRef _MostrarDatosVerificacion As String, _
    ByRef _VerificacionAutomatica As String, _
    ByRef _VerificaEstadoCalidad As String, _
    ByRef _VerificaLoteFabricante As String, _
    ByRef _VerificaLoteProveedor As String, _
    ByRef _VerificaLoteInterno As String, _
    ByRef _VerificaArmado As String, _
    ByRef _VerificaProducto As String, _
    ByRef _VerificaFechaCaducidad As String, _
    ByRef _UbicacionAutomatica As String, _
    ByRef _ConfirmacionAutomatica As String, _
    ByRef _PesarProducto As String, _
    ByRef _DistribucionIngreso As String, _
    ByRef _NuevoLoteArmadoCompleto As String, _
    ByRef _NuevoLoteArmadoIncompleto As String, _
    ByRef _IngresoConPesos As String, _
    ByRef _VerificacionConCajas As String, _
    ByRef _AplicaPreVerificacion As String)

        Dim _DBConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class
        Dim _DBBodegaCompania As New BodegaCompania_Class
        Dim _ds As DataSet
        Dim _dt As DataTable
        Dim _i As Integer = 0
        _DBConfiguracionProductoIngreso.IDCompania = ProductoImportacion.IDCompania
        _DBConfiguracionProductoIngreso.IDProducto = ProductoImportacion.IDProducto
        _DBConfiguracionProductoIngreso.IDEstadoCalidad = _IDEstadoCalidad
        _DBConfiguracionProductoIngreso.IDTipoContenedor = _IDTipoContenedorIngreso
        _DBConfiguracionProductoIngreso.IDNivelImpresion = _IDNivelImpresion
        _DBConfiguracionProductoIngreso.IDCondicionIngreso = _IDCondicionIngreso
        _DBConfiguracionProductoIngreso.IDEtiqueta = _IDEtiqueta
        _DBConfiguracionProductoIngreso.AplicaModuloCitas = _AplicaModuloCitas
        _DBConfiguracionProductoIngreso.AplicaModuloPatios = _AplicaModuloPatios
        _DBConfiguracionProductoIngreso.CapturaDoctoEnLinea = _CapturaDoctoEnLinea
        _DBConfiguracionProductoIngreso.TomarIDDoctoOriginal = _TomarIDDoctoOriginal
        _DBConfiguracionProductoIngreso.PorcentajeReciboAdicional = _PorcentajeReciboAdicional
        _DBConfiguracionProductoIngreso.GeneraConjuntoEnAduana = _GeneraConjuntoEnAduana
        _DBConfiguracionProductoIngreso.SolicitaEstadoCalidad = _SolicitaEstadoCalidad
        _DBConfiguracionProductoIngreso.SolicitaTipoContenedor = _SolicitaTipoContenedor
        _DBConfiguracionProductoIngreso.SolicitaArmado = _SolicitaArmado
        _DBConfiguracionProductoIngreso.SolicitaLoteFabricante = _SolicitaLoteFabricante
        _DBConfiguracionProductoIngreso.SolicitaLoteProveedor = _SolicitaLoteProveedor
        _DBConfiguracionProductoIngreso.SolicitaFacturaOriginal = _SolicitaFacturaOriginal
        _DBConfiguracionProductoIngreso.SolicitaFechaFactura = _SolicitaFechaFactura
        _DBConfiguracionProductoIngreso.SolicitaFechaCaducidad = _SolicitaFechaCaducidad
        _DBConfiguracionProductoIngreso.SolicitaObservacion = _SolicitaObservacion
        _DBConfiguracionProductoIngreso.MostrarDatosVerificacion = _MostrarDatosVerificacion
        _DBConfiguracionProductoIngreso.VerificacionAutomatica = _VerificacionAutomatica
        _DBConfiguracionProductoIngreso.VerificaEstadoCalidad = _VerificaEstadoCalidad
        _DBConfiguracionProductoIngreso.VerificaLoteFabricante = _VerificaLoteFabricante
        _DBConfiguracionProductoIngreso.VerificaLoteProveedor = _VerificaLoteProveedor
        _DBConfiguracionProductoIngreso.VerificaLoteInterno = _VerificaLoteInterno
        _DBConfiguracionProductoIngreso.VerificaArmado = _VerificaArmado
        _DBConfiguracionProductoIngreso.VerificaProducto = _VerificaProducto
        _DBConfiguracionProductoIngreso.VerificaFechaCaducidad = _VerificaFechaCaducidad
        _DBConfiguracionProductoIngreso.UbicacionAutomatica = _UbicacionAutomatica
        _DBConfiguracionProductoIngreso.ConfirmacionAutomatica = _ConfirmacionAutomatica
        _DBConfiguracionProductoIngreso.PesarProducto = _PesarProducto
        _DBConfiguracionProductoIngreso.DistribucionIngreso = _DistribucionIngreso
        _DBConfiguracionProductoIngreso.NuevoLoteArmadoCompleto = _NuevoLoteArmadoCompleto
        _DBConfiguracionProductoIngreso.NuevoLoteArmadoIncompleto = _NuevoLoteArmadoIncompleto
        _DBConfiguracionProductoIngreso.IngresoConPesos = _IngresoConPesos
        _DBConfiguracionProductoIngreso.VerificacionConCajas = _VerificacionConCajas
        _DBConfiguracionProductoIngreso.AplicaPreVerificacion = _AplicaPreVerificacion
        _DBBodegaCompania.IDCompania = ProductoImportacion.IDCompania
        ' Lists the company's bodegas. The False argument is passed through to SeleccionaBusca as
        ' it stands.
        _ds = _DBBodegaCompania.SeleccionaBusca(False)
        If _DBBodegaCompania.Err Then
            _Err = _DBBodegaCompania.Err
            _ErrorStr = _DBBodegaCompania.ErrorStr
        Else
            _dt = _ds.Tables(0)
            If _dt.Rows.Count > 0 Then
                For _i = 0 To _dt.Rows.Count - 1
                    ' Each pass reuses the same object with a new IDBodega, so all bodegas receive
                    ' identical settings.
                    _DBConfiguracionProductoIngreso.IDBodega = _dt.Rows(_i)("IDBodega")
                    _DBConfiguracionProductoIngreso.Agrega()
                    If Not _DBConfiguracionProductoIngreso.Err Then
                        _Err = False
                        _ErrorStr = Nothing
                    Else
                        _Err = _DBConfiguracionProductoIngreso.Err
                        _ErrorStr = _DBConfiguracionProductoIngreso.ErrorStr
                        Exit For
                    End If
                Next
            End If
        End If
        _DBConfiguracionProductoIngreso = Nothing
        _ds = Nothing
        _dt = Nothing
    End Sub
    ''' <summary>
    ''' Reads the receiving settings for a new product in two nested chains, then writes them
    ''' through _AgregaConfiguracionProductoIngreso. The second chain is entered only if the first
    ''' ended with _Err False. The insert happens only if both chains finish clean. IDs and the
    ''' percentage are held as Integer or Double, so those settings are converted on assignment, and
    ''' a value that does not convert surfaces as an exception to the caller.
    ''' </summary>
    Private Sub _ValidaConfiguracionProductoIngreso(ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _IDEstadoCalidad As String
        Dim _IDTipoContenedorIngreso As Integer
        Dim _IDNivelImpresion As Integer
        Dim _IDCondicionIngreso As Integer
        Dim _IDEtiqueta As Integer
        Dim _AplicaModuloCitas As String
        Dim _AplicaModuloPatios As String
        Dim _CapturaDoctoEnLinea As String
        Dim _TomarIDDoctoOriginal As String
        Dim _PorcentajeReciboAdicional As Double
        Dim _GeneraConjuntoEnAduana As String
        Dim _SolicitaEstadoCalidad As String
        Dim _SolicitaTipoContenedor As String
        Dim _SolicitaArmado As String
        Dim _SolicitaLoteFabricante As String
        Dim _SolicitaLoteProveedor As String
        Dim _SolicitaFacturaOriginal As String
        Dim _SolicitaFechaFactura As String
        Dim _SolicitaFechaCaducidad As String
        Dim _SolicitaObservacion As String
        Dim _MostrarDatosVerificacion As String
        Dim _VerificacionAutomatica As String
        Dim _VerificaEstadoCalidad As String
        Dim _VerificaLoteFabricante As String
        Dim _VerificaLoteProveedor As String
        Dim _VerificaLoteInterno As String
        Dim _VerificaArmado As String
        Dim _VerificaProducto As String
        Dim _VerificaFechaCaducidad As String
        Dim _UbicacionAutomatica As String
        Dim _ConfirmacionAutomatica As String
        Dim _PesarProducto As String
        Dim _DistribucionIngreso As String
        Dim _NuevoLoteArmadoCompleto As String
        Dim _NuevoLoteArmadoIncompleto As String
        Dim _IngresoConPesos As String
        Dim _VerificacionConCajas As String
        Dim _AplicaPreVerificacion As String
        _IDEstadoCalidad = _
        _ValorConfiguracionInterfaz("IDEstadoCalidad", TipoIntercambio.CatalogoProductoImportacion)
        If Not _Err Then
            _IDTipoContenedorIngreso = _
            _ValorConfiguracionInterfaz("IDTipoContenedorIngreso", TipoIntercambio.CatalogoProductoImportacion)
            If Not _Err Then
                _IDNivelImpresion = _
                _ValorConfiguracionInterfaz("IDNivelImpresion", TipoIntercambio.CatalogoProductoImportacion)
                If Not _Err Then
                    _IDCondicionIngreso = _
                    _ValorConfiguracionInterfaz("IDCondicionIngreso", TipoIntercambio.CatalogoProductoImportacion)
                    If Not _Err Then
                        _IDEtiqueta = _
                        _ValorConfiguracionInterfaz("IDEtiqueta", TipoIntercambio.CatalogoProductoImportacion)
                        If Not _Err Then
                            _AplicaModuloCitas = _
                            _ValorConfiguracionInterfaz("AplicaModuloCitas", TipoIntercambio.CatalogoProductoImportacion)
                            If Not _Err Then
                                _AplicaModuloPatios = _
                                _ValorConfiguracionInterfaz("AplicaModuloPatios", TipoIntercambio.CatalogoProductoImportacion)
                                If Not _Err Then
                                    _CapturaDoctoEnLinea = _
                                    _ValorConfiguracionInterfaz("CapturaDoctoEnLinea", TipoIntercambio.CatalogoProductoImportacion)
                                    If Not _Err Then
                                        _TomarIDDoctoOriginal = _
                                        _ValorConfiguracionInterfaz("TomarIDDoctoOriginal", TipoIntercambio.CatalogoProductoImportacion)
                                        If Not _Err Then
                                            _PorcentajeReciboAdicional = _
                                            _ValorConfiguracionInterfaz("PorcentajeReciboAdicional", TipoIntercambio.CatalogoProductoImportacion)
                                            If Not _Err Then
                                                _GeneraConjuntoEnAduana = _
                                                _ValorConfiguracionInterfaz("GeneraConjuntoEnAduana", TipoIntercambio.CatalogoProductoImportacion)
                                                If Not _Err Then
                                                    _SolicitaEstadoCalidad = _
                                                    _ValorConfiguracionInterfaz("SolicitaEstadoCalidad", TipoIntercambio.CatalogoProductoImportacion)
                                                    If Not _Err Then
                                                        _SolicitaTipoContenedor = _
                                                        _ValorConfiguracionInterfaz("SolicitaTipoContenedor", TipoIntercambio.CatalogoProductoImportacion)
                                                        If Not _Err Then
                                                            _SolicitaArmado = _
                                                            _ValorConfiguracionInterfaz("SolicitaArmado", TipoIntercambio.CatalogoProductoImportacion)
                                                            If Not _Err Then
                                                                _SolicitaLoteFabricante = _
                                                                _ValorConfiguracionInterfaz("SolicitaLoteFabricante", TipoIntercambio.CatalogoProductoImportacion)
                                                                If Not _Err Then
                                                                    _SolicitaLoteProveedor = _
                                                                    _ValorConfiguracionInterfaz("SolicitaLoteProveedor", TipoIntercambio.CatalogoProductoImportacion)
                                                                    If Not _Err Then
                                                                        _SolicitaFacturaOriginal = _
                                                                        _ValorConfiguracionInterfaz("SolicitaFacturaOriginal", TipoIntercambio.CatalogoProductoImportacion)
                                                                        If Not _Err Then
                                                                            _SolicitaFechaFactura = _
                                                                            _ValorConfiguracionInterfaz("SolicitaFechaFactura", TipoIntercambio.CatalogoProductoImportacion)
                                                                            If Not _Err Then
                                                                                _SolicitaFechaCaducidad = _
                                                                                _ValorConfiguracionInterfaz("SolicitaFechaCaducidad", TipoIntercambio.CatalogoProductoImportacion)
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Second chain. It starts from the _Err the first chain left, so a failure there skips
        ' every setting below.
        If Not _Err Then
            _SolicitaObservacion = _
            _ValorConfiguracionInterfaz("SolicitaObservacion", TipoIntercambio.CatalogoProductoImportacion)
            If Not _Err Then
                _MostrarDatosVerificacion = _
                _ValorConfiguracionInterfaz("MostrarDatosVerificacion", TipoIntercambio.CatalogoProductoImportacion)
                If Not _Err Then
                    _VerificacionAutomatica = _
                    _ValorConfiguracionInterfaz("VerificacionAutomatica", TipoIntercambio.CatalogoProductoImportacion)
                    If Not _Err Then
                        _VerificaEstadoCalidad = _
                        _ValorConfiguracionInterfaz("VerificaEstadoCalidad", TipoIntercambio.CatalogoProductoImportacion)
                        If Not _Err Then
                            _VerificaLoteFabricante = _
                            _ValorConfiguracionInterfaz("VerificaLoteFabricante", TipoIntercambio.CatalogoProductoImportacion)
                            If Not _Err Then
                                _VerificaLoteProveedor = _
                                _ValorConfiguracionInterfaz("VerificaLoteProveedor", TipoIntercambio.CatalogoProductoImportacion)
                                If Not _Err Then
                                    ' Read apart from the chain: a file without this key leaves it empty.
                                    _VerificaLoteInterno = _
                                    Persistencia_Class._LeerConfiguracion(System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0), "VerificaLoteInterno")
                                    ' The chain resumes on _Err after the direct read, since that
                                    ' read goes to Persistencia_Class rather than through
                                    ' _ValorConfiguracionInterfaz.
                                    _VerificaArmado = _
                                    _ValorConfiguracionInterfaz("VerificaArmado", TipoIntercambio.CatalogoProductoImportacion)
                                    If Not _Err Then
                                        _VerificaProducto = _
                                        _ValorConfiguracionInterfaz("VerificaProducto", TipoIntercambio.CatalogoProductoImportacion)
                                        If Not _Err Then
                                            _VerificaFechaCaducidad = _
                                            _ValorConfiguracionInterfaz("VerificaFechaCaducidad", TipoIntercambio.CatalogoProductoImportacion)
                                            If Not _Err Then
                                                _UbicacionAutomatica = _
                                                _ValorConfiguracionInterfaz("UbicacionAutomatica", TipoIntercambio.CatalogoProductoImportacion)
                                                If Not _Err Then
                                                    _ConfirmacionAutomatica = _
                                                    _ValorConfiguracionInterfaz("ConfirmacionAutomatica", TipoIntercambio.CatalogoProductoImportacion)
                                                    If Not _Err Then
                                                        _PesarProducto = _
                                                        _ValorConfiguracionInterfaz("PesarProducto", TipoIntercambio.CatalogoProductoImportacion)
                                                        If Not _Err Then
                                                            _DistribucionIngreso = _
                                                            _ValorConfiguracionInterfaz("DistribucionIngreso", TipoIntercambio.CatalogoProductoImportacion)
                                                            If Not _Err Then
                                                                _NuevoLoteArmadoCompleto = _
                                                                _ValorConfiguracionInterfaz("NuevoLoteArmadoCompleto", TipoIntercambio.CatalogoProductoImportacion)
                                                                If Not _Err Then
                                                                    _NuevoLoteArmadoIncompleto = _
                                                                    _ValorConfiguracionInterfaz("NuevoLoteArmadoIncompleto", TipoIntercambio.CatalogoProductoImportacion)
                                                                    If Not _Err Then
                                                                        _IngresoConPesos = _
                                                                        _ValorConfiguracionInterfaz("IngresoConPesos", TipoIntercambio.CatalogoProductoImportacion)
                                                                        If Not _Err Then
                                                                            _VerificacionConCajas = _
                                                                            _ValorConfiguracionInterfaz("VerificacionConCajas", TipoIntercambio.CatalogoProductoImportacion)
                                                                            If Not _Err Then
                                                                                _AplicaPreVerificacion = _
                                                                                _ValorConfiguracionInterfaz("AplicaPreVerificacion", TipoIntercambio.CatalogoProductoImportacion)
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' The final _Err decides whether anything is written; a failed read anywhere in either
        ' chain means no receiving configuration for any bodega.
        If Not _Err Then
            _AgregaConfiguracionProductoIngreso(ProductoImportacion, _IDEstadoCalidad, _
            _IDTipoContenedorIngreso, _IDNivelImpresion, _
            _IDCondicionIngreso, _IDEtiqueta, _
            _AplicaModuloCitas, _AplicaModuloPatios, _
            _CapturaDoctoEnLinea, _TomarIDDoctoOriginal, _
            _PorcentajeReciboAdicional, _GeneraConjuntoEnAduana, _
            _SolicitaEstadoCalidad, _SolicitaTipoContenedor, _
            _SolicitaArmado, _
            _SolicitaLoteFabricante, _SolicitaLoteProveedor, _
            _SolicitaFacturaOriginal, _
            _SolicitaFechaFactura, _
            _SolicitaFechaCaducidad, _
            _SolicitaObservacion, _MostrarDatosVerificacion, _
            _VerificacionAutomatica, _VerificaEstadoCalidad, _
            _VerificaLoteFabricante, _VerificaLoteProveedor, _
            _VerificaLoteInterno, _VerificaArmado, _
            _VerificaProducto, _VerificaFechaCaducidad, _
            _UbicacionAutomatica, _ConfirmacionAutomatica, _
            _PesarProducto, _DistribucionIngreso, _
            _NuevoLoteArmadoCompleto, _
            _NuevoLoteArmadoIncompleto, _
            _IngresoConPesos, _VerificacionConCajas, _AplicaPreVerificacion)
        End If
    End Sub
    ''' <summary>
    ''' Adds a new product in a fixed order: apply defaults, insert, add criteria, optionally add
    ''' receiving settings, then rebuild conversion codes. Only a failed default or a failed insert
    ''' counts as a row failure. Criteria and receiving-setting failures are logged, then cleared by
    ''' the reset before "Producto Agregado", so _MarcaProductoImportacion stamps the row
    ''' ImportadoExportado.
    ''' </summary>
    Private Sub _AgregaProducto _
    (ByVal Producto As Producto_Class, ByVal ProductoImportacion As ProductoImportacion_Class)
        _ValidaAgregaProducto(Producto, ProductoImportacion)
        If Not _Err Then
            Producto.Agrega()
            If Not Producto.Err Then
                ' "ProductoConfig" = "SI" chooses the template copy for all products. Any other
                ' value chooses per-product criteria built from individual settings.
                If _ValorConfiguracionInterfaz("ProductoConfig", TipoIntercambio.CatalogoProductoImportacion) = "SI" Then
                    CargaConfiguracionProducto()
                Else
                    _ValidaCriterioAlmacenaje(ProductoImportacion)
                    If Not _Err Then
                        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Criterio Almacenaje Agregado")
                    Else
                        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
                    End If
                    ' Clearing _Err here lets picking criteria be attempted even when storage
                    ' criteria failed; the storage failure was already logged.
                    _Err = False
                    _ValidaCriterioSurtido(ProductoImportacion)
                    If Not _Err Then
                        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Criterio Surtido Agregado")
                    Else
                        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
                    End If
                End If
                ' BanderaConfigProdIng names the import text field that acts as the switch:
                ' "Observacion", "Nota1" or "Nota2". Receiving settings are added only when that
                ' field equals "SI". The fields were trimmed earlier in
                ' _ValidaProductoImportacion, so a Nota1 of " SI " matches, but "si" or an
                ' unlisted field name does not.
                If _ValorConfiguracionInterfaz("BanderaConfigProdIng", TipoIntercambio.CatalogoProductoImportacion) <> Nothing Then
                    Dim _ValorConfig As String = _ValorConfiguracionInterfaz("BanderaConfigProdIng", TipoIntercambio.CatalogoProductoImportacion)
                    Dim _Proceso As Boolean = False
                    Select Case _ValorConfig
                        Case "Observacion"
                            If ProductoImportacion.Observacion = "SI" Then _Proceso = True
                        Case "Nota1"
                            If ProductoImportacion.Nota1 = "SI" Then _Proceso = True
                        Case "Nota2"
                            If ProductoImportacion.Nota2 = "SI" Then _Proceso = True
                    End Select
                    If _Proceso Then
                        _ValidaConfiguracionProductoIngreso(ProductoImportacion)
                        If Not _Err Then
                            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Configuracion Producto Ingreso Agregado")
                        Else
                            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
                        End If
                    End If
                End If
                ' Runs after the insert whatever happened to the optional steps. _Err and
                ' _ErrorStr are then reset so the row is recorded as added.
                AgregaProductoConversion(Producto.IDCompania, Producto.IDProducto)
                _Err = False
                _ErrorStr = Nothing
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Producto Agregado")
            Else
                _Err = Producto.Err
                _ErrorStr = Producto.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces a product's conversion codes with the rows pending for it in
    ''' ProductoEAN13Importacion, where IDEstadoInterfaz 1 means pending. Those rows are then marked
    ''' 2. Only a successful add or modify calls this. A product with no pending rows keeps its
    ''' existing ConversionProducto rows untouched.
    ''' </summary>
    Private Sub AgregaProductoConversion(ByRef _IDCompania As Long, ByRef _IDProducto As String)
        Dim _DB As New DBNew_Class
        Dim _DBUpdate As New DBNew_Class
        Dim _ds As DataSet
        ' Only _DB is pointed at strConnInterfaz, so the pending rows are read and marked there.
        ' _DBUpdate writes ConversionProducto through whatever connection DBNew_Class uses when
        ' TipoDB is not set.
        _DB.TipoDB = "strConnInterfaz"
        ' The product ID is embedded as a SQL literal, with each apostrophe doubled so that IDs
        ' containing one still match.
        _ds = _DB.ObtienConsulta("SELECT * FROM ProductoEAN13Importacion WHERE " _
            & "IDCompania=" & _IDCompania.ToString & " AND " _
            & "IDProducto='" & Replace(_IDProducto, "'", "''") & "' AND " _
            & "IDEstadoInterfaz=1")
        If _ds.Tables.Count > 0 Then
            If _ds.Tables(0).Rows.Count > 0 Then
                Dim _Row As Long
                ' The batch is wrapped in T-SQL TRY and a transaction. If any statement fails, the
                ' CATCH selects the message and rolls back, so the delete and all inserts apply
                ' together or not at all.
                Dim _strSQL As String = "  BEGIN TRY" & vbNewLine
                _strSQL = _strSQL & " BEGIN TRAN" & vbNewLine
                ' The delete clears every existing conversion for the product first, so afterwards
                ' the pending rows are the complete set. Example: pending EAN13 codes A and B
                ' replace old codes X, Y and Z with exactly A and B.
                _strSQL = _strSQL & _
                "   DELETE FROM ConversionProducto " & _
                "WHERE IDCompania=" & _IDCompania.ToString & _
                   " AND IDProducto='" & Replace(_IDProducto, "'", "''") & "'"
                ' One INSERT per pending row: the row's EAN13 becomes IDConversionProducto and its
                ' Marca is copied. In the VALUES part, apostrophes are removed rather than
                ' doubled, and both values are trimmed.
                For _Row = 0 To _ds.Tables(0).Rows.Count - 1
                    _strSQL = _strSQL & _
                    "   INSERT INTO ConversionProducto(IDCompania, IDConversionProducto, IDProducto, Marca)"
                    _strSQL = _strSQL & _
                    "VALUES(" & _IDCompania & _
                        ",'" & _ds.Tables(0).Rows(_Row).Item("EAN13").ToString.Trim.Replace("'", "") & _
                        "','" & _IDProducto.Replace("'", "").Trim & _
                        "','" & _ds.Tables(0).Rows(_Row).Item("Marca").ToString.Trim.Replace("'", "") & "');" & vbNewLine
                Next
                _strSQL = _strSQL & " " & vbTab & "COMMIT " & vbNewLine
                _strSQL = _strSQL & " END TRY" & vbNewLine
                _strSQL = _strSQL & " BEGIN CATCH " & vbNewLine
                _strSQL = _strSQL & " " & vbTab & "    SELECT error_message()" & vbNewLine
                _strSQL = _strSQL & " " & vbTab & "    ROLLBACK TRAN" & vbNewLine
                _strSQL = _strSQL & " END CATCH" & vbNewLine
                _DBUpdate.EjecutaQuery(_strSQL)
                ' The rows are marked 2 once the batch has been sent, so a later call for the same
                ' product finds nothing pending and leaves the conversions as they are.
                _DB.EjecutaQuery("UPDATE ProductoEAN13Importacion SET " _
                        & "IDEstadoInterfaz=2 WHERE " _
                        & "IDCompania=" & _IDCompania.ToString & " AND " _
                        & "IDProducto='" & Replace(_IDProducto, "'", "''") & "' AND " _
                        & "IDEstadoInterfaz=1")
            End If
        End If
        _DB = Nothing
        _DBUpdate = Nothing
    End Sub
    ''' <summary>
    ''' Builds the Producto_Class that the add, delete and modify paths work on, copied field by
    ''' field from the normalised import row. Sentinel -1 IDs are copied as they are; the validators
    ''' replace them where they can. A letter other than A, B or C does nothing here. Since this
    ''' point is reached only with _Err False, such a row is stamped ImportadoExportado without
    ''' touching the catalog.
    ''' </summary>
    Private Sub _RegistraProductoImportacion(ByVal ProductoImportacion As ProductoImportacion_Class)
        Dim _Producto As New Producto_Class
        _Producto.IDCompania = ProductoImportacion.IDCompania
        _Producto.IDProducto = ProductoImportacion.IDProducto
        _Producto.IDTipoProducto = ProductoImportacion.IDTipoProducto
        _Producto.IDDivisionProducto = ProductoImportacion.IDDivisionProducto
        _Producto.IDGrupoProducto = ProductoImportacion.IDGrupoProducto
        _Producto.IDFamiliaProducto = ProductoImportacion.IDFamiliaProducto
        _Producto.IDLineaVenta = ProductoImportacion.IDLineaVenta
        _Producto.IDUnidadProducto = ProductoImportacion.IDUnidadProducto
        _Producto.IDDefinicionAlmacenaje = ProductoImportacion.IDDefinicionAlmacenaje
        _Producto.IDCaducidad = ProductoImportacion.IDCaducidad
        _Producto.IDRotacionABC = ProductoImportacion.IDRotacionABC
        _Producto.IDUnidadCubicacion = ProductoImportacion.IDUnidadCubicacion
        _Producto.Nombre = ProductoImportacion.Nombre
        _Producto.Peso = ProductoImportacion.Peso
        _Producto.Largo = ProductoImportacion.Largo
        _Producto.Ancho = ProductoImportacion.Ancho
        _Producto.Alto = ProductoImportacion.Alto
        _Producto.Volumen = ProductoImportacion.Volumen
        _Producto.CostoUnitario = ProductoImportacion.CostoUnitario
        _Producto.CostoAlmacen = ProductoImportacion.CostoAlmacen
        _Producto.PesoPieza = ProductoImportacion.PesoPieza
        _Producto.LargoPieza = ProductoImportacion.LargoPieza
        _Producto.AnchoPieza = ProductoImportacion.AnchoPieza
        _Producto.AltoPieza = ProductoImportacion.AltoPieza
        _Producto.VolumenPieza = ProductoImportacion.VolumenPieza
        _Producto.EAN13 = ProductoImportacion.EAN13
        _Producto.UPC128 = ProductoImportacion.UPC128
        _Producto.DUN14 = ProductoImportacion.DUN14
        _Producto.SeEmpaca = ProductoImportacion.SeEmpaca
        _Producto.Etiqueta = ProductoImportacion.Etiqueta
        _Producto.Leyenda = ProductoImportacion.Leyenda
        _Producto.Observacion = ProductoImportacion.Observacion
        _Producto.Nota1 = ProductoImportacion.Nota1
        _Producto.Nota2 = ProductoImportacion.Nota2
        ' Catches both a null and an empty ProductoActivo, because String = Nothing is also true
        ' for "". Either one becomes "SI".
        _Producto.ProductoActivo = IIf(ProductoImportacion.ProductoActivo = Nothing, "SI", ProductoImportacion.ProductoActivo)
        ' UCase makes the letter case-insensitive, so "a" adds just like "A".
        Select Case UCase(ProductoImportacion.IDTipoAfectacion)
            Case "A"
                _AgregaProducto(_Producto, ProductoImportacion)
            Case "B"
                _EliminaProducto(_Producto)
            Case "C"
                _ModificaProducto(_Producto, ProductoImportacion)
        End Select
        _Producto = Nothing
    End Sub
    ''' <summary>
    ''' Records in the import link table which catalog ID now stands for an external classification
    ''' code. The link row is keyed by the external _ID and gets IDWUC, the name, the state
    ''' ImportadoExportado and the run's _FechaHora. The object is late-bound through Object. Only
    ''' TipoProducto also writes IDClase and uses Modifica(True); the other four use Modifica().
    ''' </summary>
    Private Sub _ModificaClasificacionImportacion(ByVal _ID As String, ByVal _IDClaseTipoProducto As Integer, ByVal _Nombre As String, ByVal _IDWUC As Integer, _
    ByVal _TipoClasificacion As Integer)
        Dim _ClasifImportacion As Object
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.TipoProductoImportacion)
                _ClasifImportacion.IDClase = _IDClaseTipoProducto
            Case TipoClasificacion.DivisionProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.DivisionProductoImportacion)
            Case TipoClasificacion.GrupoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.GrupoProductoImportacion)
            Case TipoClasificacion.FamiliaProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.FamiliaProductoImportacion)
            Case TipoClasificacion.LineaVenta
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.LineaVentaImportacion)
        End Select
        _ClasifImportacion.ID = _ID
        _ClasifImportacion.Nombre = _Nombre
        _ClasifImportacion.IDWUC = _IDWUC
        _ClasifImportacion.IDEstadoInterfaz = EstadoInterfaz.ImportadoExportado
        _ClasifImportacion.FechaHora = _FechaHora
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _ClasifImportacion.Modifica(True)
            Case TipoClasificacion.DivisionProducto, _
            TipoClasificacion.GrupoProducto, _
            TipoClasificacion.FamiliaProducto, _
            TipoClasificacion.LineaVenta
                _ClasifImportacion.Modifica()
        End Select
        ' A failure here is logged and left in _Err. _AgregaClasificacion then leaves the
        ' product's field unchanged even though the catalog row was already created.
        If _ClasifImportacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _ClasifImportacion.Err
            _ErrorStr = _ClasifImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _ClasifImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Creates a new catalog entry for an external classification code that has no usable mapping,
    ''' links it back, and points the product at it. _ID_C starts each call at 0, so the Nothing
    ''' test holds and the new key is Maximo + 1. Example: GrupoProducto with a maximum of 41 gets
    ''' the new ID 42, and the GrupoProductoImportacion row for the external code gets IDWUC 42.
    ''' </summary>
    Private Sub _AgregaClasificacion _
    (ByVal _ID As String, ByVal _IDClaseTipoProducto As Integer, ByVal _Nombre As String, ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByVal _TipoClasificacion As Integer)
        Dim _ID_C As Integer
        Dim _Clasificacion As Object
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _Clasificacion = New TipoProducto_Class
            Case TipoClasificacion.DivisionProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
            Case TipoClasificacion.GrupoProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
            Case TipoClasificacion.FamiliaProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
            Case TipoClasificacion.LineaVenta
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
        End Select
        If _ID_C = Nothing Then
            _ID_C = _Clasificacion.Maximo + 1
        End If
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                ' TipoProducto has its own key property and needs the class ID read from the link
                ' row; the generic entities use ID.
                _Clasificacion.IDTipoProducto = _ID_C
                _Clasificacion.IDClaseTipoProducto = _IDClaseTipoProducto

            Case TipoClasificacion.DivisionProducto, _
            TipoClasificacion.GrupoProducto, _
            TipoClasificacion.FamiliaProducto, _
            TipoClasificacion.LineaVenta
                _Clasificacion.ID = _ID_C
        End Select
        _Clasificacion.Nombre = _Nombre
        _Clasificacion.Agrega()
        ' The product field is rewritten only after both the catalog insert and the link update
        ' succeed. Later rows with the same external code then map directly through the link's
        ' IDWUC.
        If _Clasificacion.Err = False Then
            _ModificaClasificacionImportacion(_ID, _IDClaseTipoProducto, _Nombre, _ID_C, _TipoClasificacion)
            If Not _Err Then
                Select Case _TipoClasificacion
                    Case TipoClasificacion.TipoProducto
                        ProductoImportacion.IDTipoProducto = _ID_C
                    Case TipoClasificacion.DivisionProducto
                        ProductoImportacion.IDDivisionProducto = _ID_C
                    Case TipoClasificacion.GrupoProducto
                        ProductoImportacion.IDGrupoProducto = _ID_C
                    Case TipoClasificacion.FamiliaProducto
                        ProductoImportacion.IDFamiliaProducto = _ID_C
                    Case TipoClasificacion.LineaVenta
                        ProductoImportacion.IDLineaVenta = _ID_C
                End Select
            End If
        Else
            _Err = _Clasificacion.Err
            _ErrorStr = _Clasificacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _Clasificacion = Nothing
    End Sub
    ''' <summary>
    ''' Loads the link row for an external code and returns its Nombre and IDWUC, plus IDClase for
    ''' TipoProducto only, through the ByRef parameters. On a failed load the outputs keep their
    ''' incoming values, and _Err is set and logged.
    ''' </summary>
    Private Sub _DatosClasificacionImportacion(ByVal _ID As String, ByVal _TipoClasificacion As Integer, _
    ByRef _IDClase As Integer, ByRef _Nombre As String, ByRef _IDWUC As Integer)
        Dim _ClasifImportacion As Object
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.TipoProductoImportacion)
            Case TipoClasificacion.DivisionProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.DivisionProductoImportacion)
            Case TipoClasificacion.GrupoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.GrupoProductoImportacion)
            Case TipoClasificacion.FamiliaProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.FamiliaProductoImportacion)
            Case TipoClasificacion.LineaVenta
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.LineaVentaImportacion)
        End Select
        _ClasifImportacion.ID = _ID
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _ClasifImportacion.SeleccionaProceso(True)
            Case TipoClasificacion.DivisionProducto, _
            TipoClasificacion.GrupoProducto, _
            TipoClasificacion.FamiliaProducto, _
            TipoClasificacion.LineaVenta
                _ClasifImportacion.SeleccionaProceso()
        End Select
        If _ClasifImportacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _TipoClasificacion = TipoClasificacion.TipoProducto Then
                _IDClase = _ClasifImportacion.IDClase
            End If
            _Nombre = _ClasifImportacion.Nombre
            _IDWUC = _ClasifImportacion.IDWUC
        Else
            _Err = _ClasifImportacion.Err
            _ErrorStr = _ClasifImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _ClasifImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Counts link rows with the given external key. A missing link row is treated as an error, not
    ''' just False: _Err is set with a message naming the link table. The product row then fails as
    ''' ErrorImportacionExportacion and is retried on the next run, once the link row exists.
    ''' </summary>
    Private Function _ExisteClasificacionImportacion _
    (ByVal _ID As String, ByVal _TipoClasificacion As Integer) As Boolean
        Dim _Cuenta As Double
        Dim _ClasifImportacion As Object
        _ExisteClasificacionImportacion = False
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.TipoProductoImportacion)
            Case TipoClasificacion.DivisionProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.DivisionProductoImportacion)
            Case TipoClasificacion.GrupoProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.GrupoProductoImportacion)
            Case TipoClasificacion.FamiliaProducto
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.FamiliaProductoImportacion)
            Case TipoClasificacion.LineaVenta
                _ClasifImportacion = New EntidadImportacionABC_Class(EntidadImportacionABC_Class.Entidad.LineaVentaImportacion)
        End Select
        _ClasifImportacion.ID = _ID
        _Cuenta = _ClasifImportacion.CuentaPorCondicion(EntidadImportacionABC_Class.OpcionCuenta.CuentaPorLlave)
        If _ClasifImportacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _Cuenta > 0 Then
                _ExisteClasificacionImportacion = True
            Else
                _Err = True
                Select Case _TipoClasificacion
                    Case TipoClasificacion.TipoProducto
                        _ErrorStr = "No existe el tipo de producto en TipoProductoImportacion"
                    Case TipoClasificacion.DivisionProducto
                        _ErrorStr = "No existe la division de producto en DivisionProductoImportacion"
                    Case TipoClasificacion.GrupoProducto
                        _ErrorStr = "No existe el grupo de producto en GrupoProductoImportacion"
                    Case TipoClasificacion.FamiliaProducto
                        _ErrorStr = "No existe la familia de producto en FamiliaProductoImportacion"
                    Case TipoClasificacion.LineaVenta
                        _ErrorStr = "No existe la linea de venta en LineaVentaImportacion"
                End Select
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
            End If
        Else
            _Err = _ClasifImportacion.Err
            _ErrorStr = _ClasifImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _ClasifImportacion = Nothing
    End Function
    ''' <summary>
    ''' Resolves an external classification code through its link row. Example: a row arrives with
    ''' IDDivisionProducto 7, and 7 is not in DivisionProducto. If DivisionProductoImportacion row 7
    ''' has IDWUC 12 and division 12 exists, the product gets 12. If IDWUC is 0, or 12 no longer
    ''' exists, a new division is created and row 7 is relinked to it.
    ''' </summary>
    Private Sub _RevisaClasificacionImportacion _
    (ByVal _ID As String, ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByVal _TipoClasificacion As Integer)
        Dim _IDClase As Integer
        Dim _Nombre As String
        Dim _IDWUC As Integer
        If _ExisteClasificacionImportacion(_ID, _TipoClasificacion) Then
            _DatosClasificacionImportacion(_ID, _TipoClasificacion, _IDClase, _
            _Nombre, _IDWUC)
            If Not _Err Then
                ' An IDWUC of 0 means the code was never mapped. A nonzero IDWUC missing from the
                ' catalog is replaced the same way, by creating a fresh entry.
                If _IDWUC <> Nothing Then
                    If _ExisteID(_IDWUC, _TipoClasificacion) Then
                        Select Case _TipoClasificacion
                            Case TipoClasificacion.TipoProducto
                                ProductoImportacion.IDTipoProducto = _IDWUC
                            Case TipoClasificacion.DivisionProducto
                                ProductoImportacion.IDDivisionProducto = _IDWUC
                            Case TipoClasificacion.GrupoProducto
                                ProductoImportacion.IDGrupoProducto = _IDWUC
                            Case TipoClasificacion.FamiliaProducto
                                ProductoImportacion.IDFamiliaProducto = _IDWUC
                            Case TipoClasificacion.LineaVenta
                                ProductoImportacion.IDLineaVenta = _IDWUC
                        End Select
                    Else
                        _AgregaClasificacion _
                        (_ID, _IDClase, _Nombre, ProductoImportacion, _TipoClasificacion)
                    End If
                Else
                    _AgregaClasificacion _
                    (_ID, _IDClase, _Nombre, ProductoImportacion, _TipoClasificacion)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reports whether the catalog itself holds a row with this key: a count above zero means True.
    ''' When the count fails, the result is False with _Err set and logged.
    ''' </summary>
    Private Function _ExisteID(ByVal _ID As Integer, _
    ByVal _TipoClasificacion As Integer) As Boolean
        Dim _Cuenta As Double
        Dim _Clasificacion As Object
        Dim _Existe As Boolean = False
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _Clasificacion = New TipoProducto_Class
            Case TipoClasificacion.DivisionProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
            Case TipoClasificacion.GrupoProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
            Case TipoClasificacion.FamiliaProducto
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
            Case TipoClasificacion.LineaVenta
                _Clasificacion = New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
        End Select
        Select Case _TipoClasificacion
            Case TipoClasificacion.TipoProducto
                _Clasificacion.IDTipoProducto = _ID
                _Cuenta = _Clasificacion.CuentaPorCondicion(TipoProducto_Class.OpcionCuenta.CuentaPorLlave)
            Case TipoClasificacion.DivisionProducto, _
            TipoClasificacion.GrupoProducto, _
            TipoClasificacion.FamiliaProducto, _
            TipoClasificacion.LineaVenta
                _Clasificacion.ID = _ID
                _Cuenta = _Clasificacion.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        End Select
        If _Clasificacion.Err = False Then
            _Err = False
            _ErrorStr = Nothing
            If _Cuenta > 0 Then
                _Existe = True
            End If
        Else
            _Err = _Clasificacion.Err
            _ErrorStr = _Clasificacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _Clasificacion = Nothing
        Return _Existe
    End Function
    ''' <summary>
    ''' Decides whether a product's classification value can be used as it is. -1 means absent and
    ''' is skipped. A value already present in the catalog is kept. Anything else is treated as an
    ''' external code and resolved through _RevisaClasificacionImportacion, which may rewrite the
    ''' field on ProductoImportacion.
    ''' </summary>
    Private Sub _ValidaID(ByVal ProductoImportacion As ProductoImportacion_Class, _
    ByVal _TipoClasificacion As Integer)
        Dim _ID As Integer
        Dim _CadenaNumerica As String
        Try
            Select Case _TipoClasificacion
                Case TipoClasificacion.TipoProducto
                    ' Assigning the field to an Integer can throw when the value does not convert,
                    ' for example a non-numeric code. The Catch handles that case.
                    _ID = ProductoImportacion.IDTipoProducto
                Case TipoClasificacion.DivisionProducto
                    _ID = ProductoImportacion.IDDivisionProducto
                Case TipoClasificacion.GrupoProducto
                    _ID = ProductoImportacion.IDGrupoProducto
                Case TipoClasificacion.FamiliaProducto
                    _ID = ProductoImportacion.IDFamiliaProducto
                Case TipoClasificacion.LineaVenta
                    _ID = ProductoImportacion.IDLineaVenta
            End Select
            If _ID <> -1 Then
                If Not _ExisteID(_ID, _TipoClasificacion) Then
                    _RevisaClasificacionImportacion(_ID, ProductoImportacion, _TipoClasificacion)
                End If
            End If
        Catch e As Exception
            Select Case _TipoClasificacion
                Case TipoClasificacion.TipoProducto
                    _CadenaNumerica = ProductoImportacion.IDTipoProducto
                Case TipoClasificacion.DivisionProducto
                    _CadenaNumerica = ProductoImportacion.IDDivisionProducto
                Case TipoClasificacion.GrupoProducto
                    _CadenaNumerica = ProductoImportacion.IDGrupoProducto
                Case TipoClasificacion.FamiliaProducto
                    _CadenaNumerica = ProductoImportacion.IDFamiliaProducto
                Case TipoClasificacion.LineaVenta
                    _CadenaNumerica = ProductoImportacion.IDLineaVenta
            End Select
            ' The sentinel is compared as the string "-1" here, matching how it reads after
            ' conversion to text.
            If _CadenaNumerica <> "-1" Then
                _RevisaClasificacionImportacion(_CadenaNumerica, _
                ProductoImportacion, _TipoClasificacion)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs the pipeline for one staging row and always ends by stamping it. Company and
    ''' classification existence checks come first. Next, each classification value is mapped to a
    ''' catalog ID, which may rewrite fields on ProductoImportacion. Then the texts are normalised,
    ''' and only after that is the product registered. Any failure stops the chain, and the _Err it
    ''' leaves decides the stamp.
    ''' </summary>
    Private Sub _ValidaProductoImportacion(ByVal ProductoImportacion As ProductoImportacion_Class)
        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, _
        "---> Compañia: " & ProductoImportacion.IDCompania & _
        ", Producto: " & ProductoImportacion.IDProducto & _
        ", Afectacion: " & ProductoImportacion.IDTipoAfectacion)
        If _ExisteCompania(ProductoImportacion.IDCompania, TipoIntercambio.CatalogoProductoImportacion) Then
            ' The trimmed ID is the one used for the catalog and for the final stamp.
            ProductoImportacion.IDProducto = ProductoImportacion.IDProducto.Trim
            If _ExisteTipoProducto(ProductoImportacion.IDTipoProducto, TipoIntercambio.CatalogoProductoImportacion) Then
                If _ExisteEntidadABC(ProductoImportacion.IDDivisionProducto, "DivisionProducto", TipoIntercambio.CatalogoProductoImportacion) Then
                    If _ExisteEntidadABC(ProductoImportacion.IDGrupoProducto, "GrupoProducto", TipoIntercambio.CatalogoProductoImportacion) Then
                        If _ExisteEntidadABC(ProductoImportacion.IDFamiliaProducto, "FamiliaProducto", TipoIntercambio.CatalogoProductoImportacion) Then
                            If _ExisteEntidadABC(ProductoImportacion.IDLineaVenta, "LineaVenta", TipoIntercambio.CatalogoProductoImportacion) Then
                                ' Mapping runs in the fixed order type, division, group, family,
                                ' sales line, and stops at the first one that sets _Err.
                                _ValidaID(ProductoImportacion, TipoClasificacion.TipoProducto)
                                If Not _Err Then
                                    _ValidaID(ProductoImportacion, TipoClasificacion.DivisionProducto)
                                    If Not _Err Then
                                        _ValidaID(ProductoImportacion, TipoClasificacion.GrupoProducto)
                                        If Not _Err Then
                                            _ValidaID(ProductoImportacion, TipoClasificacion.FamiliaProducto)
                                            If Not _Err Then
                                                _ValidaID(ProductoImportacion, TipoClasificacion.LineaVenta)
                                                If Not _Err Then
                                                    ' An empty name does not fail the row: it is
                                                    ' replaced with "Por Definir" and the gap is logged.
                                                    ' A non-empty name is trimmed and passed through
                                                    ' BuscaEliminaCadena with the apostrophe.
                                                    If ProductoImportacion.Nombre.Trim = Nothing Then
                                                        ProductoImportacion.Nombre = "Por Definir"
                                                        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Falta definir el Nombre")
                                                    Else
                                                        ProductoImportacion.Nombre = BuscaEliminaCadena("'", ProductoImportacion.Nombre.Trim)
                                                    End If
                                                    ' Texts are trimmed and cut to fixed lengths with
                                                    ' Mid from position 1: 2000 characters for Leyenda,
                                                    ' 200 for Observacion and 100 for each note.
                                                    ' Example: a 250-character Observacion keeps its
                                                    ' first 200 characters.
                                                    If ProductoImportacion.Leyenda <> Nothing Then
                                                        ProductoImportacion.Leyenda = Mid(ProductoImportacion.Leyenda.Trim, 1, 2000)
                                                    End If
                                                    If ProductoImportacion.Observacion <> Nothing Then
                                                        ProductoImportacion.Observacion = Mid(BuscaEliminaCadena("'", ProductoImportacion.Observacion.Trim), 1, 200)
                                                    End If
                                                    If ProductoImportacion.Nota1 <> Nothing Then
                                                        ProductoImportacion.Nota1 = Mid(BuscaEliminaCadena("'", ProductoImportacion.Nota1.Trim), 1, 100)
                                                    End If
                                                    If ProductoImportacion.Nota2 <> Nothing Then
                                                        ProductoImportacion.Nota2 = Mid(BuscaEliminaCadena("'", ProductoImportacion.Nota2.Trim), 1, 100)
                                                    End If
                                                    _RegistraProductoImportacion(ProductoImportacion)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Placed after the whole chain so that every row is stamped, whether it was processed,
        ' rejected early or failed part-way.
        _MarcaProductoImportacion(ProductoImportacion.IDCompania, ProductoImportacion.IDProducto, _
        ProductoImportacion.IDTipoAfectacion, ProductoImportacion.FechaHora)
    End Sub
    ''' <summary>
    ''' Reads the pending staging rows and feeds them one by one to _ValidaProductoImportacion,
    ''' stopping at the ValorMaximoProceso limit. A single ProductoImportacion_Class is reused for
    ''' every row, and each field below is reassigned per row. Null IDs become -1, null measures and
    ''' texts become Nothing, SeEmpaca defaults to "NO", and Etiqueta and ProductoActivo default to
    ''' "SI". A failed setting read skips the whole selection.
    ''' </summary>
    Private Sub _DatosProductoImportacion()
        Dim _DatosProductoDS As DataSet
        Dim _DatosProductoDT As DataTable
        Dim _proyecto As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strProyecto").GetValue(0)
        Dim _DBProductoImportacion As New ProductoImportacion_Class
        Dim _Row As Integer = 0
        Dim _ValorMaximo As Long
        ' The setting is converted to Long. Because the limit is tested only after a row is
        ' processed, a value of 0 still lets one row through, since 1 >= 0 then stops the loop.
        _ValorMaximo = _ValorConfiguracionInterfaz("ValorMaximoProceso", TipoIntercambio.CatalogoProductoImportacion)
        If Not _Err Then
            ' Condition state 1 selects only pending rows. That includes the ones
            ' _ReprocesoProductoImportacion has just re-queued.
            _DBProductoImportacion.IDEstadoInterfazCondicion = 1
            _DatosProductoDS = _DBProductoImportacion.Selecciona
            If Not _DBProductoImportacion.Err Then
                ' _Row is still 0 here, so this takes the first table; the same counter is then
                ' reused as the row index.
                _DatosProductoDT = _DatosProductoDS.Tables(_Row)
                If _DatosProductoDT.Rows.Count > 0 Then
                    ' The loop variable itself is not read. Fields come from Rows(_Row), and _Row
                    ' advances once per iteration, so the index walks the rows in step with the
                    ' loop.
                    For Each _DatosProductoDR As DataRow In _DatosProductoDT.Rows
                        _DBProductoImportacion.IDCompania = _DatosProductoDT.Rows(_Row)("IDCompania")
                        _DBProductoImportacion.IDProducto = _DatosProductoDT.Rows(_Row)("IDProducto")
                        _DBProductoImportacion.IDTipoProducto = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDTipoProducto"), -1, _DatosProductoDT.Rows(_Row)("IDTipoProducto"))
                        _DBProductoImportacion.IDDivisionProducto = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDDivisionProducto"), -1, _DatosProductoDT.Rows(_Row)("IDDivisionProducto"))
                        _DBProductoImportacion.IDGrupoProducto = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDGrupoProducto"), -1, _DatosProductoDT.Rows(_Row)("IDGrupoProducto"))
                        _DBProductoImportacion.IDFamiliaProducto = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDFamiliaProducto"), -1, _DatosProductoDT.Rows(_Row)("IDFamiliaProducto"))
                        _DBProductoImportacion.IDLineaVenta = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDLineaVenta"), -1, _DatosProductoDT.Rows(_Row)("IDLineaVenta"))
                        ' For the SERVICIAL project, a null IDUnidadProducto is derived from Nota1
                        ' through ObtieneIDUnidadProductoCMR. It stays -1 only when both columns
                        ' are null. Other projects use the plain null-to--1 mapping.
                        If _proyecto = "SERVICIAL" Then
                            If _DatosProductoDT.Rows(_Row).IsNull("IDUnidadProducto") Then
                                If _DatosProductoDT.Rows(_Row).IsNull("Nota1") Then
                                    _DBProductoImportacion.IDUnidadProducto = -1
                                Else
                                    _DBProductoImportacion.IDUnidadProducto = ObtieneIDUnidadProductoCMR(_DatosProductoDT.Rows(_Row).Item("Nota1"))
                                End If
                            Else
                                _DBProductoImportacion.IDUnidadProducto = _DatosProductoDT.Rows(_Row)("IDUnidadProducto")
                            End If
                        Else
                            _DBProductoImportacion.IDUnidadProducto = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDUnidadProducto"), -1, _DatosProductoDT.Rows(_Row)("IDUnidadProducto"))
                        End If
                        _DBProductoImportacion.IDDefinicionAlmacenaje = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDDefinicionAlmacenaje"), -1, _DatosProductoDT.Rows(_Row)("IDDefinicionAlmacenaje"))
                        _DBProductoImportacion.IDCaducidad = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDCaducidad"), -1, _DatosProductoDT.Rows(_Row)("IDCaducidad"))
                        _DBProductoImportacion.IDRotacionABC = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDRotacionABC"), -1, _DatosProductoDT.Rows(_Row)("IDRotacionABC"))
                        _DBProductoImportacion.IDUnidadCubicacion = IIf(_DatosProductoDT.Rows(_Row).IsNull("IDUnidadCubicacion"), -1, _DatosProductoDT.Rows(_Row)("IDUnidadCubicacion"))
                        _DBProductoImportacion.Nombre = _DatosProductoDT.Rows(_Row)("Nombre")
                        _DBProductoImportacion.Peso = IIf(_DatosProductoDT.Rows(_Row).IsNull("Peso"), Nothing, _DatosProductoDT.Rows(_Row)("Peso"))
                        _DBProductoImportacion.Largo = IIf(_DatosProductoDT.Rows(_Row).IsNull("Largo"), Nothing, _DatosProductoDT.Rows(_Row)("Largo"))
                        _DBProductoImportacion.Ancho = IIf(_DatosProductoDT.Rows(_Row).IsNull("Ancho"), Nothing, _DatosProductoDT.Rows(_Row)("Ancho"))
                        _DBProductoImportacion.Alto = IIf(_DatosProductoDT.Rows(_Row).IsNull("Alto"), Nothing, _DatosProductoDT.Rows(_Row)("Alto"))
                        _DBProductoImportacion.Volumen = IIf(_DatosProductoDT.Rows(_Row).IsNull("Volumen"), Nothing, _DatosProductoDT.Rows(_Row)("Volumen"))
                        _DBProductoImportacion.CostoUnitario = IIf(_DatosProductoDT.Rows(_Row).IsNull("CostoUnitario"), Nothing, _DatosProductoDT.Rows(_Row)("CostoUnitario"))
                        _DBProductoImportacion.CostoAlmacen = IIf(_DatosProductoDT.Rows(_Row).IsNull("CostoAlmacen"), Nothing, _DatosProductoDT.Rows(_Row)("CostoAlmacen"))
                        _DBProductoImportacion.PesoPieza = IIf(_DatosProductoDT.Rows(_Row).IsNull("PesoPieza"), Nothing, _DatosProductoDT.Rows(_Row)("PesoPieza"))
                        _DBProductoImportacion.LargoPieza = IIf(_DatosProductoDT.Rows(_Row).IsNull("LargoPieza"), Nothing, _DatosProductoDT.Rows(_Row)("LargoPieza"))
                        _DBProductoImportacion.AnchoPieza = IIf(_DatosProductoDT.Rows(_Row).IsNull("AnchoPieza"), Nothing, _DatosProductoDT.Rows(_Row)("AnchoPieza"))
                        _DBProductoImportacion.AltoPieza = IIf(_DatosProductoDT.Rows(_Row).IsNull("AltoPieza"), Nothing, _DatosProductoDT.Rows(_Row)("AltoPieza"))
                        _DBProductoImportacion.VolumenPieza = IIf(_DatosProductoDT.Rows(_Row).IsNull("VolumenPieza"), Nothing, _DatosProductoDT.Rows(_Row)("VolumenPieza"))
                        _DBProductoImportacion.EAN13 = IIf(_DatosProductoDT.Rows(_Row).IsNull("EAN13"), Nothing, _DatosProductoDT.Rows(_Row)("EAN13"))
                        _DBProductoImportacion.UPC128 = IIf(_DatosProductoDT.Rows(_Row).IsNull("UPC128"), Nothing, _DatosProductoDT.Rows(_Row)("UPC128"))
                        _DBProductoImportacion.DUN14 = IIf(_DatosProductoDT.Rows(_Row).IsNull("DUN14"), Nothing, _DatosProductoDT.Rows(_Row)("DUN14"))
                        ' SERVICIAL rows always get SeEmpaca "NO" without reading the column;
                        ' other projects default a null to "NO".
                        If _proyecto <> "SERVICIAL" Then
                            _DBProductoImportacion.SeEmpaca = IIf(_DatosProductoDT.Rows(_Row).IsNull("SeEmpaca"), "NO", _DatosProductoDT.Rows(_Row)("SeEmpaca"))
                        Else
                            _DBProductoImportacion.SeEmpaca = "NO"
                        End If
                        _DBProductoImportacion.Etiqueta = IIf(_DatosProductoDT.Rows(_Row).IsNull("Etiqueta"), "SI", _DatosProductoDT.Rows(_Row)("Etiqueta"))
                        _DBProductoImportacion.Leyenda = IIf(_DatosProductoDT.Rows(_Row).IsNull("Leyenda"), Nothing, _DatosProductoDT.Rows(_Row)("Leyenda"))
                        _DBProductoImportacion.Observacion = IIf(_DatosProductoDT.Rows(_Row).IsNull("Observacion"), Nothing, _DatosProductoDT.Rows(_Row)("Observacion"))
                        _DBProductoImportacion.Nota1 = IIf(_DatosProductoDT.Rows(_Row).IsNull("Nota1"), Nothing, _DatosProductoDT.Rows(_Row)("Nota1"))
                        _DBProductoImportacion.Nota2 = IIf(_DatosProductoDT.Rows(_Row).IsNull("Nota2"), Nothing, _DatosProductoDT.Rows(_Row)("Nota2"))
                        _DBProductoImportacion.IDTipoAfectacion = _DatosProductoDT.Rows(_Row)("IDTipoAfectacion")
                        ' The DateTime column becomes FechaHora, which _MarcaProductoImportacion
                        ' uses to build the window that finds this row again.
                        _DBProductoImportacion.FechaHora = _DatosProductoDT.Rows(_Row)("DateTime")
                        _DBProductoImportacion.ProductoActivo = IIf(_DatosProductoDT.Rows(_Row).IsNull("ProductoActivo"), "SI", _DatosProductoDT.Rows(_Row)("ProductoActivo"))
                        _ValidaProductoImportacion(_DBProductoImportacion)
                        _Row += 1
                        ' The limit is tested after the increment with >=, so ValorMaximoProceso =
                        ' 100 lets 100 rows through before stopping.
                        If _Row >= _ValorMaximo Then
                            _Err = True
                            _ErrorStr = "Se llego al maximo numero de registros a procesar que son " & _ValorMaximo.ToString & ". Ejecute de nuevo la interfaz"
                            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
                            Exit For
                        End If
                    Next
                Else
                    ' An empty selection is reported as an error, so the log shows why nothing was
                    ' processed.
                    _Err = True
                    _ErrorStr = "No hay productos para importar en la entidad ProductoImportacion"
                    _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
                End If
            Else
                _Err = _DBProductoImportacion.Err
                _ErrorStr = _DBProductoImportacion.ErrorStr
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
            End If
        End If
        ' Both the data set and the table are disposed on every path, including when the selection
        ' never ran.
        If Not _DatosProductoDS Is Nothing Then
            _DatosProductoDS.Dispose()
            _DatosProductoDS = Nothing
        End If
        If Not _DatosProductoDT Is Nothing Then
            _DatosProductoDT.Dispose()
            _DatosProductoDT = Nothing
        End If
        _DBProductoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Makes sure the ABC rotation catalog has the generic row with key -1, with ConteoXCiclo,
    ''' Dispersion and Trabajo of 1 and mnemonic "GEN". The key set before the count stays on the
    ''' object, so Agrega inserts the row under -1. A product that still carries -1 after the
    ''' defaults then refers to an existing row. An existing row is left as it is.
    ''' </summary>
    Private Sub _ValidaRotacionABC()
        Dim _ROTACIONABCID As Integer = -1
        Dim _NOMBRE As String = "Génerico"
        Dim _CONTEOXCICLO As Integer = 1
        Dim _DISPERSION As Integer = 1
        Dim _TRABAJO As Integer = 1
        Dim _NMONICO As String = "GEN"
        Dim _DBRotacionABC As New RotacionABC_Class
        Dim _Cuenta As Double
        _DBRotacionABC.IDRotacionABC = _ROTACIONABCID
        _Cuenta = _DBRotacionABC.CuentaPorCondicion(RotacionABC_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBRotacionABC.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBRotacionABC.Nombre = _NOMBRE
                _DBRotacionABC.ConteoXCiclo = _CONTEOXCICLO
                _DBRotacionABC.Dispersion = _DISPERSION
                _DBRotacionABC.Trabajo = _TRABAJO
                _DBRotacionABC.Nmonico = _NMONICO
                _DBRotacionABC.Agrega()
                If Not _DBRotacionABC.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBRotacionABC.Err
                    _ErrorStr = _DBRotacionABC.ErrorStr
                End If
            End If
        Else
            _Err = _DBRotacionABC.Err
            _ErrorStr = _DBRotacionABC.ErrorStr
        End If
        _DBRotacionABC = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for expiry: key -1 with 100 re-analysis days and 100 expiry days, added only
    ''' when no row with that key exists.
    ''' </summary>
    Private Sub _ValidaCaducidad()
        Dim _CADUCIDADID As Integer = -1
        Dim _DIASREANALISIS As Integer = 100
        Dim _DIASCADUCIDAD As Integer = 100
        Dim _DBCaducidad As New Caducidad_Class
        Dim _Cuenta As Double
        _DBCaducidad.IDCaducidad = _CADUCIDADID
        _Cuenta = _DBCaducidad.CuentaPorCondicion(Caducidad_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBCaducidad.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBCaducidad.DiasReanalisis = _DIASREANALISIS
                _DBCaducidad.DiasCaducidad = _DIASCADUCIDAD
                _DBCaducidad.Agrega()
                If Not _DBCaducidad.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBCaducidad.Err
                    _ErrorStr = _DBCaducidad.ErrorStr
                End If
            End If
        Else
            _Err = _DBCaducidad.Err
            _ErrorStr = _DBCaducidad.ErrorStr
        End If
        _DBCaducidad = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for storage definition: key -1, class 1 and the generic name. The class is held
    ''' in a String local and converted when assigned.
    ''' </summary>
    Private Sub _ValidaDefinicionAlmacenaje()
        Dim _DEFINICIONALMACENAJEID As Integer = -1
        Dim _CLASEDEFINICIONALMACENAJEID As String = 1
        Dim _NOMBRE As String = "Génerico"
        Dim _DBDefinicionAlmacenaje As New DefinicionAlmacenaje_Class
        Dim _Cuenta As Double
        _DBDefinicionAlmacenaje.IDDefinicionAlmacenaje = _DEFINICIONALMACENAJEID
        _Cuenta = _DBDefinicionAlmacenaje.CuentaPorCondicion(DefinicionAlmacenaje_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBDefinicionAlmacenaje.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBDefinicionAlmacenaje.IDClaseDefinicionAlmacenaje = _CLASEDEFINICIONALMACENAJEID
                _DBDefinicionAlmacenaje.Nombre = _NOMBRE
                _DBDefinicionAlmacenaje.Agrega()
                If Not _DBDefinicionAlmacenaje.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBDefinicionAlmacenaje.Err
                    _ErrorStr = _DBDefinicionAlmacenaje.ErrorStr
                End If
            End If
        Else
            _Err = _DBDefinicionAlmacenaje.Err
            _ErrorStr = _DBDefinicionAlmacenaje.ErrorStr
        End If
        _DBDefinicionAlmacenaje = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for product unit: key -1 with "Cj" as both the input and output unit, and both
    ''' warehouse factors set to 1.
    ''' </summary>
    Private Sub _ValidaUnidadProducto()
        Dim _IdUnidadProducto As Integer = -1
        Dim _IDUNIDADMEDIDAINGRESO As String = "Cj"
        Dim _IDUNIDADMEDIDASALIDA As String = "Cj"
        Dim _FACTORINGRESOALMACEN As Double = 1
        Dim _FACTORSALIDAALMACEN As Double = 1
        Dim _DBUnidadProducto As New UnidadProducto_Class
        Dim _Cuenta As Double
        _DBUnidadProducto.IDUnidadProducto = _IdUnidadProducto
        _Cuenta = _DBUnidadProducto.CuentaPorCondicion(UnidadProducto_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBUnidadProducto.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBUnidadProducto.IDUnidadMedidaIngreso = _IDUNIDADMEDIDAINGRESO
                _DBUnidadProducto.IDUnidadMedidaSalida = _IDUNIDADMEDIDASALIDA
                _DBUnidadProducto.FactorIngresoAlmacen = _FACTORINGRESOALMACEN
                _DBUnidadProducto.FactorSalidaAlmacen = _FACTORSALIDAALMACEN
                _DBUnidadProducto.Agrega()
                If Not _DBUnidadProducto.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBUnidadProducto.Err
                    _ErrorStr = _DBUnidadProducto.ErrorStr
                End If
            End If
        Else
            _Err = _DBUnidadProducto.Err
            _ErrorStr = _DBUnidadProducto.ErrorStr
        End If
        _DBUnidadProducto = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for sales line: generic entity with ID -1 and the generic name, created only
    ''' when the key count is zero.
    ''' </summary>
    Private Sub _ValidaLineaVenta()
        Dim _LINEAVENTAID As Integer = -1
        Dim _NOMBRE As String = "Genérico"
        Dim _DBLineaVenta As New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
        Dim _Cuenta As Double
        _DBLineaVenta.ID = _LINEAVENTAID
        _Cuenta = _DBLineaVenta.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBLineaVenta.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBLineaVenta.Nombre = _NOMBRE
                _DBLineaVenta.Agrega()
                If Not _DBLineaVenta.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBLineaVenta.Err
                    _ErrorStr = _DBLineaVenta.ErrorStr
                End If
            End If
        Else
            _Err = _DBLineaVenta.Err
            _ErrorStr = _DBLineaVenta.ErrorStr
        End If
        _DBLineaVenta = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for product family: ID -1, created only if the key is absent.
    ''' </summary>
    Private Sub _ValidaFamiliaProducto()
        Dim _FAMILIAPRODUCTOID As Integer = -1
        Dim _NOMBRE As String = "Genérico"
        Dim _DBFamiliaProducto As New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
        Dim _Cuenta As Double
        _DBFamiliaProducto.ID = _FAMILIAPRODUCTOID
        _Cuenta = _DBFamiliaProducto.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBFamiliaProducto.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBFamiliaProducto.Nombre = _NOMBRE
                _DBFamiliaProducto.Agrega()
                If Not _DBFamiliaProducto.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBFamiliaProducto.Err
                    _ErrorStr = _DBFamiliaProducto.ErrorStr
                End If
            End If
        Else
            _Err = _DBFamiliaProducto.Err
            _ErrorStr = _DBFamiliaProducto.ErrorStr
        End If
        _DBFamiliaProducto = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for product group: ID -1, created only if the key is absent.
    ''' </summary>
    Private Sub _ValidaGrupoProduto()
        Dim _GRUPOPRODUCTOID As Integer = -1
        Dim _NOMBRE As String = "Genérico"
        Dim _DBGrupoProducto As New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
        Dim _Cuenta As Double
        _DBGrupoProducto.ID = _GRUPOPRODUCTOID
        _Cuenta = _DBGrupoProducto.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBGrupoProducto.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBGrupoProducto.Nombre = _NOMBRE
                _DBGrupoProducto.Agrega()
                If Not _DBGrupoProducto.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBGrupoProducto.Err
                    _ErrorStr = _DBGrupoProducto.ErrorStr
                End If
            End If
        Else
            _Err = _DBGrupoProducto.Err
            _ErrorStr = _DBGrupoProducto.ErrorStr
        End If
        _DBGrupoProducto = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for product division: ID -1, created only if the key is absent.
    ''' </summary>
    Private Sub _ValidaDivisionProducto()
        Dim _DIVISIONPRODUCTOID As Integer = -1
        Dim _NOMBRE As String = "Genérico"
        Dim _DBDivisionProducto As New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
        Dim _Cuenta As Double
        _DBDivisionProducto.ID = _DIVISIONPRODUCTOID
        _Cuenta = _DBDivisionProducto.CuentaPorCondicion(EntidadABC_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBDivisionProducto.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBDivisionProducto.Nombre = _NOMBRE
                _DBDivisionProducto.Agrega()
                If Not _DBDivisionProducto.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBDivisionProducto.Err
                    _ErrorStr = _DBDivisionProducto.ErrorStr
                End If
            End If
        Else
            _Err = _DBDivisionProducto.Err
            _ErrorStr = _DBDivisionProducto.ErrorStr
        End If
        _DBDivisionProducto = Nothing
    End Sub
    ''' <summary>
    ''' Same pattern for product type: ID -1 with class 1 and the generic name. The count is done
    ''' through TipoProducto_Class's own key option.
    ''' </summary>
    Private Sub _ValidaTipoProducto()
        Dim _TIPOPRODUCTOID As Integer = -1
        Dim _IDCLASETIPOPRODUCTO As Integer = 1
        Dim _NOMBRE As String = "Genérico"
        Dim _DBTipoProducto As New TipoProducto_Class
        Dim _Cuenta As Double
        _DBTipoProducto.IDTipoProducto = _TIPOPRODUCTOID
        _Cuenta = _DBTipoProducto.CuentaPorCondicion(TipoProducto_Class.OpcionCuenta.CuentaPorLlave)
        If Not _DBTipoProducto.Err Then
            If _Cuenta > 0 Then
                _Err = False
                _ErrorStr = Nothing
            Else
                _DBTipoProducto.IDClaseTipoProducto = _IDCLASETIPOPRODUCTO
                _DBTipoProducto.Nombre = _NOMBRE
                _DBTipoProducto.Agrega()
                If Not _DBTipoProducto.Err Then
                    _Err = False
                    _ErrorStr = Nothing
                Else
                    _Err = _DBTipoProducto.Err
                    _ErrorStr = _DBTipoProducto.ErrorStr
                End If
            End If
        Else
            _Err = _DBTipoProducto.Err
            _ErrorStr = _DBTipoProducto.ErrorStr
        End If
        _DBTipoProducto = Nothing
    End Sub
    ''' <summary>
    ''' Ensures every generic -1 row in a fixed order and stops at the first failure. A failure here
    ''' makes _ControlaProductoImportacion skip the row processing for the whole run.
    ''' </summary>
    Private Sub _ValidaClasificacion()
        _ValidaTipoProducto()
        If Not _Err Then
            _ValidaDivisionProducto()
            If Not _Err Then
                _ValidaGrupoProduto()
                If Not _Err Then
                    _ValidaFamiliaProducto()
                    If Not _Err Then
                        _ValidaLineaVenta()
                        If Not _Err Then
                            _ValidaUnidadProducto()
                            If Not _Err Then
                                _ValidaDefinicionAlmacenaje()
                                If Not _Err Then
                                    _ValidaCaducidad()
                                    If Not _Err Then
                                        _ValidaRotacionABC()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Puts rows that ended in ErrorImportacionExportacion back into state 1, so this run selects
    ''' and retries them. The literal 1 is the same pending state that _DatosProductoImportacion and
    ''' _MarcaProductoImportacion use.
    ''' </summary>
    Private Sub _ReprocesoProductoImportacion()
        Dim _DBProductoImportacion As New ProductoImportacion_Class
        _DBProductoImportacion.IDEstadoInterfaz = 1
        _DBProductoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        _DBProductoImportacion.Modifica(ProductoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not _DBProductoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DBProductoImportacion.Err
            _ErrorStr = _DBProductoImportacion.ErrorStr
        End If
        _DBProductoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Re-queuing comes first so that retries are included in this run's selection. Generic catalog
    ''' rows are ensured before any product is processed. If the re-queue fails, nothing else runs
    ''' and only the error is logged.
    ''' </summary>
    Private Sub _ControlaProductoImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Reproceso anterior//")
        _ReprocesoProductoImportacion()
        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Termina reproceso anterior//")
        If Not _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Inicia la Interfaz//")
            _ValidaClasificacion()
            If Not _Err Then
                _DatosProductoImportacion()
            Else
                _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
            End If
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Termina la Interfaz//")
        Else
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
    End Sub
    ''' <summary>
    ''' Moves old staging rows to Cuarentena using the CancelaProductoAntiguo update. The cutoff is
    ''' the run's _FechaHora minus _DiasRegistroAntiguo days; with 30 configured, it lies 30 days
    ''' before the run time. _DiasRegistroAntiguo must already be set, which CatalogoProducto does
    ''' before calling this.
    ''' </summary>
    Private Sub _CancelaProductoImportacionAntiguo()
        Dim _DBProductoImportacion As New ProductoImportacion_Class
        _DBProductoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        _DBProductoImportacion.FechaHora = RestaDiaAFecha(_FechaHora, _DiasRegistroAntiguo)
        _DBProductoImportacion.Modifica(ProductoImportacion_Class.TipoModificacion.CancelaProductoAntiguo)
        If Not _DBProductoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DBProductoImportacion.Err
            _ErrorStr = _DBProductoImportacion.ErrorStr
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... " & _ErrorStr)
        End If
        _DBProductoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Entry point that starts the log and sends every row in ErrorImportacionExportacion to
    ''' Cuarentena. That is the opposite of _ReprocesoProductoImportacion, which sends such rows
    ''' back to pending. Called before a run, it takes failed rows out of the retry path. Unlike the
    ''' other steps, it logs nothing on failure and only sets _Err.
    ''' </summary>
    Public Sub IniciaInterfazProductoImportacion()
        Dim _DBProductoImportacion As New ProductoImportacion_Class
        _InicializaBitacora(TipoIntercambio.CatalogoProductoImportacion)
        _DBProductoImportacion.IDEstadoInterfaz = EstadoInterfaz.Cuarentena
        _DBProductoImportacion.IDEstadoInterfazCondicion = EstadoInterfaz.ErrorImportacionExportacion
        _DBProductoImportacion.Modifica(ProductoImportacion_Class.TipoModificacion.CondicionEstadoInterfaz)
        If Not _DBProductoImportacion.Err Then
            _Err = False
            _ErrorStr = Nothing
        Else
            _Err = _DBProductoImportacion.Err
            _ErrorStr = _DBProductoImportacion.ErrorStr
        End If
        _DBProductoImportacion = Nothing
    End Sub
    ''' <summary>
    ''' Main entry point for a product import run. It starts the log, reads the age limit and
    ''' cancels old rows, then hands over to _ControlaProductoImportacion.
    ''' </summary>
    Public Sub CatalogoProducto()
        Dim _ConfigInterfaz As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("InterfazConfig").GetValue(0)
        _InicializaBitacora(TipoIntercambio.CatalogoProductoImportacion)
        ' The day count is read first because both the cancellation and its failure message use
        ' it.
        _DiasRegistroAntiguo = _ValorConfiguracionInterfaz("RestaDiasRegistroAntiguo", TipoIntercambio.CatalogoProductoImportacion)
        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Cancela producto antiguo//")
        _CancelaProductoImportacionAntiguo()
        _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "//Termina cancela documento antiguo//")
        ' A failed cancellation is logged but does not stop the run. The re-queue step that
        ' follows clears _Err when it succeeds.
        If _Err Then
            _RegistraBitacora(TipoIntercambio.CatalogoProductoImportacion, "...... Error, no se realizo la cancelacion de productos antiguos de " & _DiasRegistroAntiguo & " dias del dia de hoy hacia atras")
        End If
        _ControlaProductoImportacion()
    End Sub
End Class
