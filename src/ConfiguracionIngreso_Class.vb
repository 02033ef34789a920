' Maps one row of the ConfiguracionIngreso table, identified by bodega, company and receipt type,
' onto properties. It also builds the SQL text that inserts, updates, deletes and lists such rows.
' Every statement goes to the object returned by TipoDB, and that object's Err and ErrorStr are
' copied into this instance after each call. SeleccionaProceso fills the properties from a
' matching per-product configuration when IDProducto is set and such a row exists, and otherwise
' from the receipt-type row read by SeleccionaLlave. Assigning Comando before any call makes every
' ConfiguracionIngreso statement run on the caller's command.
Imports Microsoft.VisualBasic.Strings
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web
''' <summary>
''' Entity for one ConfiguracionIngreso row, keyed by IDBodega, IDCompania and IDTipoIngreso.
''' Several settings are strings whose defaults here are "SI", "NO" or "Ninguno". The Nombre
''' properties are read-only and are filled only by SeleccionaProceso. Each data call overwrites
''' _Err and _ErrorStr.
''' </summary>
Public Class ConfiguracionIngreso_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' The names mirror the search fields listed in ComboBusqueda and the Case labels in
    ''' _SeleccionaBusca; keep the three in step.
    ''' </summary>
    Private Enum TipoBusqueda
        ''' <summary>
        ''' The members take the values 0 to 5 in declaration order. _SeleccionaBusca switches on
        ''' the text held in CampoBusca, not on these values, so renaming a member here does not
        ''' change which filter is applied.
        ''' </summary>
        IDBodega
        Bodega
        IDTipoIngreso
        TipoIngreso
        IDEstadoCalidad
        EstadoCalidad
    End Enum
    ''' <summary>
    ''' Holds whatever command object the caller assigns through Comando. It is passed unchanged as
    ''' the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion is set.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, and only the Comando setter changes it. Each method that builds a
    ''' ConfiguracionIngreso statement reads this flag to choose between the overload that takes
    ''' Comando and the one that does not. CargaComboTipIngreso does not read it. The
    ''' ConfiguracionProductoIngreso instance created during SeleccionaProceso is never given
    ''' Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    ''' <summary>
    ''' First part of the key, written unquoted with ToString, so 12 appears as 12 in the SQL.
    ''' Selecciona and SeleccionaBuscaGeneral treat 0 as no bodega filter, and SeleccionaBusca
    ''' ignores this value entirely.
    ''' </summary>
    Private _IDBodega As Long
    ''' <summary>
    ''' Second part of the key. All three listing queries treat 0 as no company filter. The key
    ''' query, the update and the delete put the value into their WHERE clause as it is.
    ''' </summary>
    Private _IDCompania As Long
    ''' <summary>
    ''' Third part of the key. Only the key query, the update and the delete use it. No listing
    ''' query filters on this property, although SeleccionaBusca can filter on the same column
    ''' through CampoBusca.
    ''' </summary>
    Private _IDTipoIngreso As Integer
    ''' <summary>
    ''' Unlike the other lookup ids, this one is text. Both write methods quote it and double any
    ''' single quotes, and SeleccionaBusca matches it by prefix with LIKE. Every query inner-joins
    ''' it to EstadoCalidad, so a value with no match there keeps the row out of all results.
    ''' </summary>
    Private _IDEstadoCalidad As String
    Private _IDTipoContenedor As Integer
    Private _IDNivelImpresion As Integer
    Private _IDCondicionIngreso As Integer
    Private _IDEtiqueta As Integer
    ''' <summary>
    ''' From here on most settings are strings that the SQL stores as quoted text. The literal
    ''' setting values this class writes or compares are SI, NO, OB and Ninguno. Each write method
    ''' decides per column whether Nothing or an empty string becomes NULL, a default such as 'NO',
    ''' or an empty literal ''.
    ''' </summary>
    Private _AplicaModuloCitas As String
    Private _AplicaModuloPatios As String
    Private _CapturaDoctoEnLinea As String
    Private _TomarIDDoctoOriginal As String
    ''' <summary>
    ''' Integer setting that both write methods send unquoted, so 15 is written as 15. 0 is written
    ''' as 0, with no NULL substitution.
    ''' </summary>
    Private _PorcentajeReciboAdicional As Integer
    Private _GeneraConjuntoEnAduana As String
    Private _SolicitaEstadoCalidad As String
    Private _SolicitaTipoContenedor As String
    Private _SolicitaArmado As String
    Private _SolicitaLoteFabricante As String
    Private _SolicitaLoteProveedor As String
    Private _SolicitaFacturaOriginal As String
    Private _SolicitaFechaFactura As String
    Private _SolicitaFechaCaducidad As String
    Private _SolicitaObservacion As String
    Private _MostrarDatosVerificacion As String
    Private _VerificacionAutomatica As String
    Private _VerificaEstadoCalidad As String
    Private _VerificaLoteFabricante As String
    Private _VerificaLoteProveedor As String
    Private _VerificaLoteInterno As String
    Private _VerificaArmado As String
    Private _VerificaProducto As String
    Private _VerificaFechaCaducidad As String
    Private _UbicacionAutomatica As String
    Private _ConfirmacionAutomatica As String
    Private _PesarProducto As String
    Private _DistribucionIngreso As String
    Private _NuevoLoteArmadoCompleto As String
    Private _NuevoLoteArmadoIncompleto As String
    Private _AplicaPreVerificacion As String
    ''' <summary>
    ''' Stored as NULL when 0. The product path copies the product's value straight in, without that
    ''' conversion.
    ''' </summary>
    Private _DiasCaducidad As Integer
    Private _IngresoConPesos As String
    Private _VerificacionConCajas As String
    Private _LoteDeterminaConjunto As String
    Private _TipoLoteDeterminaConjunto As String
    Private _VerificaFechaFabricacion As String
    Private _AplicaMotivoAjuste As String
    Private _VerificaCantidad As String
    Private _AplicaControlCalidad As String
    ''' <summary>
    ''' Written unquoted by both write methods. A NULL column loads as 0.
    ''' </summary>
    Private _ControlCalidadPorcentaje As Integer
    Private _ControlCalidadIDEstadoCalidad As String
    Private _EnviarAlerta As String
    ''' <summary>
    ''' Integer. _Agrega sends it unquoted, while _Modifica sends it quoted. A NULL column loads as
    ''' 0.
    ''' </summary>
    Private _FactorCaducidad As Integer
    Private _AplicaFactorCaducidad As String
    Private _Preingreso As String
    Private _DesgloseFactura As String
    Private _SolicitaLoteProveedorDetalle As String
    Private _SolicitaLoteFabricanteDetalle As String
    Private _SolicitaFechaCaducidadDetalle As String
    Private _SolicitaEstadoCalidadDetalle As String
    Private _SolicitaCantidadDetalle As String
    ''' <summary>
    ''' Typed Object, while its property is Integer. Before anything is assigned it holds Nothing,
    ''' which the getter converts to 0, so _Agrega writes 0 for an instance that never set it.
    ''' </summary>
    Private _CantidadMaximaRecepcion As Object
    Private _SolicitaPeso As String
    Private _VerificaPeso As String
    Private _ValidaFacturaHist As String
    Private _SolicitaPedimento As String
    Private _SolicitaFechaPedimento As String
    Private _ValidaMes As String
    Private _SolicitaManiobra As String
    Private _RecepcionUnitaria As String
    Private _VerificaCantidadAux As String
    Private _SolicitaCantidadAux As String
    ''' <summary>
    ''' This and the next field hold receipt-type ids as integers. 0 stands for none in both write
    ''' methods, and a NULL column loads as 0.
    ''' </summary>
    Private _IDTipoIngresoImportacion As Integer
    Private _IDTipoIngresoExportacion As Integer
    Private _ReciboCompleto As String
    ''' <summary>
    ''' Backs the VerificaReciboPC column. _Modifica writes it as a plain quoted literal with no
    ''' default, so Nothing is stored as '' rather than 'NO'. A NULL column loads as "NO".
    ''' </summary>
    Private _VerificaRecibo As String
    Private _MuestraProductoRecepcionXPallet As String
    Private _ValidaLoteRecepcion As String
    ''' <summary>
    ''' Each Nombre field is filled from a joined lookup table through an alias such as
    ''' NombreBodega. On the product path _NombreTipoIngreso and _NombreEtiqueta keep whatever they
    ''' held before.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoIngreso As String
    Private _NombreEstadoCalidad As String
    Private _NombreTipoContenedor As String
    Private _NombreNivelImpresion As String
    Private _NombreCondicionIngreso As String
    Private _NombreEtiqueta As String
    ''' <summary>
    ''' Chooses the path SeleccionaProceso takes. It is never written to ConfiguracionIngreso, and
    ''' no query in this class filters on it.
    ''' </summary>
    Private _IDProducto As String
    Private _NombreProducto As String
    Private _NombreControlCalidadEstadoCalidad As String
    Private _IDUbicacionDefault As Integer
    ''' <summary>
    ''' _Agrega writes this unquoted and _Modifica writes it quoted. Only the key query returns it,
    ''' and it is read back without a NULL check, so the column must hold a number for
    ''' SeleccionaProceso to succeed.
    ''' </summary>
    Public Property IDUbicacionDefault() As Integer
        Get
            Return Me._IDUbicacionDefault
        End Get
        Set(ByVal Value As Integer)
            Me._IDUbicacionDefault = Value
        End Set
    End Property
    ''' <summary>
    ''' Both write methods write this as a plain quoted literal with no default, so Nothing is
    ''' stored as ''. Only the key query returns it, and it is loaded without a NULL check.
    ''' </summary>
    Public Property DesgloseFactura() As String
        Get
            Return _DesgloseFactura
        End Get
        Set(ByVal Value As String)
            _DesgloseFactura = Value
        End Set
    End Property
    ''' <summary>
    ''' Backs the PreIngreso column. Unlike most flags, an empty value gets the default 'NO' on both
    ''' insert and update. After a receipt-type load it holds the stored text or "NO", never
    ''' Nothing.
    ''' </summary>
    Public Property Preingreso() As String
        Get
            Return _Preingreso
        End Get
        Set(ByVal Value As String)
            _Preingreso = Value
        End Set
    End Property
    Public Property Comando() As Object
        'Usado para pasarle comando de transaccion
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning Comando, even with Nothing, marks the instance as transactional, and
            ' nothing in this class clears the flag. Every later data call on this instance passes
            ' Comando along.
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' Both SeleccionaProceso paths overwrite this with the value read, so after a load it holds
    ''' what the row reports.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    ''' <summary>
    ''' Like IDBodega, either SeleccionaProceso path overwrites it with the loaded value. The write
    ''' methods and the delete use it unquoted.
    ''' </summary>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    ''' <summary>
    ''' The product path never changes this property, so after SeleccionaProceso it still holds the
    ''' value the caller set.
    ''' </summary>
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngreso = Value
        End Set
    End Property
    ''' <summary>
    ''' On the product path this id and NombreEstadoCalidad are both replaced with the product
    ''' configuration's values.
    ''' </summary>
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    ''' <summary>
    ''' IDTipoContenedor, IDNivelImpresion, IDCondicionIngreso and IDEtiqueta are each inner-joined
    ''' to a lookup table. A value with no matching row hides the configuration from every query,
    ''' including the one SeleccionaProceso uses.
    ''' </summary>
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    ''' <summary>
    ''' Joined to the NivelImpresionEtiqueta table on IDNivelImpresion, not to a table named after
    ''' the property.
    ''' </summary>
    Public Property IDNivelImpresion() As Integer
        Get
            Return _IDNivelImpresion
        End Get
        Set(ByVal Value As Integer)
            _IDNivelImpresion = Value
        End Set
    End Property
    ''' <summary>
    ''' Joined to CondicionIngreso under the alias CoI, because CI already names
    ''' ConfiguracionIngreso in the same query.
    ''' </summary>
    Public Property IDCondicionIngreso() As Integer
        Get
            Return _IDCondicionIngreso
        End Get
        Set(ByVal Value As Integer)
            Me._IDCondicionIngreso = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other lookup ids, this one is not changed by the product path.
    ''' </summary>
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDEtiqueta = Value
        End Set
    End Property
    ''' <summary>
    ''' This and every string setting down to AplicaPreVerificacion are written as plain quoted text
    ''' by both write methods, with no default, so Nothing is stored as ''. Loading reads them back
    ''' without a NULL check.
    ''' </summary>
    Public Property AplicaModuloCitas() As String
        Get
            Return _AplicaModuloCitas
        End Get
        Set(ByVal Value As String)
            _AplicaModuloCitas = Value
        End Set
    End Property
    Public Property AplicaModuloPatios() As String
        Get
            Return _AplicaModuloPatios
        End Get
        Set(ByVal Value As String)
            _AplicaModuloPatios = Value
        End Set
    End Property
    Public Property CapturaDoctoEnLinea() As String
        Get
            Return _CapturaDoctoEnLinea
        End Get
        Set(ByVal Value As String)
            _CapturaDoctoEnLinea = Value
        End Set
    End Property
    Public Property TomarIDDoctoOriginal() As String
        Get
            Return _TomarIDDoctoOriginal
        End Get
        Set(ByVal Value As String)
            _TomarIDDoctoOriginal = Value
        End Set
    End Property
    ''' <summary>
    ''' Integer written unquoted. The product path copies it from the product configuration as well.
    ''' </summary>
    Public Property PorcentajeReciboAdicional() As Integer
        Get
            Return _PorcentajeReciboAdicional
        End Get
        Set(ByVal Value As Integer)
            _PorcentajeReciboAdicional = Value
        End Set
    End Property
    Public Property GeneraConjuntoEnAduana() As String
        Get
            Return _GeneraConjuntoEnAduana
        End Get
        Set(ByVal Value As String)
            _GeneraConjuntoEnAduana = Value
        End Set
    End Property
    ''' <summary>
    ''' The receipt-type path overwrites this from the row with no "OB" check, so the rule that
    ''' keeps "OB" applies only when a product configuration is merged in.
    ''' </summary>
    Public Property SolicitaEstadoCalidad() As String
        Get
            Return _SolicitaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _SolicitaEstadoCalidad = Value
        End Set
    End Property
    Public Property SolicitaTipoContenedor() As String
        Get
            Return _SolicitaTipoContenedor
        End Get
        Set(ByVal Value As String)
            _SolicitaTipoContenedor = Value
        End Set
    End Property
    Public Property SolicitaArmado() As String
        Get
            Return _SolicitaArmado
        End Get
        Set(ByVal Value As String)
            _SolicitaArmado = Value
        End Set
    End Property
    Public Property SolicitaLoteFabricante() As String
        Get
            Return _SolicitaLoteFabricante
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteFabricante = Value
        End Set
    End Property
    Public Property SolicitaLoteProveedor() As String
        Get
            Return _SolicitaLoteProveedor
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteProveedor = Value
        End Set
    End Property
    Public Property SolicitaFacturaOriginal() As String
        Get
            Return _SolicitaFacturaOriginal
        End Get
        Set(ByVal Value As String)
            _SolicitaFacturaOriginal = Value
        End Set
    End Property
    Public Property SolicitaFechaFactura() As String
        Get
            Return _SolicitaFechaFactura
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaFactura = Value
        End Set
    End Property
    Public Property SolicitaFechaCaducidad() As String
        Get
            Return _SolicitaFechaCaducidad
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaCaducidad = Value
        End Set
    End Property
    Public Property SolicitaObservacion() As String
        Get
            Return _SolicitaObservacion
        End Get
        Set(ByVal Value As String)
            _SolicitaObservacion = Value
        End Set
    End Property
    Public Property MostrarDatosVerificacion() As String
        Get
            Return _MostrarDatosVerificacion
        End Get
        Set(ByVal Value As String)
            _MostrarDatosVerificacion = Value
        End Set
    End Property
    Public Property VerificacionAutomatica() As String
        Get
            Return _VerificacionAutomatica
        End Get
        Set(ByVal Value As String)
            _VerificacionAutomatica = Value
        End Set
    End Property
    Public Property VerificaEstadoCalidad() As String
        Get
            Return _VerificaEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _VerificaEstadoCalidad = Value
        End Set
    End Property
    Public Property VerificaLoteFabricante() As String
        Get
            Return _VerificaLoteFabricante
        End Get
        Set(ByVal Value As String)
            _VerificaLoteFabricante = Value
        End Set
    End Property
    Public Property VerificaLoteProveedor() As String
        Get
            Return _VerificaLoteProveedor
        End Get
        Set(ByVal Value As String)
            _VerificaLoteProveedor = Value
        End Set
    End Property
    Public Property VerificaLoteInterno() As String
        Get
            Return _VerificaLoteInterno
        End Get
        Set(ByVal Value As String)
            _VerificaLoteInterno = Value
        End Set
    End Property
    Public Property VerificaArmado() As String
        Get
            Return _VerificaArmado
        End Get
        Set(ByVal Value As String)
            _VerificaArmado = Value
        End Set
    End Property
    Public Property VerificaProducto() As String
        Get
            Return _VerificaProducto
        End Get
        Set(ByVal Value As String)
            _VerificaProducto = Value
        End Set
    End Property
    Public Property VerificaFechaCaducidad() As String
        Get
            Return _VerificaFechaCaducidad
        End Get
        Set(ByVal Value As String)
            _VerificaFechaCaducidad = Value
        End Set
    End Property
    Public Property UbicacionAutomatica() As String
        Get
            Return _UbicacionAutomatica
        End Get
        Set(ByVal Value As String)
            _UbicacionAutomatica = Value
        End Set
    End Property
    Public Property ConfirmacionAutomatica() As String
        Get
            Return _ConfirmacionAutomatica
        End Get
        Set(ByVal Value As String)
            _ConfirmacionAutomatica = Value
        End Set
    End Property
    Public Property PesarProducto() As String
        Get
            Return _PesarProducto
        End Get
        Set(ByVal Value As String)
            _PesarProducto = Value
        End Set
    End Property
    Public Property DistribucionIngreso() As String
        Get
            Return _DistribucionIngreso
        End Get
        Set(ByVal Value As String)
            _DistribucionIngreso = Value
        End Set
    End Property
    Public Property NuevoLoteArmadoCompleto() As String
        Get
            Return _NuevoLoteArmadoCompleto
        End Get
        Set(ByVal Value As String)
            _NuevoLoteArmadoCompleto = Value
        End Set
    End Property
    Public Property NuevoLoteArmadoIncompleto() As String
        Get
            Return _NuevoLoteArmadoIncompleto
        End Get
        Set(ByVal Value As String)
            _NuevoLoteArmadoIncompleto = Value
        End Set
    End Property
    Public Property AplicaPreVerificacion() As String
        Get
            Return _AplicaPreVerificacion
        End Get
        Set(ByVal Value As String)
            _AplicaPreVerificacion = Value
        End Set
    End Property
    Public Property DiasCaducidad() As Integer
        Get
            Return _DiasCaducidad
        End Get
        Set(ByVal Value As Integer)
            _DiasCaducidad = Value
        End Set
    End Property
    Public Property IngresoConPesos() As String
        Get
            Return _IngresoConPesos
        End Get
        Set(ByVal Value As String)
            _IngresoConPesos = Value
        End Set
    End Property
    Public Property VerificacionConCajas() As String
        Get
            Return _VerificacionConCajas
        End Get
        Set(ByVal Value As String)
            _VerificacionConCajas = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain quoted text with no default on both writes. The next setting,
    ''' TipoLoteDeterminaConjunto, is the one of the pair that turns an empty value into NULL.
    ''' </summary>
    Public Property LoteDeterminaConjunto() As String
        Get
            Return _LoteDeterminaConjunto
        End Get
        Set(ByVal Value As String)
            _LoteDeterminaConjunto = Value
        End Set
    End Property
    Public Property TipoLoteDeterminaConjunto() As String
        Get
            Return _TipoLoteDeterminaConjunto
        End Get
        Set(ByVal Value As String)
            _TipoLoteDeterminaConjunto = Value
        End Set
    End Property
    Public Property VerificaFechaFabricacion() As String
        Get
            Return _VerificaFechaFabricacion
        End Get
        Set(ByVal Value As String)
            _VerificaFechaFabricacion = Value
        End Set
    End Property
    Public Property AplicaMotivoAjuste() As String
        Get
            Return _AplicaMotivoAjuste
        End Get
        Set(ByVal Value As String)
            _AplicaMotivoAjuste = Value
        End Set
    End Property
    Public Property AplicaControlCalidad() As String
        Get
            Return _AplicaControlCalidad
        End Get
        Set(ByVal Value As String)
            _AplicaControlCalidad = Value
        End Set
    End Property
    Public Property ControlCalidadPorcentaje() As Integer
        Get
            Return _ControlCalidadPorcentaje
        End Get
        Set(ByVal Value As Integer)
            _ControlCalidadPorcentaje = Value
        End Set
    End Property
    Public Property ControlCalidadIDEstadoCalidad() As String
        Get
            Return _ControlCalidadIDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _ControlCalidadIDEstadoCalidad = Value
        End Set
    End Property
    Public Property VerificaCantidad() As String
        Get
            Return _VerificaCantidad
        End Get
        Set(ByVal Value As String)
            _VerificaCantidad = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike AplicaControlCalidad, which _Modifica writes as 'NO' when empty, an empty
    ''' EnviarAlerta becomes NULL in both write methods.
    ''' </summary>
    Public Property EnviarAlerta() As String
        Get
            Return _EnviarAlerta
        End Get
        Set(ByVal Value As String)
            _EnviarAlerta = Value
        End Set
    End Property
    Public Property FactorCaducidad() As Integer
        Get
            Return _FactorCaducidad
        End Get
        Set(ByVal Value As Integer)
            _FactorCaducidad = Value
        End Set
    End Property
    Public Property AplicaFactorCaducidad() As String
        Get
            Return _AplicaFactorCaducidad
        End Get
        Set(ByVal Value As String)
            _AplicaFactorCaducidad = Value
        End Set
    End Property

    Public Property SolicitaLoteFabricanteDetalle() As String
        Get
            Return _SolicitaLoteFabricanteDetalle
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteFabricanteDetalle = Value
        End Set
    End Property
    Public Property SolicitaLoteProveedorDetalle() As String
        Get
            Return _SolicitaLoteProveedorDetalle
        End Get
        Set(ByVal Value As String)
            _SolicitaLoteProveedorDetalle = Value
        End Set
    End Property
    Public Property SolicitaFechaCaducidadDetalle() As String
        Get
            Return _SolicitaFechaCaducidadDetalle
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaCaducidadDetalle = Value
        End Set
    End Property
    Public Property SolicitaEstadoCalidadDetalle() As String
        Get
            Return _SolicitaEstadoCalidadDetalle
        End Get
        Set(ByVal Value As String)
            _SolicitaEstadoCalidadDetalle = Value
        End Set
    End Property
    Public Property SolicitaCantidadDetalle() As String
        Get
            Return _SolicitaCantidadDetalle
        End Get
        Set(ByVal Value As String)
            _SolicitaCantidadDetalle = Value
        End Set
    End Property
    Public Property CantidadMaximaRecepcion() As Integer
        Get
            Return _CantidadMaximaRecepcion
        End Get
        Set(ByVal Value As Integer)
            _CantidadMaximaRecepcion = Value
        End Set
    End Property
    ''' <summary>
    ''' SolicitaPeso and VerificaPeso are written as plain quoted text with no default, so Nothing
    ''' becomes ''. A NULL column loads as "NO".
    ''' </summary>
    Public Property SolicitaPeso() As String
        Get
            Return _SolicitaPeso
        End Get
        Set(ByVal Value As String)
            _SolicitaPeso = Value
        End Set
    End Property
    Public Property VerificaPeso() As String
        Get
            Return _VerificaPeso
        End Get
        Set(ByVal Value As String)
            _VerificaPeso = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only, because the value comes from a query row, not from the caller. Agrega and
    ''' Modifica never write any Nombre value.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreNivelImpresion() As String
        Get
            Return _NombreNivelImpresion
        End Get
    End Property
    Public ReadOnly Property NombreCondicionIngreso() As String
        Get
            Return _NombreCondicionIngreso
        End Get
    End Property
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' ValidaFacturaHist, SolicitaPedimento, SolicitaFechaPedimento, ValidaMes and SolicitaManiobra
    ''' default to 'NO' on both writes. They are read back without a NULL check, unlike
    ''' RecepcionUnitaria and the two Aux settings, which load NULL as "".
    ''' </summary>
    Public Property ValidaFacturaHist() As String
        Get
            Return _ValidaFacturaHist
        End Get
        Set(ByVal Value As String)
            _ValidaFacturaHist = Value
        End Set
    End Property

    Public Property SolicitaPedimento() As String
        Get
            Return _SolicitaPedimento
        End Get
        Set(ByVal Value As String)
            _SolicitaPedimento = Value
        End Set
    End Property

    Public Property SolicitaFechaPedimento() As String
        Get
            Return _SolicitaFechaPedimento
        End Get
        Set(ByVal Value As String)
            _SolicitaFechaPedimento = Value
        End Set
    End Property

    Public Property ValidaMes() As String
        Get
            Return _ValidaMes
        End Get
        Set(ByVal Value As String)
            _ValidaMes = Value
        End Set
    End Property
    Public Property SolicitaManiobra() As String
        Get
            Return _SolicitaManiobra
        End Get
        Set(ByVal Value As String)
            _SolicitaManiobra = Value
        End Set
    End Property
    Public Property RecepcionUnitaria() As String
        Get
            Return _RecepcionUnitaria
        End Get
        Set(ByVal Value As String)
            _RecepcionUnitaria = Value
        End Set
    End Property

    ''' <summary>
    ''' No query in this class joins this id or the export id to TipoIngreso, so any number is
    ''' stored and read back as it is.
    ''' </summary>
    Public Property IDTipoIngresoImportacion() As Integer
        Get
            Return _IDTipoIngresoImportacion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngresoImportacion = Value
        End Set
    End Property

    Public Property IDTipoIngresoExportacion() As Integer
        Get
            Return _IDTipoIngresoExportacion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoIngresoExportacion = Value
        End Set
    End Property

    Public Property VerificaCantidadAux() As String
        Get
            Return _VerificaCantidadAux
        End Get
        Set(ByVal Value As String)
            _VerificaCantidadAux = Value
        End Set
    End Property

    Public Property SolicitaCantidadAux() As String
        Get
            Return _SolicitaCantidadAux
        End Get
        Set(ByVal Value As String)
            _SolicitaCantidadAux = Value
        End Set
    End Property

    Public Property ReciboCompleto() As String
        Get
            Return _ReciboCompleto
        End Get
        Set(ByVal Value As String)
            _ReciboCompleto = Value
        End Set
    End Property
    Public Property VerificaRecibo() As String
        Get
            Return _VerificaRecibo
        End Get
        Set(ByVal Value As String)
            _VerificaRecibo = Value
        End Set
    End Property
    Public Property MuestraProductoRecepcionXPallet() As String
        Get
            Return _MuestraProductoRecepcionXPallet
        End Get
        Set(ByVal Value As String)
            _MuestraProductoRecepcionXPallet = Value
        End Set
    End Property
    ''' <summary>
    ''' Set only when a product configuration is merged in. The receipt-type path leaves any earlier
    ''' value.
    ''' </summary>
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property
    Public ReadOnly Property NombreControlCalidadEstadoCalidad() As String
        Get
            Return _NombreControlCalidadEstadoCalidad
        End Get
    End Property
    Public Property ValidaLoteRecepcion() As String
        Get
            Return _ValidaLoteRecepcion
        End Get
        Set(ByVal Value As String)
            _ValidaLoteRecepcion = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the ORDER BY text from CampoOrdena and TipoOrdena. Each dot-separated part is
    ''' trimmed, stripped of outer brackets, has "]" doubled and is bracketed again. Example: " CI .
    ''' [IDBodega] " with "desc" gives "[CI].[IDBodega] DESC", and "a]b" gives "[a]]b]". Any
    ''' TipoOrdena other than DESC, ignoring case and spaces, gives ASC.
    ''' </summary>
    Private Function _Ordenamiento() As String
        ' Callers reach this only when CampoOrdena and TipoOrdena are both non-empty. Splitting on
        ' the period separates a table alias from a column, so "B.Nombre" gives "B" and "Nombre",
        ' and each part is quoted separately below.
        Dim Partes() As String = CStr(Me.CampoOrdena).Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            ' Bracketing turns each part into an identifier, so "B.Nombre" becomes [B].[Nombre].
            ' Spaces inside a part stay, so "Nombre Bodega" becomes the single name [Nombre
            ' Bodega].
            Partes(i) = "[" & Partes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
        Next
        ' Example: " desc " and "DESC" both give DESC, while "descending" gives ASC.
        If CStr(Me.TipoOrdena).Trim().ToUpper() = "DESC" Then
            Return String.Join(".", Partes) & " DESC"
        End If
        Return String.Join(".", Partes) & " ASC"
    End Function
    ''' <summary>
    ''' Inserts one row from the current properties. SeleccionaLlave inner-joins the key and lookup
    ''' ids, so the row is found later only if every one of them matches an existing row.
    ''' VerificaReciboPC, MuestraProductoRecepcionXPallet and ValidaLoteRecepcion are not written
    ''' here; only _Modifica sets them.
    ''' </summary>
    Private Sub _Agrega()
        ' DBType is typed Object, so EjecutaDB, Err and ErrorStr are bound at run time.
        Dim DBType As Object = TipoDB("strConnSQL")
        ' The INSERT names its columns explicitly, so a column missing from this list, such as
        ' VerificaReciboPC, gets whatever the table supplies for an omitted column.
        Dim strSQL As String = "INSERT INTO ConfiguracionIngreso (IDBodega,IDCompania,IDTipoIngreso,IDEstadoCalidad,"
        strSQL &= " IDTipoContenedor,IDNivelImpresion,IDCondicionIngreso,IDEtiqueta,AplicaModuloCitas,AplicaModuloPatios,"
        strSQL &= " CapturaDoctoEnLinea,TomarIDDoctoOriginal,PorcentajeReciboAdicional,GeneraConjuntoEnAduana,"
        strSQL &= " SolicitaEstadoCalidad,SolicitaTipoContenedor,SolicitaArmado,SolicitaLoteFabricante,"
        strSQL &= " SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,SolicitaObservacion,MostrarDatosVerificacion,"
        strSQL &= " VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,VerificaLoteProveedor,"
        strSQL &= " VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,UbicacionAutomatica,"
        strSQL &= " ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,NuevoLoteArmadoIncompleto,"
        strSQL &= " AplicaPreVerificacion,DiasCaducidad,IngresoConPesos,VerificacionConCajas,LoteDeterminaConjunto,TipoLoteDeterminaConjunto,VerificaFechaFabricacion,"
        ' PreIngreso, DesgloseFactura and IDUbicacionDefault in this line pair with the values for
        ' Preingreso, DesgloseFactura and IDUbicacionDefault that follow AplicaFactorCaducidad
        ' below.
        strSQL &= " AplicaMotivoAjuste,VerificaCantidad, AplicaControlCalidad, ControlCalidadPorcentaje, ControlCalidadIDEstadoCalidad, EnviarAlerta, FactorCaducidad,AplicaFactorCaducidad, PreIngreso, DesgloseFactura, IDUbicacionDefault,"
        strSQL &= " SolicitaLoteProveedorDetalle, SolicitaLoteFabricanteDetalle, SolicitaFechaCaducidadDetalle, SolicitaEstadoCalidadDetalle,SolicitaCantidadDetalle,CantidadMaximaRecepcion,"
        strSQL &= " ValidaFacturaHist, SolicitaPedimento, SolicitaFechaPedimento, ValidaMes, SolicitaManiobra,RecepcionUnitaria,VerificaCantidadAux,SolicitaCantidadAux,IDTipoIngresoImportacion,IDTipoIngresoExportacion,ReciboCompleto, SolicitaPeso, VerificaPeso)"
        ' Each value must stay at the same position as its column in the list above.
        strSQL &= " VALUES ("
        ' Numeric ids go in unquoted through ToString.
        strSQL &= Me.IDBodega.ToString & ","
        strSQL &= Me.IDCompania.ToString & ","
        ' When the next value is text, each line ends with that value's opening quote. Here ",'"
        ' opens IDEstadoCalidad. Moving or removing a line means moving its quote along with it,
        ' or the quoting of every later value shifts.
        strSQL &= Me.IDTipoIngreso.ToString & ",'"
        ' Text is wrapped in single quotes with embedded quotes doubled. Example: A'B is sent as
        ' 'A''B'.
        strSQL &= Replace(Me.IDEstadoCalidad, "'", "''") & "',"
        ' After the text id closes with "',", the four numeric lookup ids follow unquoted.
        strSQL &= Me.IDTipoContenedor.ToString & ","
        strSQL &= Me.IDNivelImpresion.ToString & ","
        strSQL &= Me.IDCondicionIngreso.ToString & ","
        strSQL &= Me.IDEtiqueta.ToString & ",'"
        strSQL &= Replace(Me.AplicaModuloCitas, "'", "''") & "','"
        strSQL &= Replace(Me.AplicaModuloPatios, "'", "''") & "','"
        strSQL &= Replace(Me.CapturaDoctoEnLinea, "'", "''") & "','"
        strSQL &= Replace(Me.TomarIDDoctoOriginal, "'", "''") & "',"
        strSQL &= Me.PorcentajeReciboAdicional.ToString & ",'"
        strSQL &= Replace(Me.GeneraConjuntoEnAduana, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaEstadoCalidad, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaTipoContenedor, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaArmado, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaLoteFabricante, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaLoteProveedor, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaFacturaOriginal, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaFechaFactura, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaFechaCaducidad, "'", "''") & "','"
        strSQL &= Replace(Me.SolicitaObservacion, "'", "''") & "','"
        strSQL &= Replace(Me.MostrarDatosVerificacion, "'", "''") & "','"
        strSQL &= Replace(Me.VerificacionAutomatica, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaEstadoCalidad, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaLoteFabricante, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaLoteProveedor, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaLoteInterno, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaArmado, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaProducto, "'", "''") & "','"
        strSQL &= Replace(Me.VerificaFechaCaducidad, "'", "''") & "','"
        strSQL &= Replace(Me.UbicacionAutomatica, "'", "''") & "','"
        strSQL &= Replace(Me.ConfirmacionAutomatica, "'", "''") & "','"
        strSQL &= Replace(Me.PesarProducto, "'", "''") & "','"
        strSQL &= Replace(Me.DistribucionIngreso, "'", "''") & "','"
        strSQL &= Replace(Me.NuevoLoteArmadoCompleto, "'", "''") & "','"
        strSQL &= Replace(Me.NuevoLoteArmadoIncompleto, "'", "''") & "','"
        ' This ends with "'," and opens no quote, because DiasCaducidad, which comes next, is
        ' written as a number or NULL.
        strSQL &= Replace(Me.AplicaPreVerificacion, "'", "''") & "',"
        ' A DiasCaducidad of 0 is stored as NULL, and loading turns NULL back into 0.
        strSQL &= IIf(Me.DiasCaducidad = 0, "NULL", Me.DiasCaducidad.ToString) & ",'"
        strSQL &= Replace(Me.IngresoConPesos, "'", "''") & "','"
        strSQL &= Replace(Me.VerificacionConCajas, "'", "''") & "','"
        strSQL &= Replace(Me.LoteDeterminaConjunto, "'", "''") & "',"
        ' Nothing and "" both compare equal to "", so either one is stored as NULL.
        strSQL &= IIf(Me.TipoLoteDeterminaConjunto = "", "NULL", "'" & Replace(Me.TipoLoteDeterminaConjunto, "'", "''") & "'") & ",'"
        strSQL &= Replace(Me.VerificaFechaFabricacion, "'", "''") & "',"
        ' String = Nothing is true for both Nothing and "", so either stores NULL here. Loading
        ' reads NULL as "NO".
        strSQL &= IIf(Me.AplicaMotivoAjuste = Nothing, "NULL", "'" & Replace(Me.AplicaMotivoAjuste, "'", "''") & "'") & ","
        ' Nothing or "" stores 'SI'.
        strSQL &= "'" & IIf(Me.VerificaCantidad = Nothing, "SI", Replace(Me.VerificaCantidad, "'", "''")) & "',"
        ' Nothing or "" stores NULL, and loading reads NULL as "NO".
        strSQL &= IIf(Me.AplicaControlCalidad = Nothing, "NULL", "'" & Replace(Me.AplicaControlCalidad, "'", "''") & "'") & ","
        ' Integer = Nothing is the same test as = 0, and both branches then give "0", so the value
        ' is written as is.
        strSQL &= IIf(Me.ControlCalidadPorcentaje = Nothing, "0", Me.ControlCalidadPorcentaje.ToString) & ","
        ' Nothing or "" stores NULL, which the LEFT JOIN in the queries allows.
        strSQL &= IIf(Me.ControlCalidadIDEstadoCalidad = Nothing, "NULL", "'" & Replace(Me.ControlCalidadIDEstadoCalidad, "'", "''") & "'") & ","
        ' Nothing or "" stores NULL, and loading reads NULL as "NO".
        strSQL &= IIf(Me.EnviarAlerta = Nothing, "NULL", "'" & Replace(Me.EnviarAlerta, "'", "''") & "'") & ","
        ' An Integer's ToString is never empty, so the "0" branch is never taken and the number is
        ' written as it is, 0 as 0 and 7 as 7.
        strSQL &= IIf(Me.FactorCaducidad.ToString = Nothing, "0", Me.FactorCaducidad.ToString) & ","
        ' Nothing or "" stores NULL, and loading reads NULL as "NO".
        strSQL &= IIf(Me.AplicaFactorCaducidad = Nothing, "NULL", "'" & Replace(Me.AplicaFactorCaducidad, "'", "''") & "'") & ","
        ' Unlike AplicaFactorCaducidad above, an empty Preingreso gets the literal 'NO' rather
        ' than NULL. The trailing ",'" opens the quote for DesgloseFactura.
        strSQL &= IIf(Me.Preingreso = Nothing, "'NO'", "'" & Replace(Me.Preingreso, "'", "''") & "'") & ",'"
        strSQL &= Replace(Me.DesgloseFactura, "'", "''") & "',"
        ' Written as a plain number, so 0 is stored as 0.
        strSQL &= Me.IDUbicacionDefault.ToString & ","
        ' From here each IIf produces a complete quoted literal, so SI is written as 'SI' and an
        ' empty value as 'NO'. None of these lines leaves a quote open for the next.
        strSQL &= IIf(Me.SolicitaLoteProveedorDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaLoteProveedorDetalle, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaLoteFabricanteDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaLoteFabricanteDetalle, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaFechaCaducidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaFechaCaducidadDetalle, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaEstadoCalidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaEstadoCalidadDetalle, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaCantidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaCantidadDetalle, "'", "''") & "'") & ","
        ' Written as a plain number, so 0 stays 0.
        strSQL &= Me.CantidadMaximaRecepcion.ToString & ","
        strSQL &= IIf(Me.ValidaFacturaHist = Nothing, "'NO'", "'" & Replace(Me.ValidaFacturaHist, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaPedimento = Nothing, "'NO'", "'" & Replace(Me.SolicitaPedimento, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaFechaPedimento = Nothing, "'NO'", "'" & Replace(Me.SolicitaFechaPedimento, "'", "''") & "'") & ","
        strSQL &= IIf(Me.ValidaMes = Nothing, "'NO'", "'" & Replace(Me.ValidaMes, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaManiobra = Nothing, "'NO'", "'" & Replace(Me.SolicitaManiobra, "'", "''") & "'") & ","
        strSQL &= IIf(Me.RecepcionUnitaria = Nothing, "'NO'", "'" & Replace(Me.RecepcionUnitaria, "'", "''") & "'") & ","
        strSQL &= IIf(Me.VerificaCantidadAux = Nothing, "'NO'", "'" & Replace(Me.VerificaCantidadAux, "'", "''") & "'") & ","
        strSQL &= IIf(Me.SolicitaCantidadAux = Nothing, "'NO'", "'" & Replace(Me.SolicitaCantidadAux, "'", "''") & "'") & ","
        ' 0 stores 0. Any other id is sent quoted, e.g. '5', and relies on the server converting
        ' the text literal.
        strSQL &= IIf(Me.IDTipoIngresoImportacion = Nothing, "0", "'" & Me.IDTipoIngresoImportacion.ToString & "'") & ","
        strSQL &= IIf(Me.IDTipoIngresoExportacion = Nothing, "0", "'" & Me.IDTipoIngresoExportacion.ToString & "'") & ","
        ' ReciboCompleto ends with ",'" to open the quote for SolicitaPeso, which, like
        ' VerificaPeso, is written without a default.
        strSQL &= IIf(Me.ReciboCompleto = Nothing, "'NO'", "'" & Replace(Me.ReciboCompleto, "'", "''") & "'") & ",'"
        strSQL &= Replace(Me.SolicitaPeso, "'", "''") & "','"
        ' The closing "')" ends both the last literal and the VALUES list.
        strSQL &= Replace(Me.VerificaPeso, "'", "''") & "')"
        ' With Comando assigned, the statement goes through the caller's command and so joins that
        ' transaction. Otherwise the overload without a command is used.
        If _EsTransaccion Then
            ' Any value EjecutaDB returns is discarded. The outcome is known only from DBType.Err
            ' and ErrorStr, which are copied just below.
            DBType.EjecutaDB(strSQL, Comando)
        Else
            DBType.EjecutaDB(strSQL)
        End If
        ' These overwrite any earlier error on this instance, so check Err after each call.
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by the full key, so all three key properties must be set. A key of 0 matches only
    ''' rows whose id is 0.
    ''' </summary>
    Private Sub _Elimina()
        ' Removes only the ConfiguracionIngreso row. Nothing here touches product configurations
        ' or any other table.
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM ConfiguracionIngreso"
        strSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND IDTipoIngreso = " & Me.IDTipoIngreso.ToString
        If _EsTransaccion Then
            DBType.EjecutaDB(strSQL, Comando)
        Else
            DBType.EjecutaDB(strSQL)
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Sub
    ''' <summary>
    ''' Updates every non-key column of the row with this key; the key columns never change here.
    ''' Properties left as Nothing are written as the defaults below, not skipped. To change a
    ''' single setting, load the row with SeleccionaProceso first.
    ''' </summary>
    Private Sub _Modifica()
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE ConfiguracionIngreso SET "
        ' Unlike the INSERT, the order of the SET items does not matter. Every item must end with
        ' a comma except the last one before WHERE.
        strSQL &= " IDEstadoCalidad = '" & Replace(Me.IDEstadoCalidad, "'", "''") & "',"
        strSQL &= " IDTipoContenedor = " & Me.IDTipoContenedor.ToString & ","
        strSQL &= " IDNivelImpresion = " & Me.IDNivelImpresion.ToString & ","
        strSQL &= " IDCondicionIngreso = " & Me.IDCondicionIngreso.ToString & ","
        strSQL &= " IDEtiqueta = " & Me.IDEtiqueta.ToString & ","
        strSQL &= " AplicaModuloCitas = '" & Replace(Me.AplicaModuloCitas, "'", "''") & "',"
        strSQL &= " AplicaModuloPatios = '" & Replace(Me.AplicaModuloPatios, "'", "''") & "',"
        strSQL &= " CapturaDoctoEnLinea = '" & Replace(Me.CapturaDoctoEnLinea, "'", "''") & "',"
        strSQL &= " TomarIDDoctoOriginal = '" & Replace(Me.TomarIDDoctoOriginal, "'", "''") & "',"
        strSQL &= " PorcentajeReciboAdicional = " & Me.PorcentajeReciboAdicional.ToString & ","
        strSQL &= " GeneraConjuntoEnAduana = '" & Replace(Me.GeneraConjuntoEnAduana, "'", "''") & "',"
        ' These SET items, through AplicaPreVerificacion, name the properties without Me., which
        ' reads the same properties.
        strSQL &= " SolicitaEstadoCalidad = '" & Replace(SolicitaEstadoCalidad, "'", "''") & "',"
        strSQL &= " SolicitaTipoContenedor = '" & Replace(SolicitaTipoContenedor, "'", "''") & "',"
        strSQL &= " SolicitaArmado = '" & Replace(SolicitaArmado, "'", "''") & "',"
        strSQL &= " SolicitaLoteFabricante = '" & Replace(SolicitaLoteFabricante, "'", "''") & "',"
        strSQL &= " SolicitaLoteProveedor = '" & Replace(SolicitaLoteProveedor, "'", "''") & "',"
        strSQL &= " SolicitaFacturaOriginal = '" & Replace(SolicitaFacturaOriginal, "'", "''") & "',"
        strSQL &= " SolicitaFechaFactura= '" & Replace(SolicitaFechaFactura, "'", "''") & "',"
        strSQL &= " SolicitaFechaCaducidad = '" & Replace(SolicitaFechaCaducidad, "'", "''") & "',"
        strSQL &= " SolicitaObservacion = '" & Replace(SolicitaObservacion, "'", "''") & "',"
        strSQL &= " MostrarDatosVerificacion = '" & Replace(MostrarDatosVerificacion, "'", "''") & "',"
        strSQL &= " VerificacionAutomatica = '" & Replace(VerificacionAutomatica, "'", "''") & "',"
        strSQL &= " VerificaEstadoCalidad = '" & Replace(VerificaEstadoCalidad, "'", "''") & "',"
        strSQL &= " VerificaLoteFabricante = '" & Replace(VerificaLoteFabricante, "'", "''") & "',"
        strSQL &= " VerificaLoteProveedor = '" & Replace(VerificaLoteProveedor, "'", "''") & "',"
        strSQL &= " VerificaLoteInterno = '" & Replace(VerificaLoteInterno, "'", "''") & "',"
        strSQL &= " VerificaArmado = '" & Replace(VerificaArmado, "'", "''") & "',"
        strSQL &= " VerificaProducto = '" & Replace(VerificaProducto, "'", "''") & "',"
        strSQL &= " VerificaFechaCaducidad = '" & Replace(VerificaFechaCaducidad, "'", "''") & "',"
        strSQL &= " UbicacionAutomatica = '" & Replace(UbicacionAutomatica, "'", "''") & "',"
        strSQL &= " ConfirmacionAutomatica = '" & Replace(ConfirmacionAutomatica, "'", "''") & "',"
        strSQL &= " PesarProducto = '" & Replace(PesarProducto, "'", "''") & "',"
        strSQL &= " DistribucionIngreso = '" & Replace(DistribucionIngreso, "'", "''") & "',"
        strSQL &= " NuevoLoteArmadoCompleto = '" & Replace(NuevoLoteArmadoCompleto, "'", "''") & "',"
        strSQL &= " NuevoLoteArmadoIncompleto = '" & Replace(NuevoLoteArmadoIncompleto, "'", "''") & "',"
        strSQL &= " AplicaPreVerificacion = '" & Replace(AplicaPreVerificacion, "'", "''") & "',"
        ' 0 stores NULL, as in _Agrega.
        strSQL &= " DiasCaducidad = " & IIf(Me.DiasCaducidad = 0, "NULL", Me.DiasCaducidad.ToString) & ","
        strSQL &= " IngresoConPesos = '" & Replace(IngresoConPesos, "'", "''") & "',"
        strSQL &= " VerificacionConCajas = '" & Replace(VerificacionConCajas, "'", "''") & "',"
        strSQL &= " LoteDeterminaConjunto = '" & Replace(LoteDeterminaConjunto, "'", "''") & "',"
        strSQL &= " TipoLoteDeterminaConjunto = " & IIf(Me.TipoLoteDeterminaConjunto = "", "NULL", "'" & Replace(Me.TipoLoteDeterminaConjunto, "'", "''") & "'") & ","
        strSQL &= " VerificaFechaFabricacion = '" & Replace(VerificaFechaFabricacion, "'", "''") & "',"
        ' Here Nothing or "" stores 'NO', whereas _Agrega stores NULL.
        strSQL &= " AplicaMotivoAjuste = '" & IIf(Me.AplicaMotivoAjuste = Nothing, "NO", Replace(Me.AplicaMotivoAjuste, "'", "''")) & "',"
        ' Nothing or "" stores 'SI'.
        strSQL &= " VerificaCantidad = '" & IIf(Me.VerificaCantidad = Nothing, "SI", Replace(Me.VerificaCantidad, "'", "''")) & "',"
        ' Nothing or "" stores 'NO'.
        strSQL &= " AplicaControlCalidad = '" & IIf(Me.AplicaControlCalidad = Nothing, "NO", Replace(AplicaControlCalidad, "'", "''")) & "',"
        strSQL &= " ControlCalidadPorcentaje = " & IIf(Me.ControlCalidadPorcentaje = Nothing, "0", Me.ControlCalidadPorcentaje.ToString) & ","
        ' Nothing or "" stores NULL.
        strSQL &= " ControlCalidadIDEstadoCalidad = " & IIf(Me.ControlCalidadIDEstadoCalidad = Nothing, "NULL", "'" & Replace(Me.ControlCalidadIDEstadoCalidad, "'", "''") & "'") & ","
        ' Nothing or "" stores 'NO', and loading also reads NULL as "NO".
        strSQL &= " PreIngreso = " & IIf(Me.Preingreso = Nothing, "'NO'", "'" & Replace(Me.Preingreso, "'", "''") & "'") & ","
        strSQL &= " EnviarAlerta = " & IIf(Me.EnviarAlerta = Nothing, "NULL", "'" & Replace(Me.EnviarAlerta, "'", "''") & "'") & ","
        ' FactorCaducidad.ToString is never empty, so this always writes the number quoted, as
        ' '3', relying on the server to convert it.
        strSQL &= " FactorCaducidad = " & IIf(Me.FactorCaducidad.ToString = Nothing, "0", "'" & Me.FactorCaducidad.ToString & "'") & ","
        ' The test chooses the whole assignment text, column name included. Nothing or "" gives
        ' "AplicaFactorCaducidad = NULL,".
        strSQL &= IIf(Me.AplicaFactorCaducidad = Nothing, " AplicaFactorCaducidad = NULL,", " AplicaFactorCaducidad = '" & Replace(Me.AplicaFactorCaducidad, "'", "''") & "',")
        ' DesgloseFactura has no default here, so Nothing is written as ''.
        strSQL &= " DesgloseFactura = '" & Replace(Me.DesgloseFactura, "'", "''") & "',"
        ' Sent quoted, e.g. '12', relying on the server converting the literal.
        strSQL &= " IDUbicacionDefault = '" & Me.IDUbicacionDefault.ToString & "',"
        ' For each Detalle setting, Nothing or "" stores 'NO'. Loading reads NULL as "".
        strSQL &= " SolicitaLoteFabricanteDetalle = " & IIf(Me.SolicitaLoteFabricanteDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaLoteFabricanteDetalle, "'", "''") & "'") & ","
        strSQL &= " SolicitaLoteProveedorDetalle = " & IIf(Me.SolicitaLoteProveedorDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaLoteProveedorDetalle, "'", "''") & "'") & ","
        strSQL &= " SolicitaFechaCaducidadDetalle = " & IIf(Me.SolicitaFechaCaducidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaFechaCaducidadDetalle, "'", "''") & "'") & ","
        strSQL &= " SolicitaEstadoCalidadDetalle = " & IIf(Me.SolicitaEstadoCalidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaEstadoCalidadDetalle, "'", "''") & "'") & ","
        strSQL &= " SolicitaCantidadDetalle = " & IIf(Me.SolicitaCantidadDetalle = Nothing, "'NO'", "'" & Replace(Me.SolicitaCantidadDetalle, "'", "''") & "'") & ","
        ' Written unquoted. Its ToString is never Nothing, so the "0" branch is not reached, and
        ' an unset value still writes 0 through the getter.
        strSQL &= " CantidadMaximaRecepcion = " & IIf(Me.CantidadMaximaRecepcion.ToString = Nothing, "0", Me.CantidadMaximaRecepcion.ToString) & ","
        strSQL &= " ValidaFacturaHist = " & IIf(Me.ValidaFacturaHist = Nothing, "'NO'", "'" & Replace(Me.ValidaFacturaHist, "'", "''") & "'") & ","
        strSQL &= " SolicitaPedimento = " & IIf(Me.SolicitaPedimento = Nothing, "'NO'", "'" & Replace(Me.SolicitaPedimento, "'", "''") & "'") & ","
        strSQL &= " SolicitaFechaPedimento = " & IIf(Me.SolicitaFechaPedimento = Nothing, "'NO'", "'" & Replace(Me.SolicitaFechaPedimento, "'", "''") & "'") & ","
        strSQL &= " ValidaMes = " & IIf(Me.ValidaMes = Nothing, "'NO'", "'" & Replace(Me.ValidaMes, "'", "''") & "'") & ","
        strSQL &= " SolicitaManiobra = " & IIf(Me.SolicitaManiobra = Nothing, "'NO'", "'" & Replace(Me.SolicitaManiobra, "'", "''") & "'") & ","
        strSQL &= " RecepcionUnitaria = " & IIf(Me.RecepcionUnitaria = Nothing, "'NO'", "'" & Replace(Me.RecepcionUnitaria, "'", "''") & "'") & ","
        strSQL &= " VerificaCantidadAux = " & IIf(Me.VerificaCantidadAux = Nothing, "'NO'", "'" & Replace(Me.VerificaCantidadAux, "'", "''") & "'") & ","
        strSQL &= " SolicitaCantidadAux = " & IIf(Me.SolicitaCantidadAux = Nothing, "'NO'", "'" & Replace(Me.SolicitaCantidadAux, "'", "''") & "'") & ","
        ' 0 stores '0', and any other id is quoted, like '5'.
        strSQL &= " IDTipoIngresoImportacion = " & IIf(Me.IDTipoIngresoImportacion = Nothing, "'0'", "'" & Me.IDTipoIngresoImportacion.ToString & "'") & ","
        strSQL &= " IDTipoIngresoexportacion = " & IIf(Me.IDTipoIngresoExportacion = Nothing, "'0'", "'" & Me.IDTipoIngresoExportacion.ToString & "'") & ","
        strSQL &= " ReciboCompleto = " & IIf(Me.ReciboCompleto = Nothing, "'NO'", "'" & Replace(Me.ReciboCompleto, "'", "''") & "'") & ","
        strSQL &= " SolicitaPeso = '" & Replace(Me.SolicitaPeso, "'", "''") & "',"
        strSQL &= " VerificaPeso = '" & Replace(Me.VerificaPeso, "'", "''") & "',"
        ' The VerificaRecibo property maps to the VerificaReciboPC column.
        strSQL &= " VerificaReciboPC = '" & Replace(Me.VerificaRecibo, "'", "''") & "',"
        ' Nothing or "" stores 'SI'.
        strSQL &= " MuestraProductoRecepcionXPallet = " & IIf(Me.MuestraProductoRecepcionXPallet = Nothing, "'SI'", "'" & Replace(Me.MuestraProductoRecepcionXPallet, "'", "''") & "'") & ","
        ' Nothing or "" stores 'Ninguno'. This is the last SET item, so it has no trailing comma
        ' before WHERE.
        strSQL &= " ValidaLoteRecepcion = " & IIf(Me.ValidaLoteRecepcion = Nothing, "'Ninguno'", "'" & Replace(Me.ValidaLoteRecepcion, "'", "''") & "'")
        ' The key only selects the row and is never updated.
        strSQL &= " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL &= " AND IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND IDTipoIngreso = " & Me.IDTipoIngreso.ToString
        If _EsTransaccion Then
            DBType.EjecutaDB(strSQL, Comando)
        Else
            DBType.EjecutaDB(strSQL)
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns all configurations with their lookup names, narrowed by IDCompania and IDBodega when
    ''' they are non-zero. The inner joins drop any row whose lookup ids have no match.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        ' The result is a DataSet whose table is named ConfiguracionIngreso. This method copies
        ' nothing into the properties, so callers read the rows directly.
        Dim DBType As Object = TipoDB("strConnSQL")
        ' Aliases such as NombreBodega and NombreCompania become the column names of the returned
        ' table.
        Dim strSQL As String = "SELECT CI.IDBodega,B.Nombre NombreBodega,CI.IDCompania,C.Nombre NombreCompania,"
        strSQL &= " CI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,CI.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,"
        strSQL &= " CI.IDTipoContenedor, TC.Nombre NombreTipoContenedor,CI.IDNivelImpresion,"
        strSQL &= " NI.Nombre NombreNivelImpresion,CI.IDCondicionIngreso, CoI.Nombre NombreCondicionIngreso,"
        strSQL &= " CI.IDEtiqueta, E.Nombre NombreEtiqueta,"
        strSQL &= " AplicaModuloCitas,AplicaModuloPatios,CapturaDoctoEnLinea,TomarIDDoctoOriginal,"
        strSQL &= " PorcentajeReciboAdicional,GeneraConjuntoEnAduana,SolicitaEstadoCalidad,SolicitaTipoContenedor,"
        strSQL &= " SolicitaArmado,SolicitaLoteFabricante,SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,"
        strSQL &= " SolicitaObservacion,MostrarDatosVerificacion,VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,"
        strSQL &= " VerificaLoteProveedor,VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,"
        strSQL &= " UbicacionAutomatica,ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,"
        strSQL &= " NuevoLoteArmadoIncompleto,AplicaPreVerificacion, DiasCaducidad,IngresoConPesos,VerificacionConCajas,CI.LoteDeterminaConjunto,CI.TipoLoteDeterminaConjunto,"
        strSQL &= " CI.VerificaFechaFabricacion,CI.AplicaMotivoAjuste, CI.VerificaCantidad, CI.ControlCalidadPorcentaje, CI.ControlCalidadIDEstadoCalidad, EC_CC.Nombre NombreControlCalidadEstadoCalidad, CI.AplicaControlCalidad, CI.EnviarAlerta, CI.PreIngreso, CI.FactorCaducidad, CI.AplicaFactorCaducidad,"
        strSQL &= " CI.SolicitaLoteProveedorDetalle, CI.SolicitaLoteFabricanteDetalle, CI.SolicitaFechaCaducidadDetalle, CI.SolicitaEstadoCalidadDetalle,CI.SolicitaCantidadDetalle,"
        strSQL &= " CI.ValidaFacturaHist, CI.SolicitaPedimento, CI.SolicitaFechaPedimento, CI.ValidaMes,CI.SolicitaManiobra,CI.RecepcionUnitaria,CI.VerificaCantidadAux,CI.SolicitaCantidadAux,CI.IDTipoIngresoImportacion,CI.IDTipoIngresoExportacion,CI.ReciboCompleto "
        strSQL &= " FROM ConfiguracionIngreso CI"
        ' A row appears only when its bodega is linked to its company in BodegaCompania.
        strSQL &= " INNER JOIN BodegaCompania BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania"
        ' Bodega and Compania are joined through the BodegaCompania pair rather than straight from
        ' CI, so both names come from the linked pair.
        strSQL &= " INNER JOIN Bodega B ON BC.IDBodega = B.IDBodega"
        strSQL &= " INNER JOIN Compania C ON BC.IDCompania = C.IDCompania"
        strSQL &= " INNER JOIN TipoIngreso TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " INNER JOIN EstadoCalidad EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL &= " INNER JOIN TipoContenedor TC ON CI.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL &= " INNER JOIN NivelImpresionEtiqueta NI ON CI.IDNivelImpresion = NI.IDNivelImpresion"
        strSQL &= " INNER JOIN CondicionIngreso CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso"
        strSQL &= " INNER JOIN Etiqueta E ON CI.IDEtiqueta = E.IDEtiqueta"
        ' A LEFT JOIN, because ControlCalidadIDEstadoCalidad may be NULL and an inner join would
        ' drop those rows.
        strSQL &= " LEFT JOIN EstadoCalidad EC_CC ON CI.ControlCalidadIDEstadoCalidad = EC_CC.IDEstadoCalidad"
        ' WHERE 1 = 1 lets each optional filter below start with AND, whether or not an earlier
        ' filter was added.
        strSQL &= " WHERE 1 = 1"
        ' 0 means all companies, and likewise 0 below means all bodegas.
        If Me.IDCompania <> 0 Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDBodega <> 0 Then
            strSQL &= " AND CI.IDBodega = " & Me.IDBodega.ToString
        End If
        ' Or evaluates both sides. Nothing or "" in either CampoOrdena or TipoOrdena gives the
        ' default key order. Example: CampoOrdena "B.Nombre" with TipoOrdena "desc" gives ORDER BY
        ' [B].[Nombre] DESC.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDTipoIngreso"
        Else
            strSQL &= " ORDER BY " & Me._Ordenamiento()
        End If
        If _EsTransaccion Then
            _Selecciona = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso", Comando)
        Else
            _Selecciona = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso")
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Function
    ''' <summary>
    ''' Reads one configuration by its full key. It returns more columns than Selecciona, including
    ''' the ones _SeleccionaProcesoConfiguracionIngreso needs.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CI.IDBodega,B.Nombre NombreBodega,CI.IDCompania,C.Nombre NombreCompania,"
        strSQL &= " CI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,CI.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,"
        strSQL &= " CI.IDTipoContenedor, TC.Nombre NombreTipoContenedor,CI.IDNivelImpresion,"
        strSQL &= " NI.Nombre NombreNivelImpresion,CI.IDCondicionIngreso, CoI.Nombre NombreCondicionIngreso,CI.CantidadMaximaRecepcion,"
        strSQL &= " CI.IDEtiqueta, E.Nombre NombreEtiqueta,"
        strSQL &= " AplicaModuloCitas,AplicaModuloPatios,CapturaDoctoEnLinea,TomarIDDoctoOriginal,"
        strSQL &= " PorcentajeReciboAdicional,GeneraConjuntoEnAduana,SolicitaEstadoCalidad,SolicitaTipoContenedor,"
        strSQL &= " SolicitaArmado,SolicitaLoteFabricante,SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,"
        strSQL &= " SolicitaObservacion,MostrarDatosVerificacion,VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,"
        strSQL &= " VerificaLoteProveedor,VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,"
        strSQL &= " UbicacionAutomatica,ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,"
        strSQL &= " NuevoLoteArmadoIncompleto,AplicaPreVerificacion,DiasCaducidad,IngresoConPesos,VerificacionConCajas,LoteDeterminaConjunto,TipoLoteDeterminaConjunto,"
        strSQL &= " CI.VerificaFechaFabricacion,CI.AplicaMotivoAjuste, CI.VerificaCantidad, CI.ControlCalidadPorcentaje, CI.ControlCalidadIDEstadoCalidad,"
        strSQL &= " EC_CC.Nombre NombreControlCalidadEstadoCalidad, CI.AplicaControlCalidad, CI.EnviarAlerta,CI.PreIngreso, CI.FactorCaducidad, CI.AplicaFactorCaducidad,CI.DesgloseFactura,CI.IDUbicacionDefault,"
        strSQL &= " CI.SolicitaLoteProveedorDetalle, CI.SolicitaLoteFabricanteDetalle, CI.SolicitaFechaCaducidadDetalle, CI.SolicitaEstadoCalidadDetalle,CI.SolicitaCantidadDetalle,CI.ValidaMes,"
        strSQL &= " CI.ValidaFacturaHist, CI.SolicitaPedimento, CI.SolicitaFechaPedimento,CI.SolicitaManiobra,CI.RecepcionUnitaria,CI.VerificaCantidadAux,CI.SolicitaCantidadAux,CI.IDTipoIngresoImportacion,"
        strSQL &= " CI.IDTipoIngresoExportacion,CI.ReciboCompleto, CI.SolicitaPeso, CI.VerificaPeso,CI.VerificaReciboPC, CI.MuestraProductoRecepcionXPallet, CI.ValidaLoteRecepcion"
        strSQL &= " FROM ConfiguracionIngreso CI"
        strSQL &= " INNER JOIN BodegaCompania BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania"
        strSQL &= " INNER JOIN Bodega B ON BC.IDBodega = B.IDBodega"
        strSQL &= " INNER JOIN Compania C ON BC.IDCompania = C.IDCompania"
        strSQL &= " INNER JOIN TipoIngreso TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " INNER JOIN EstadoCalidad EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL &= " INNER JOIN TipoContenedor TC ON CI.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL &= " INNER JOIN NivelImpresionEtiqueta NI ON CI.IDNivelImpresion = NI.IDNivelImpresion"
        strSQL &= " INNER JOIN CondicionIngreso CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso"
        strSQL &= " INNER JOIN Etiqueta E ON CI.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " LEFT JOIN EstadoCalidad EC_CC ON CI.ControlCalidadIDEstadoCalidad = EC_CC.IDEstadoCalidad"
        ' Unlike the listing queries, 0 in any key part is not a wildcard here, and all three
        ' conditions always apply.
        strSQL &= " WHERE CI.IDBodega = " & Me.IDBodega.ToString
        strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        strSQL &= " AND CI.IDTipoIngreso = " & Me.IDTipoIngreso.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso", Comando)
        Else
            _SeleccionaLlave = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso")
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Function

    ''' <summary>
    ''' Like Selecciona, plus one filter chosen by CampoBusca and ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        ' Unlike Selecciona, this ignores the IDBodega property. Bodega filtering comes only from
        ' a CampoBusca of "IDBodega" or "Bodega".
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CI.IDBodega,B.Nombre NombreBodega,CI.IDCompania,C.Nombre NombreCompania,"
        strSQL &= " CI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,CI.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,"
        strSQL &= " CI.IDTipoContenedor, TC.Nombre NombreTipoContenedor,CI.IDNivelImpresion,"
        strSQL &= " NI.Nombre NombreNivelImpresion,CI.IDCondicionIngreso, CoI.Nombre NombreCondicionIngreso,"
        strSQL &= " CI.IDEtiqueta, E.Nombre NombreEtiqueta,"
        strSQL &= " AplicaModuloCitas,AplicaModuloPatios,CapturaDoctoEnLinea,TomarIDDoctoOriginal,"
        strSQL &= " PorcentajeReciboAdicional,GeneraConjuntoEnAduana,SolicitaEstadoCalidad,SolicitaTipoContenedor,"
        strSQL &= " SolicitaArmado,SolicitaLoteFabricante,SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,"
        strSQL &= " SolicitaObservacion,MostrarDatosVerificacion,VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,"
        strSQL &= " VerificaLoteProveedor,VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,"
        strSQL &= " UbicacionAutomatica,ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,"
        strSQL &= " NuevoLoteArmadoIncompleto,AplicaPreVerificacion,DiasCaducidad,IngresoConPesos,VerificacionConCajas,"
        'agregados campos LoteDeterminaConjunto,TipoLoteDeterminaConjunto en sql, se habian omitido
        strSQL &= " CI.LoteDeterminaConjunto,CI.TipoLoteDeterminaConjunto,CI.VerificaFechaFabricacion,CI.AplicaMotivoAjuste, CI.VerificaCantidad, CI.ControlCalidadPorcentaje, CI.ControlCalidadIDEstadoCalidad, EC_CC.Nombre NombreControlCalidadEstadoCalidad, CI.AplicaControlCalidad, CI.EnviarAlerta, CI.PreIngreso, CI.FactorCaducidad, CI.AplicaFactorCaducidad, "
        strSQL &= " CI.SolicitaLoteProveedorDetalle, CI.SolicitaLoteFabricanteDetalle, CI.SolicitaFechaCaducidadDetalle, CI.SolicitaEstadoCalidadDetalle,CI.SolicitaCantidadDetalle,"
        strSQL &= " CI.ValidaFacturaHist, CI.SolicitaPedimento, CI.SolicitaFechaPedimento, CI.ValidaMes,CI.SolicitaManiobra,CI.RecepcionUnitaria,CI.VerificaCantidadAux,CI.SolicitaCantidadAux,CI.IDTipoIngresoImportacion,CI.IDTipoIngresoExportacion,CI.ReciboCompleto "
        strSQL &= " FROM ConfiguracionIngreso CI"
        strSQL &= " INNER JOIN BodegaCompania BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania"
        strSQL &= " INNER JOIN Bodega B ON BC.IDBodega = B.IDBodega"
        strSQL &= " INNER JOIN Compania C ON BC.IDCompania = C.IDCompania"
        strSQL &= " INNER JOIN TipoIngreso TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " INNER JOIN EstadoCalidad EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL &= " INNER JOIN TipoContenedor TC ON CI.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL &= " INNER JOIN NivelImpresionEtiqueta NI ON CI.IDNivelImpresion = NI.IDNivelImpresion"
        strSQL &= " INNER JOIN CondicionIngreso CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso"
        strSQL &= " INNER JOIN Etiqueta E ON CI.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " LEFT JOIN EstadoCalidad EC_CC ON CI.ControlCalidadIDEstadoCalidad = EC_CC.IDEstadoCalidad"
        strSQL &= " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If
        ' A CampoBusca with no matching Case adds no filter, so every row for the company is
        ' returned. Id searches go through Val, so "12abc" gives 12 and non-numeric text gives 0.
        ' Name searches are prefix matches, so "Cen" matches any name starting with Cen. Only
        ' quotes are doubled, so % and _ in ValorBusca still act as LIKE wildcards.
        Select Case Me.CampoBusca
            Case "IDBodega"
                ' Val returns a Double, so ToString gives its digits: "  7 " becomes 7. An empty
                ' ValorBusca gives 0, which matches only bodega 0.
                strSQL &= " AND CI.IDBodega = " & Val(Me.ValorBusca).ToString
            Case "Bodega"
                ' Example: ValorBusca "Nor" adds B.Nombre LIKE 'Nor%'.
                strSQL &= " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            ' "IDCompania" is handled here even though ComboBusqueda does not list it. When the
            ' IDCompania property is also non-zero, both conditions apply.
            Case "IDCompania"
                strSQL &= " AND CI.IDCompania = " & Val(Me.ValorBusca).ToString
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDTipoIngreso"
                strSQL &= " AND CI.IDTipoIngreso = " & Val(Me.ValorBusca).ToString
            Case "TipoIngreso"
                strSQL &= " AND TI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDEstadoCalidad"
                ' IDEstadoCalidad is text, so it is matched by prefix rather than by equality.
                strSQL &= " AND CI.IDEstadoCalidad LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "EstadoCalidad"
                strSQL &= " AND EC.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        ' Same ordering rule as Selecciona. CampoOrdena can name any alias and column in this
        ' SELECT, so "TI.Nombre" gives ORDER BY [TI].[Nombre].
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL &= " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDTipoIngreso"
        Else
            strSQL &= " ORDER BY " & Me._Ordenamiento()
        End If
        If _EsTransaccion Then
            _SeleccionaBusca = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso", Comando)
        Else
            _SeleccionaBusca = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso")
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Function
    ''' <summary>
    ''' Copies the per-product settings onto this instance. IDTipoIngreso, IDEtiqueta,
    ''' NombreTipoIngreso, NombreEtiqueta and every setting after VerificacionConCajas are not
    ''' touched, so they keep the values the instance already held. IDProducto and NombreProducto
    ''' are filled only here.
    ''' </summary>
    Private Sub _AsignaConfiguracionProductoIngreso(ByVal ConfiguracionProductoIngreso As ConfiguracionProductoIngreso_Class)
        ' The product configuration overwrites IDBodega and IDCompania with its own values, so
        ' after the merge this instance carries the key the product row reports.
        Me.IDBodega = ConfiguracionProductoIngreso.IDBodega
        _NombreBodega = ConfiguracionProductoIngreso.NombreBodega
        Me.IDCompania = ConfiguracionProductoIngreso.IDCompania
        _NombreCompania = ConfiguracionProductoIngreso.NombreCompania
        Me.IDProducto = ConfiguracionProductoIngreso.IDProducto
        _NombreProducto = ConfiguracionProductoIngreso.NombreProducto
        Me.IDEstadoCalidad = ConfiguracionProductoIngreso.IDEstadoCalidad
        _NombreEstadoCalidad = ConfiguracionProductoIngreso.NombreEstadoCalidad
        Me.IDTipoContenedor = ConfiguracionProductoIngreso.IDTipoContenedor
        _NombreTipoContenedor = ConfiguracionProductoIngreso.NombreTipoContenedor
        Me.IDNivelImpresion = ConfiguracionProductoIngreso.IDNivelImpresion
        _NombreNivelImpresion = ConfiguracionProductoIngreso.NombreNivelImpresion
        Me.IDCondicionIngreso = ConfiguracionProductoIngreso.IDCondicionIngreso
        _NombreCondicionIngreso = ConfiguracionProductoIngreso.NombreCondicionIngreso
        Me.AplicaModuloCitas = ConfiguracionProductoIngreso.AplicaModuloCitas
        Me.AplicaModuloPatios = ConfiguracionProductoIngreso.AplicaModuloPatios
        Me.CapturaDoctoEnLinea = ConfiguracionProductoIngreso.CapturaDoctoEnLinea
        Me.TomarIDDoctoOriginal = ConfiguracionProductoIngreso.TomarIDDoctoOriginal
        Me.PorcentajeReciboAdicional = ConfiguracionProductoIngreso.PorcentajeReciboAdicional
        Me.GeneraConjuntoEnAduana = ConfiguracionProductoIngreso.GeneraConjuntoEnAduana
        ' A Solicita value that already equals "OB" on this instance is kept; any other value,
        ' including Nothing or empty, is replaced by the product's. This path never reads the
        ' receipt-type row first, so these values are whatever the caller set before
        ' SeleccionaProceso. The same rule repeats for each Solicita field down to
        ' SolicitaObservacion.
        If Me.SolicitaEstadoCalidad <> "OB" Then
            Me.SolicitaEstadoCalidad = ConfiguracionProductoIngreso.SolicitaEstadoCalidad
        End If
        If Me.SolicitaTipoContenedor <> "OB" Then
            Me.SolicitaTipoContenedor = ConfiguracionProductoIngreso.SolicitaTipoContenedor

        End If
        If Me.SolicitaArmado <> "OB" Then
            Me.SolicitaArmado = ConfiguracionProductoIngreso.SolicitaArmado

        End If
        If Me.SolicitaLoteFabricante <> "OB" Then
            Me.SolicitaLoteFabricante = ConfiguracionProductoIngreso.SolicitaLoteFabricante

        End If
        If Me.SolicitaLoteProveedor <> "OB" Then
            Me.SolicitaLoteProveedor = ConfiguracionProductoIngreso.SolicitaLoteProveedor
        End If
        If Me.SolicitaFacturaOriginal <> "OB" Then
            Me.SolicitaFacturaOriginal = ConfiguracionProductoIngreso.SolicitaFacturaOriginal
        End If
        If Me.SolicitaFechaFactura <> "OB" Then
            Me.SolicitaFechaFactura = ConfiguracionProductoIngreso.SolicitaFechaFactura
        End If

        If Me.SolicitaFechaCaducidad <> "OB" Then
            Me.SolicitaFechaCaducidad = ConfiguracionProductoIngreso.SolicitaFechaCaducidad
        End If
        If Me.SolicitaObservacion <> "OB" Then
            Me.SolicitaObservacion = ConfiguracionProductoIngreso.SolicitaObservacion
        End If
        ' From here the product's values replace this instance's unconditionally. Only the
        ' Solicita settings above have the "OB" exception.
        Me.MostrarDatosVerificacion = ConfiguracionProductoIngreso.MostrarDatosVerificacion
        Me.VerificacionAutomatica = ConfiguracionProductoIngreso.VerificacionAutomatica
        Me.VerificaEstadoCalidad = ConfiguracionProductoIngreso.VerificaEstadoCalidad
        Me.VerificaLoteFabricante = ConfiguracionProductoIngreso.VerificaLoteFabricante
        Me.VerificaLoteProveedor = ConfiguracionProductoIngreso.VerificaLoteProveedor
        Me.VerificaLoteInterno = ConfiguracionProductoIngreso.VerificaLoteInterno
        Me.VerificaArmado = ConfiguracionProductoIngreso.VerificaArmado
        Me.VerificaProducto = ConfiguracionProductoIngreso.VerificaProducto
        Me.VerificaFechaCaducidad = ConfiguracionProductoIngreso.VerificaFechaCaducidad
        Me.UbicacionAutomatica = ConfiguracionProductoIngreso.UbicacionAutomatica
        Me.ConfirmacionAutomatica = ConfiguracionProductoIngreso.ConfirmacionAutomatica
        Me.PesarProducto = ConfiguracionProductoIngreso.PesarProducto
        Me.DistribucionIngreso = ConfiguracionProductoIngreso.DistribucionIngreso
        Me.NuevoLoteArmadoCompleto = ConfiguracionProductoIngreso.NuevoLoteArmadoCompleto
        Me.NuevoLoteArmadoIncompleto = ConfiguracionProductoIngreso.NuevoLoteArmadoIncompleto
        Me.AplicaPreVerificacion = ConfiguracionProductoIngreso.AplicaPreVerificacion
        ' Copied as it is. The rule that turns 0 into NULL applies only when this instance is
        ' written back.
        Me.DiasCaducidad = ConfiguracionProductoIngreso.DiasCaducidad
        Me.IngresoConPesos = ConfiguracionProductoIngreso.IngresoConPesos
        ' VerificacionConCajas is the last setting copied. Everything after it keeps its previous
        ' value, and a later Modifica would write those values back.
        Me.VerificacionConCajas = ConfiguracionProductoIngreso.VerificacionConCajas
    End Sub
    ''' <summary>
    ''' Product settings take precedence. Receipt-type settings are used only when no product row
    ''' exists for the key.
    ''' </summary>
    Private Sub _SeleccionaProcesoConfiguracionProductoIngreso()
        ' A fresh instance with no Comando assigned, so this instance's command is not passed to
        ' the product lookup.
        Dim ConfiguracionProductoIngreso As New ConfiguracionProductoIngreso_Class
        ConfiguracionProductoIngreso.IDBodega = Me.IDBodega
        ConfiguracionProductoIngreso.IDCompania = Me.IDCompania
        ' The count and the load below both use these three values.
        ConfiguracionProductoIngreso.IDProducto = Me.IDProducto
        ' Counts product settings by IDBodega, IDCompania and IDProducto. A count of zero falls
        ' back to the receipt-type row, which is looked up by IDBodega, IDCompania and
        ' IDTipoIngreso. IDTipoIngreso must therefore be set before SeleccionaProceso even when
        ' IDProducto is given.
        Dim lngCuenta As Long = CLng(ConfiguracionProductoIngreso.CuentaPorCondicion(ConfiguracionProductoIngreso_Class.OpcionCuenta.CuentaPorLlave))
        ' A failed count stops here with its error copied, and no fallback is tried.
        If Not ConfiguracionProductoIngreso.Err Then
            ' With no product row, the receipt-type row is loaded instead. That path fills the
            ' key, the names and every setting, including IDEtiqueta and NombreTipoIngreso.
            If lngCuenta = 0 Then
                Me._SeleccionaProcesoConfiguracionIngreso()
            Else
                ' Loads the product configuration into that instance. On success its values are
                ' merged into this one.
                ConfiguracionProductoIngreso.SeleccionaProceso()
                ' A failed product load is copied into this instance's Err and ErrorStr, and the
                ' receipt-type row is not tried.
                If Not ConfiguracionProductoIngreso.Err Then
                    Me._AsignaConfiguracionProductoIngreso(ConfiguracionProductoIngreso)
                Else
                    _Err = ConfiguracionProductoIngreso.Err
                    _ErrorStr = ConfiguracionProductoIngreso.ErrorStr
                End If
            End If
        Else
            _Err = ConfiguracionProductoIngreso.Err
            _ErrorStr = ConfiguracionProductoIngreso.ErrorStr
        End If
        ' Only drops the local reference.
        ConfiguracionProductoIngreso = Nothing
    End Sub
    ''' <summary>
    ''' Loads every setting, the key and the lookup names from the single row for the current key.
    ''' It serves SeleccionaProceso directly and is also the fallback when no product configuration
    ''' exists.
    ''' </summary>
    Private Sub _SeleccionaProcesoConfiguracionIngreso()
        ' This must use _SeleccionaLlave rather than _Selecciona. Only the key query returns
        ' CantidadMaximaRecepcion, DesgloseFactura, IDUbicacionDefault, SolicitaPeso,
        ' VerificaPeso, VerificaReciboPC, MuestraProductoRecepcionXPallet and ValidaLoteRecepcion,
        ' which are all read below.
        Dim dtsConfiguracion As DataSet = Me._SeleccionaLlave
        ' Left unassigned, so it is still Nothing when the query fails, and the cleanup at the end
        ' then skips it.
        Dim dtbConfiguracion As DataTable
        ' If the query failed, _Err and _ErrorStr already hold its error and no property is
        ' changed.
        If Not _Err Then
            ' The table is taken by position as the first one, although SeleccionaDB was given the
            ' name ConfiguracionIngreso.
            dtbConfiguracion = dtsConfiguracion.Tables(0)
            ' Only the first row is used. The key IDBodega, IDCompania, IDTipoIngreso is expected
            ' to select at most one row.
            If dtbConfiguracion.Rows.Count > 0 Then
                ' Item returns Object, and assigning it to a typed property converts it at run
                ' time, so a numeric 12 becomes the Long 12.
                Me.IDBodega = dtbConfiguracion.Rows(0).Item("IDBodega")
                _NombreBodega = dtbConfiguracion.Rows(0).Item("NombreBodega")
                Me.IDCompania = dtbConfiguracion.Rows(0).Item("IDCompania")
                _NombreCompania = dtbConfiguracion.Rows(0).Item("NombreCompania")
                ' The key values are reassigned from the row. With the equality WHERE they match
                ' what was set, and the line also converts each value to the property's type.
                Me.IDTipoIngreso = dtbConfiguracion.Rows(0).Item("IDTipoIngreso")
                _NombreTipoIngreso = dtbConfiguracion.Rows(0).Item("NombreTipoIngreso")
                ' IDEstadoCalidad is text, so the Object from the row is converted to String.
                Me.IDEstadoCalidad = dtbConfiguracion.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = dtbConfiguracion.Rows(0).Item("NombreEstadoCalidad")
                Me.IDTipoContenedor = dtbConfiguracion.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = dtbConfiguracion.Rows(0).Item("NombreTipoContenedor")
                Me.IDNivelImpresion = dtbConfiguracion.Rows(0).Item("IDNivelImpresion")
                _NombreNivelImpresion = dtbConfiguracion.Rows(0).Item("NombreNivelImpresion")
                Me.IDCondicionIngreso = dtbConfiguracion.Rows(0).Item("IDCondicionIngreso")
                _NombreCondicionIngreso = dtbConfiguracion.Rows(0).Item("NombreCondicionIngreso")
                ' IDEtiqueta and NombreEtiqueta are set on this path only.
                Me.IDEtiqueta = dtbConfiguracion.Rows(0).Item("IDEtiqueta")
                _NombreEtiqueta = dtbConfiguracion.Rows(0).Item("NombreEtiqueta")
                ' Columns assigned without an IsNull check must not be NULL in the table.
                ' Converting DBNull to String or Integer throws InvalidCastException.
                Me.AplicaModuloCitas = dtbConfiguracion.Rows(0).Item("AplicaModuloCitas")
                Me.AplicaModuloPatios = dtbConfiguracion.Rows(0).Item("AplicaModuloPatios")
                Me.CapturaDoctoEnLinea = dtbConfiguracion.Rows(0).Item("CapturaDoctoEnLinea")
                Me.TomarIDDoctoOriginal = dtbConfiguracion.Rows(0).Item("TomarIDDoctoOriginal")
                Me.PorcentajeReciboAdicional = dtbConfiguracion.Rows(0).Item("PorcentajeReciboAdicional")
                Me.GeneraConjuntoEnAduana = dtbConfiguracion.Rows(0).Item("GeneraConjuntoEnAduana")
                Me.SolicitaEstadoCalidad = dtbConfiguracion.Rows(0).Item("SolicitaEstadoCalidad")
                Me.SolicitaTipoContenedor = dtbConfiguracion.Rows(0).Item("SolicitaTipoContenedor")
                Me.SolicitaArmado = dtbConfiguracion.Rows(0).Item("SolicitaArmado")
                Me.SolicitaLoteFabricante = dtbConfiguracion.Rows(0).Item("SolicitaLoteFabricante")
                Me.SolicitaLoteProveedor = dtbConfiguracion.Rows(0).Item("SolicitaLoteProveedor")
                Me.SolicitaFacturaOriginal = dtbConfiguracion.Rows(0).Item("SolicitaFacturaOriginal")
                Me.SolicitaFechaFactura = dtbConfiguracion.Rows(0).Item("SolicitaFechaFactura")
                Me.SolicitaFechaCaducidad = dtbConfiguracion.Rows(0).Item("SolicitaFechaCaducidad")
                Me.SolicitaObservacion = dtbConfiguracion.Rows(0).Item("SolicitaObservacion")
                Me.MostrarDatosVerificacion = dtbConfiguracion.Rows(0).Item("MostrarDatosVerificacion")
                Me.VerificacionAutomatica = dtbConfiguracion.Rows(0).Item("VerificacionAutomatica")
                Me.VerificaEstadoCalidad = dtbConfiguracion.Rows(0).Item("VerificaEstadoCalidad")
                Me.VerificaLoteFabricante = dtbConfiguracion.Rows(0).Item("VerificaLoteFabricante")
                Me.VerificaLoteProveedor = dtbConfiguracion.Rows(0).Item("VerificaLoteProveedor")
                Me.VerificaLoteInterno = dtbConfiguracion.Rows(0).Item("VerificaLoteInterno")
                Me.VerificaArmado = dtbConfiguracion.Rows(0).Item("VerificaArmado")
                Me.VerificaProducto = dtbConfiguracion.Rows(0).Item("VerificaProducto")
                Me.VerificaFechaCaducidad = dtbConfiguracion.Rows(0).Item("VerificaFechaCaducidad")
                Me.UbicacionAutomatica = dtbConfiguracion.Rows(0).Item("UbicacionAutomatica")
                Me.ConfirmacionAutomatica = dtbConfiguracion.Rows(0).Item("ConfirmacionAutomatica")
                Me.PesarProducto = dtbConfiguracion.Rows(0).Item("PesarProducto")
                Me.DistribucionIngreso = dtbConfiguracion.Rows(0).Item("DistribucionIngreso")
                Me.NuevoLoteArmadoCompleto = dtbConfiguracion.Rows(0).Item("NuevoLoteArmadoCompleto")
                Me.NuevoLoteArmadoIncompleto = dtbConfiguracion.Rows(0).Item("NuevoLoteArmadoIncompleto")
                Me.AplicaPreVerificacion = dtbConfiguracion.Rows(0).Item("AplicaPreVerificacion")
                ' IIf evaluates both branches, so Item is read even for a NULL column. That
                ' returns DBNull.Value without error, and the IsNull test then picks Nothing,
                ' which becomes 0 in the Integer property. A stored NULL and a stored 0 therefore
                ' load the same, matching the write side, which turns 0 into NULL.
                Me.DiasCaducidad = IIf(dtbConfiguracion.Rows(0).IsNull("DiasCaducidad"), Nothing, dtbConfiguracion.Rows(0).Item("DiasCaducidad"))
                Me.IngresoConPesos = dtbConfiguracion.Rows(0).Item("IngresoConPesos")
                Me.VerificacionConCajas = dtbConfiguracion.Rows(0).Item("VerificacionConCajas")
                Me.LoteDeterminaConjunto = dtbConfiguracion.Rows(0).Item("LoteDeterminaConjunto")
                Me.TipoLoteDeterminaConjunto = dtbConfiguracion.Rows(0).Item("TipoLoteDeterminaConjunto")
                Me.VerificaFechaFabricacion = dtbConfiguracion.Rows(0).Item("VerificaFechaFabricacion")
                ' NULL loads as "NO". Any stored value passes through unchanged.
                Me.AplicaMotivoAjuste = IIf(dtbConfiguracion.Rows(0).IsNull("AplicaMotivoAjuste"), "NO", dtbConfiguracion.Rows(0).Item("AplicaMotivoAjuste"))
                ' NULL loads as "SI", the same default that _Agrega and _Modifica write when
                ' VerificaCantidad is Nothing or empty.
                Me.VerificaCantidad = IIf(dtbConfiguracion.Rows(0).IsNull("VerificaCantidad"), "SI", dtbConfiguracion.Rows(0).Item("VerificaCantidad"))
                Me.AplicaControlCalidad = IIf(dtbConfiguracion.Rows(0).IsNull("AplicaControlCalidad"), "NO", dtbConfiguracion.Rows(0).Item("AplicaControlCalidad"))
                ' The string "0" is converted to Integer 0 on assignment.
                Me.ControlCalidadPorcentaje = IIf(dtbConfiguracion.Rows(0).IsNull("ControlCalidadPorcentaje"), "0", dtbConfiguracion.Rows(0).Item("ControlCalidadPorcentaje"))
                ' NULL loads as "", and _Modifica writes "" back as NULL, so an unset value stays
                ' unset across a load and save.
                Me.ControlCalidadIDEstadoCalidad = IIf(dtbConfiguracion.Rows(0).IsNull("ControlCalidadIDEstadoCalidad"), "", dtbConfiguracion.Rows(0).Item("ControlCalidadIDEstadoCalidad"))
                ' The name comes from the LEFT JOIN. It is NULL whenever
                ' ControlCalidadIDEstadoCalidad is NULL or has no matching EstadoCalidad row, and
                ' both cases load as "".
                _NombreControlCalidadEstadoCalidad = IIf(dtbConfiguracion.Rows(0).IsNull("NombreControlCalidadEstadoCalidad"), "", dtbConfiguracion.Rows(0).Item("NombreControlCalidadEstadoCalidad"))
                Me.EnviarAlerta = IIf(dtbConfiguracion.Rows(0).IsNull("EnviarAlerta"), "NO", dtbConfiguracion.Rows(0).Item("EnviarAlerta"))
                Me.Preingreso = IIf(dtbConfiguracion.Rows(0).IsNull("Preingreso"), "NO", dtbConfiguracion.Rows(0).Item("Preingreso"))
                ' The string "0" converts to 0 when assigned to the Integer property.
                Me.FactorCaducidad = IIf(dtbConfiguracion.Rows(0).IsNull("FactorCaducidad"), "0", dtbConfiguracion.Rows(0).Item("FactorCaducidad"))
                Me.AplicaFactorCaducidad = IIf(dtbConfiguracion.Rows(0).IsNull("AplicaFactorCaducidad"), "NO", dtbConfiguracion.Rows(0).Item("AplicaFactorCaducidad"))
                Me.DesgloseFactura = dtbConfiguracion.Rows(0).Item("DesgloseFactura")
                Me.IDUbicacionDefault = dtbConfiguracion.Rows(0).Item("IDUbicacionDefault")


                ' NULL loads as "", and _Modifica writes that back as 'NO'. Example: a row with
                ' SolicitaLoteProveedorDetalle NULL holds 'NO' after one load and save.
                Me.SolicitaLoteProveedorDetalle = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaLoteProveedorDetalle"), "", dtbConfiguracion.Rows(0).Item("SolicitaLoteProveedorDetalle"))
                Me.SolicitaLoteFabricanteDetalle = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaLoteFabricanteDetalle"), "", dtbConfiguracion.Rows(0).Item("SolicitaLoteFabricanteDetalle"))
                Me.SolicitaFechaCaducidadDetalle = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaFechaCaducidadDetalle"), "", dtbConfiguracion.Rows(0).Item("SolicitaFechaCaducidadDetalle"))
                Me.SolicitaEstadoCalidadDetalle = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaEstadoCalidadDetalle"), "", dtbConfiguracion.Rows(0).Item("SolicitaEstadoCalidadDetalle"))
                Me.SolicitaCantidadDetalle = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaCantidadDetalle"), "", dtbConfiguracion.Rows(0).Item("SolicitaCantidadDetalle"))
                ' Goes through the Integer setter, which stores the value in the Object field.
                Me.CantidadMaximaRecepcion = dtbConfiguracion.Rows(0).Item("CantidadMaximaRecepcion")
                Me.ValidaMes = dtbConfiguracion.Rows(0).Item("ValidaMes")
                Me.ValidaFacturaHist = dtbConfiguracion.Rows(0).Item("ValidaFacturaHist")
                Me.SolicitaPedimento = dtbConfiguracion.Rows(0).Item("SolicitaPedimento")
                Me.SolicitaFechaPedimento = dtbConfiguracion.Rows(0).Item("SolicitaFechaPedimento")
                Me.SolicitaManiobra = dtbConfiguracion.Rows(0).Item("SolicitaManiobra")
                ' RecepcionUnitaria and the two Aux settings load NULL as "", which _Modifica then
                ' writes as 'NO'.
                Me.RecepcionUnitaria = IIf(dtbConfiguracion.Rows(0).IsNull("RecepcionUnitaria"), "", dtbConfiguracion.Rows(0).Item("RecepcionUnitaria"))
                Me.VerificaCantidadAux = IIf(dtbConfiguracion.Rows(0).IsNull("VerificaCantidadAux"), "", dtbConfiguracion.Rows(0).Item("VerificaCantidadAux"))
                Me.SolicitaCantidadAux = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaCantidadAux"), "", dtbConfiguracion.Rows(0).Item("SolicitaCantidadAux"))
                ' NULL loads as Nothing, which is 0 for Integer, and _Modifica writes 0 back as
                ' '0'.
                Me.IDTipoIngresoImportacion = IIf(dtbConfiguracion.Rows(0).IsNull("IDTipoIngresoImportacion"), Nothing, dtbConfiguracion.Rows(0).Item("IDTipoIngresoImportacion"))
                Me.IDTipoIngresoExportacion = IIf(dtbConfiguracion.Rows(0).IsNull("IDTipoIngresoExportacion"), Nothing, dtbConfiguracion.Rows(0).Item("IDTipoIngresoExportacion"))
                ' NULL loads as Nothing, and _Modifica writes Nothing as 'NO'.
                Me.ReciboCompleto = IIf(dtbConfiguracion.Rows(0).IsNull("ReciboCompleto"), Nothing, dtbConfiguracion.Rows(0).Item("ReciboCompleto"))
                Me.SolicitaPeso = IIf(dtbConfiguracion.Rows(0).IsNull("SolicitaPeso"), "NO", dtbConfiguracion.Rows(0).Item("SolicitaPeso"))
                Me.VerificaPeso = IIf(dtbConfiguracion.Rows(0).IsNull("VerificaPeso"), "NO", dtbConfiguracion.Rows(0).Item("VerificaPeso"))
                ' The column is VerificaReciboPC while the property is VerificaRecibo. _Modifica
                ' writes it back under the same column name.
                Me.VerificaRecibo = IIf(dtbConfiguracion.Rows(0).IsNull("VerificaReciboPC"), "NO", dtbConfiguracion.Rows(0).Item("VerificaReciboPC"))
                ' NULL loads as "SI", the same default that _Modifica writes for Nothing or empty.
                Me.MuestraProductoRecepcionXPallet = IIf(dtbConfiguracion.Rows(0).IsNull("MuestraProductoRecepcionXPallet"), "SI", dtbConfiguracion.Rows(0).Item("MuestraProductoRecepcionXPallet"))
                ' NULL loads as "Ninguno", matching the default that _Modifica writes.
                Me.ValidaLoteRecepcion = IIf(dtbConfiguracion.Rows(0).IsNull("ValidaLoteRecepcion"), "Ninguno", dtbConfiguracion.Rows(0).Item("ValidaLoteRecepcion"))
            Else
                ' A missing row is reported through _Err, not by an exception. Example: bodega 3,
                ' company 1, receipt type 7 gives a message ending in "3,1,7". The key query uses
                ' inner joins, so a row with no BodegaCompania pair or an unmatched lookup id is
                ' reported the same way.
                _Err = True
                ' Within this method, this is the one place _Err is set directly rather than
                ' copied from a query.
                _ErrorStr = "Falta información en la entidad ConfiguracionIngreso para el IDBodega,IDCompania,IDTipoIngreso "
                _ErrorStr += Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoIngreso.ToString
            End If
        End If
        ' Values were already copied into fields, so disposing the DataSet and table does not
        ' affect them.
        If Not dtsConfiguracion Is Nothing Then
            dtsConfiguracion.Dispose()
            dtsConfiguracion = Nothing
        End If
        If Not dtbConfiguracion Is Nothing Then
            dtbConfiguracion.Dispose()
            dtbConfiguracion = Nothing
        End If
    End Sub
    ''' <summary>
    ''' For String, Nothing and "" both compare equal to Nothing, so an empty IDProducto also takes
    ''' the receipt-type path.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        If Me.IDProducto = Nothing Then
            Me._SeleccionaProcesoConfiguracionIngreso()
        Else
            Me._SeleccionaProcesoConfiguracionProductoIngreso()
        End If
    End Sub
    ''' <summary>
    ''' Same joins as Selecciona, with optional bodega and company filters.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        ' Unlike SeleccionaBusca, this ignores CampoBusca and ValorBusca and filters only on the
        ' IDBodega and IDCompania properties.
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CI.IDBodega,B.Nombre NombreBodega,CI.IDCompania,C.Nombre NombreCompania,"
        strSQL &= " CI.IDTipoIngreso,TI.Nombre NombreTipoIngreso,CI.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,"
        strSQL &= " CI.IDTipoContenedor, TC.Nombre NombreTipoContenedor,CI.IDNivelImpresion,"
        strSQL &= " NI.Nombre NombreNivelImpresion,CI.IDCondicionIngreso, CoI.Nombre NombreCondicionIngreso,"
        strSQL &= " CI.IDEtiqueta, E.Nombre NombreEtiqueta,"
        strSQL &= " AplicaModuloCitas,AplicaModuloPatios,CapturaDoctoEnLinea,TomarIDDoctoOriginal,"
        strSQL &= " PorcentajeReciboAdicional,GeneraConjuntoEnAduana,SolicitaEstadoCalidad,SolicitaTipoContenedor,"
        strSQL &= " SolicitaArmado,SolicitaLoteFabricante,SolicitaLoteProveedor,SolicitaFacturaOriginal,SolicitaFechaFactura,SolicitaFechaCaducidad,"
        strSQL &= " SolicitaObservacion,MostrarDatosVerificacion,VerificacionAutomatica,VerificaEstadoCalidad,VerificaLoteFabricante,"
        strSQL &= " VerificaLoteProveedor,VerificaLoteInterno,VerificaArmado,VerificaProducto,VerificaFechaCaducidad,"
        strSQL &= " UbicacionAutomatica,ConfirmacionAutomatica,PesarProducto,DistribucionIngreso,NuevoLoteArmadoCompleto,"
        strSQL &= " NuevoLoteArmadoIncompleto,AplicaPreVerificacion,DiasCaducidad,IngresoConPesos,VerificacionConCajas,"
        'agregados campos LoteDeterminaConjunto,TipoLoteDeterminaConjunto en sql, se habian omitido
        strSQL &= " CI.LoteDeterminaConjunto,CI.TipoLoteDeterminaConjunto,CI.VerificaFechaFabricacion,CI.AplicaMotivoAjuste, CI.VerificaCantidad, CI.ControlCalidadPorcentaje, CI.ControlCalidadIDEstadoCalidad, EC_CC.Nombre NombreControlCalidadEstadoCalidad, CI.AplicaControlCalidad, CI.EnviarAlerta, CI.PreIngreso, CI.FactorIngreso, CI.AplicaFactorIngreso,"
        strSQL &= " CI.SolicitaLoteProveedorDetalle, CI.SolicitaLoteFabricanteDetalle, CI.SolicitaFechaCaducidadDetalle, CI.SolicitaEstadoCalidadDetalle,CI.SolicitaCantidadDetalle, "
        strSQL &= " CI.ValidaFacturaHist, CI.SolicitaPedimento, CI.SolicitaFechaPedimento, CI.ValidaMes,CI.SolicitaManiobra,CI.RecepcionUnitaria,CI.VerificaCantidadAux,CI.SolicitaCantidadAux,CI.IDTipoIngresoImportacion,CI.IDTipoIngresoExportacion,CI.ReciboCompleto "
        strSQL &= " FROM ConfiguracionIngreso CI"
        strSQL &= " INNER JOIN BodegaCompania BC ON CI.IDBodega = BC.IDBodega AND CI.IDCompania = BC.IDCompania"
        strSQL &= " INNER JOIN Bodega B ON BC.IDBodega = B.IDBodega"
        strSQL &= " INNER JOIN Compania C ON BC.IDCompania = C.IDCompania"
        strSQL &= " INNER JOIN TipoIngreso TI ON CI.IDTipoIngreso = TI.IDTipoIngreso"
        strSQL &= " INNER JOIN EstadoCalidad EC ON CI.IDEstadoCalidad = EC.IDEstadoCalidad"
        strSQL &= " INNER JOIN TipoContenedor TC ON CI.IDTipoContenedor = TC.IDTipoContenedor"
        strSQL &= " INNER JOIN NivelImpresionEtiqueta NI ON CI.IDNivelImpresion = NI.IDNivelImpresion"
        strSQL &= " INNER JOIN CondicionIngreso CoI ON CI.IDCondicionIngreso = CoI.IDCondicionIngreso"
        strSQL &= " INNER JOIN Etiqueta E ON CI.IDEtiqueta = E.IDEtiqueta"
        strSQL &= " LEFT JOIN EstadoCalidad EC_CC ON CI.ControlCalidadIDEstadoCalidad = EC_CC.IDEstadoCalidad"
        strSQL &= " WHERE 1 = 1"
        ' 0 means no filter.
        If Me.IDBodega <> 0 Then
            strSQL &= " AND CI.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL &= " AND CI.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            ' For strings, += concatenates, just as &= does in the other queries.
            strSQL += " ORDER BY CI.IDBodega,CI.IDCompania,CI.IDTipoIngreso"
        Else
            strSQL += " ORDER BY " & Me._Ordenamiento()
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso", Comando)
        Else
            _SeleccionaBuscaGeneral = DBType.SeleccionaDB(strSQL, "ConfiguracionIngreso")
        End If
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
    End Function
    ''' <summary>
    ''' Agrega and each public method below only forward to their private counterpart. What those do
    ''' with Comando, defaults and Err applies unchanged.
    ''' </summary>
    Public Sub Agrega()
        Me._Agrega()
    End Sub
    Public Sub Elimina()
        Me._Elimina()
    End Sub
    Public Sub Modifica()
        Me._Modifica()
    End Sub
    ''' <summary>
    ''' The returned DataSet is not copied into the properties. Use SeleccionaProceso for that.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return Me._Selecciona()
    End Function
    ''' <summary>
    ''' Returns the key row with its extra columns, without copying anything into the properties.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return Me._SeleccionaLlave()
    End Function
    ''' <summary>
    ''' Reads CampoBusca and ValorBusca, whose field names match the list ComboBusqueda offers.
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        Return Me._SeleccionaBusca()
    End Function
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return Me._SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Fills this instance's properties. A missing row sets Err rather than throwing, so check Err
    ''' afterwards.
    ''' </summary>
    Public Sub SeleccionaProceso()
        Me._SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The comma list names the searchable fields offered in ddlBusqueda. Each one must match a
    ''' Case label in _SeleccionaBusca.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The list is passed as one comma-separated string. Compania, which _SeleccionaBusca also
        ' accepts, is not in it.
        Me._ComboBusqueda("IDBodega,Bodega,IDTipoIngreso,TipoIngreso,IDEstadoCalidad,EstadoCalidad", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Fills ComboBox with every receipt type, using Nombre as the text and IDTipoIngreso as the
    ''' value, ordered by IDTipoIngreso. This always runs without Comando, even on a transactional
    ''' instance.
    ''' </summary>
    Public Sub CargaComboTipIngreso(ByRef ComboBox As DropDownList)
        Dim DBType As Object = TipoDB("strConnSQL")
        Dim dtsResultado As DataSet
        ' Stays Nothing when the query fails, and the cleanup below relies on that.
        Dim dtbResultado As DataTable
        Dim rowTemporal As DataRow
        ' NOLOCK reads without taking shared locks, so the list can include rows from uncommitted
        ' transactions.
        Dim strSQL As String = "SELECT IDTipoIngreso, Nombre FROM TipoIngreso(NOLOCK)"
        strSQL &= " ORDER BY IDTipoIngreso"
        dtsResultado = DBType.SeleccionaDB(strSQL, "TipoIngreso")
        _Err = DBType.Err
        _ErrorStr = DBType.ErrorStr
        ' On error the existing items are left as they were. They are cleared only after a
        ' successful read.
        If Not _Err Then
            dtbResultado = dtsResultado.Tables(0)
            ' Clearing here, after a successful read, means an empty TipoIngreso table leaves the
            ' list empty.
            ComboBox.Items.Clear()
            If dtbResultado.Rows.Count > 0 Then
                For Each rowTemporal In dtbResultado.Rows
                    ' Adding a string sets both Text and Value to the name. The next line replaces
                    ' Value with the id, so receipt type 4 named Compra ends with Text Compra and
                    ' Value 4.
                    ComboBox.Items.Add(rowTemporal.Item("Nombre"))
                    ' The item just added is the last one, so its Value is set through Items.Count
                    ' - 1.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = rowTemporal.Item("IDTipoIngreso")
                Next
            End If
        End If
        If Not dtsResultado Is Nothing Then
            dtsResultado.Dispose()
            dtsResultado = Nothing
        End If
        If Not dtbResultado Is Nothing Then
            dtbResultado.Dispose()
            dtbResultado = Nothing
        End If
    End Sub
End Class
