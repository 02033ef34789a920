' Stores and reads rows of table ConfiguracionSurtido, one row for each combination of IDBodega,
' IDCompania and IDTipoSalida. Callers fill the properties and then call Agrega, Modifica or
' Elimina. Each of these builds one SQL statement by string concatenation, runs it through the
' object returned by TipoDB("strConnSQL"), and then copies that object's Err and ErrorStr into
' _Err and _ErrorStr. Selecciona, SeleccionaBusca and SeleccionaBuscaGeneral return DataSets for
' lists and searches. SeleccionaProceso loads the single row named by the three key properties
' back into this object, including the read-only name fields. ComboBusqueda and ComboSeleccion
' work from the TipoBusqueda names, which are also field names that SeleccionaBusca accepts in
' CampoBusca.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Data
Imports System.Data.OleDb

''' <summary>
''' A row's key is the triple IDBodega, IDCompania, IDTipoSalida. _Elimina, _Modifica and
''' _SeleccionaLlave all filter on exactly these three, and _Modifica never rewrites them. To move a
''' configuration to a different key, call Elimina on the old key and then Agrega with the new one.
''' After any public call, callers check _Err and _ErrorStr, because no method here throws on a
''' database failure.
''' </summary>
Public Class ConfiguracionSurtido_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' The key parts are written into SQL with ToString and no quotes. IDBodega and IDCompania are
    ''' Long, while IDTipoSalida is Integer. A zero IDCompania also means "no company filter" in the
    ''' list queries.
    ''' </summary>
    Private _IDBodega, _IDCompania As Long
    ''' <summary>
    ''' AgrupaEmpaque is the one Integer among the packing settings, and 0 means "no value". The
    ''' write methods send 0 as NULL, and _SeleccionaProceso turns a NULL column back into 0, so the
    ''' value survives a load-modify cycle.
    ''' </summary>
    Private _IDTipoSalida, _IDEtiqueta, _IDTipoEmbarque, _IDTipoSurtido, _AgrupaEmpaque As Integer
    ''' <summary>
    ''' Zero means "no value" here too. Both are written as NULL when 0 and read back as 0 when the
    ''' column is NULL.
    ''' </summary>
    Private _IDTipoSalidaImportacion, _IDTipoSalidaExportacion As Integer
    ''' <summary>
    ''' IDEstadoCalidad is a string key, not a number. It is quoted in every statement and matched
    ''' with LIKE in _SeleccionaBusca. The other String fields on these lines are written as quoted
    ''' literals through _Texto.
    ''' </summary>
    Private _IDEstadoCalidad, _AplicaModuloCitas, _AplicaModuloPatios, _CreaDocumentoAutomatico As String
    Private _AplicaCaducidad, _CargaCaptura, _PesarProducto, _TransformacionProducto As String
    ''' <summary>
    ''' IDEstadoCalidadCapturaPedimento is the one field on this line that can become NULL. It is
    ''' written as NULL when it is Nothing or empty, and otherwise as a quoted literal.
    ''' </summary>
    Private _ConfirmaProductoEmpaque, _ConfirmaUbicacion, _CancelaDoctoAsignacion, _ImprimeListaSurtido, _UbicaEmpaque, _CapturaPedimento, _IDEstadoCalidadCapturaPedimento As String
    Private _SolicitarPeso, _SaltaTarea, _CapturaCajas As String
    Private _AsignaExistencias, _ArmadoEmbarque, _LiberacionEmbarque, _SurtidoInterno, _SurtidoEmbarque As String
    Private _VerificacionUbicacion, _VerificacionSurtido, _SeleccionaPrioridad, _CancelaSurtido, _CierreEmbarque As String
    Private _AsignaExistenciaAutomatico, _ArmaEmbarqueAutomatico, _LiberaEmbarqueAutomatico As String
    ''' <summary>
    ''' These settings are always written as quoted text, including when they are Nothing.
    ''' _SeleccionaProceso reads them without a DBNull check, so their columns are expected to hold
    ''' values.
    ''' </summary>
    Private _SurteEmbarqueAutomatico, _CierraEmbarqueAutomatico, _DistribucionSalida, _ForzarReabastoEnSurtido, _Empaque, _VerificaEquipo, _EmpaqueMultipleEtiqueta, _EnviarAlerta As String
    ''' <summary>
    ''' These name fields have no setters. Only _SeleccionaProceso fills them, from the joined
    ''' lookup tables in _SeleccionaLlave. Until that runs they are Nothing.
    ''' </summary>
    Private _NombreBodega, _NombreCompania, _NombreTipoSalida, _NombreEstadoCalidad, _NombreTipoSurtido, _NombreEtiqueta, _NombreTipoEmbarque As String
    Private _Empaque1a1 As String
    ''' <summary>
    ''' AplicaDiasCaducidadDestino and CapturaSeriesCarga become NULL when Nothing or empty.
    ''' EmpaquePorMultiplo is always quoted and lives in a column named EmpaqueMultiple, not
    ''' EmpaquePorMultiplo.
    ''' </summary>
    Private _AplicaDiasCaducidadDestino, _CapturaSeriesCarga, _EmpaquePorMultiplo As String
    ''' <summary>
    ''' SolicitaDatosTransporteEmb is read in _SeleccionaProceso without a DBNull check, unlike
    ''' SolicitaObservacion beside it.
    ''' </summary>
    Private _SolicitaDatosTransporteEmb, _SolicitaObservacion As String

    ''' <summary>
    ''' The explicit values 0 to 5 matter: _ComboSeleccion maps a numeric selection to the member
    ''' name, so 3 yields "TipoSalida". Each name is also a case label that _SeleccionaBusca
    ''' recognises in CampoBusca. Renaming a member therefore breaks the search unless the matching
    ''' case is renamed too.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDTipoSalida = 2
        TipoSalida = 3
        IDEstadoCalidad = 4
        EstadoCalidad = 5
    End Enum

    ''' <summary>
    ''' Part of the key. It is used unquoted in WHERE clauses, and in _SeleccionaBuscaGeneral a
    ''' value of 0 drops the warehouse filter.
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
    ''' Part of the key. In every list query a value of 0 drops the company filter, while
    ''' _SeleccionaLlave filters on it even when it is 0.
    ''' </summary>
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds a string code, so a value containing an apostrophe passes through _Texto before it is
    ''' written.
    ''' </summary>
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property
    Public Property IDTipoSurtido() As Integer
        Get
            Return _IDTipoSurtido
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSurtido = Value
        End Set
    End Property
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(ByVal Value As Integer)
            _IDEtiqueta = Value
        End Set
    End Property
    Public Property IDTipoEmbarque() As Integer
        Get
            Return _IDTipoEmbarque
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEmbarque = Value
        End Set
    End Property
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

    Public Property CreaDocumentoAutomatico() As String
        Get
            Return _CreaDocumentoAutomatico
        End Get
        Set(ByVal Value As String)
            _CreaDocumentoAutomatico = Value
        End Set
    End Property

    Public Property AsignaExistencias() As String
        Get
            Return _AsignaExistencias
        End Get
        Set(ByVal Value As String)
            _AsignaExistencias = Value
        End Set
    End Property

    Public Property ArmadoEmbarque() As String
        Get
            Return _ArmadoEmbarque
        End Get
        Set(ByVal Value As String)
            _ArmadoEmbarque = Value
        End Set
    End Property

    Public Property LiberacionEmbarque() As String
        Get
            Return _LiberacionEmbarque
        End Get
        Set(ByVal Value As String)
            _LiberacionEmbarque = Value
        End Set
    End Property

    Public Property SurtidoInterno() As String
        Get
            Return _SurtidoInterno
        End Get
        Set(ByVal Value As String)
            _SurtidoInterno = Value
        End Set
    End Property

    Public Property SurtidoEmbarque() As String
        Get
            Return _SurtidoEmbarque
        End Get
        Set(ByVal Value As String)
            _SurtidoEmbarque = Value
        End Set
    End Property

    Public Property VerificacionUbicacion() As String
        Get
            Return _VerificacionUbicacion
        End Get
        Set(ByVal Value As String)
            _VerificacionUbicacion = Value
        End Set
    End Property

    Public Property VerificacionSurtido() As String
        Get
            Return _VerificacionSurtido
        End Get
        Set(ByVal Value As String)
            _VerificacionSurtido = Value
        End Set
    End Property

    Public Property SeleccionaPrioridad() As String
        Get
            Return _SeleccionaPrioridad
        End Get
        Set(ByVal Value As String)
            _SeleccionaPrioridad = Value
        End Set
    End Property

    Public Property CancelaSurtido() As String
        Get
            Return _CancelaSurtido
        End Get
        Set(ByVal Value As String)
            _CancelaSurtido = Value
        End Set
    End Property

    Public Property CierreEmbarque() As String
        Get
            Return _CierreEmbarque
        End Get
        Set(ByVal Value As String)
            _CierreEmbarque = Value
        End Set
    End Property

    Public Property AsignaExistenciaAutomatico() As String
        Get
            Return _AsignaExistenciaAutomatico
        End Get
        Set(ByVal Value As String)
            _AsignaExistenciaAutomatico = Value
        End Set
    End Property

    Public Property ArmaEmbarqueAutomatico() As String
        Get
            Return _ArmaEmbarqueAutomatico
        End Get
        Set(ByVal Value As String)
            _ArmaEmbarqueAutomatico = Value
        End Set
    End Property

    Public Property LiberaEmbarqueAutomatico() As String
        Get
            Return _LiberaEmbarqueAutomatico
        End Get
        Set(ByVal Value As String)
            _LiberaEmbarqueAutomatico = Value
        End Set
    End Property

    Public Property SurteEmbarqueAutomatico() As String
        Get
            Return _SurteEmbarqueAutomatico
        End Get
        Set(ByVal Value As String)
            _SurteEmbarqueAutomatico = Value
        End Set
    End Property

    Public Property CierraEmbarqueAutomatico() As String
        Get
            Return _CierraEmbarqueAutomatico
        End Get
        Set(ByVal Value As String)
            _CierraEmbarqueAutomatico = Value
        End Set
    End Property
    Public Property DistribucionSalida() As String
        Get
            Return _DistribucionSalida
        End Get
        Set(ByVal Value As String)
            _DistribucionSalida = Value
        End Set
    End Property

    Public Property ForzarReabastoEnSurtido() As String
        Get
            Return _ForzarReabastoEnSurtido
        End Get
        Set(ByVal Value As String)
            _ForzarReabastoEnSurtido = Value
        End Set
    End Property

    Public Property Empaque() As String
        Get
            Return _Empaque
        End Get
        Set(ByVal Value As String)
            _Empaque = Value
        End Set
    End Property

    Public Property VerificaEquipo() As String
        Get
            Return _VerificaEquipo
        End Get
        Set(ByVal Value As String)
            _VerificaEquipo = Value
        End Set
    End Property


    Public Property EmpaqueMultipleEtiqueta() As String
        Get
            Return _EmpaqueMultipleEtiqueta
        End Get
        Set(ByVal Value As String)
            _EmpaqueMultipleEtiqueta = Value
        End Set
    End Property

    Public Property EnviarAlerta() As String
        Get
            Return _EnviarAlerta
        End Get
        Set(ByVal Value As String)
            _EnviarAlerta = Value
        End Set
    End Property

    Public Property Empaque1a1() As String
        Get
            Return _Empaque1a1
        End Get
        Set(ByVal Value As String)
            _Empaque1a1 = Value
        End Set
    End Property
    ''' <summary>
    ''' 0 is written as NULL. Any other value is quoted in _Agrega but unquoted in _Modifica, for
    ''' example '4' on insert and 4 on update.
    ''' </summary>
    Public Property AgrupaEmpaque() As Integer
        Get
            Return _AgrupaEmpaque
        End Get
        Set(ByVal Value As Integer)
            _AgrupaEmpaque = Value
        End Set
    End Property
    Public Property AplicaDiasCaducidadDestino() As String
        Get
            Return _AplicaDiasCaducidadDestino
        End Get
        Set(ByVal Value As String)
            _AplicaDiasCaducidadDestino = Value
        End Set
    End Property

    Public Property CapturaSeriesCarga() As String
        Get
            Return _CapturaSeriesCarga
        End Get
        Set(ByVal Value As String)
            _CapturaSeriesCarga = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing column is EmpaqueMultiple. Only this property's name differs; the stored value
    ''' is the same.
    ''' </summary>
    Public Property EmpaquePorMultiplo() As String
        Get
            Return _EmpaquePorMultiplo
        End Get
        Set(ByVal Value As String)
            _EmpaquePorMultiplo = Value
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

    Public Property AplicaCaducidad() As String
        Get
            Return _AplicaCaducidad
        End Get
        Set(ByVal Value As String)
            _AplicaCaducidad = Value
        End Set
    End Property

    Public Property CargaCaptura() As String
        Get
            Return _CargaCaptura
        End Get
        Set(ByVal Value As String)
            _CargaCaptura = Value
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

    Public Property TransformacionProducto() As String
        Get
            Return _TransformacionProducto
        End Get
        Set(ByVal Value As String)
            _TransformacionProducto = Value
        End Set
    End Property

    Public Property ConfirmaProductoEmpaque() As String
        Get
            Return _ConfirmaProductoEmpaque
        End Get
        Set(ByVal Value As String)
            _ConfirmaProductoEmpaque = Value
        End Set
    End Property

    Public Property ConfirmaUbicacion() As String
        Get
            Return _ConfirmaUbicacion
        End Get
        Set(ByVal Value As String)
            _ConfirmaUbicacion = Value
        End Set
    End Property

    Public Property CancelaDoctoAsignacion() As String
        Get
            Return _CancelaDoctoAsignacion
        End Get
        Set(ByVal Value As String)
            _CancelaDoctoAsignacion = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing column is spelled ImprimirListaSurtido. Any new SQL must use the column
    ''' spelling, not the property name.
    ''' </summary>
    Public Property ImprimeListaSurtido() As String
        Get
            Return _ImprimeListaSurtido
        End Get
        Set(ByVal Value As String)
            _ImprimeListaSurtido = Value
        End Set
    End Property

    Public Property UbicaEmpaque() As String
        Get
            Return _UbicaEmpaque
        End Get
        Set(ByVal Value As String)
            _UbicaEmpaque = Value
        End Set
    End Property

    Public Property CapturaPedimento() As String
        Get
            Return _CapturaPedimento
        End Get
        Set(ByVal Value As String)
            _CapturaPedimento = Value
        End Set
    End Property
    ''' <summary>
    ''' Writing Nothing or "" stores NULL. A NULL column loads back as Nothing.
    ''' </summary>
    Public Property IDEstadoCalidadCapturaPedimento() As String
        Get
            Return _IDEstadoCalidadCapturaPedimento
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidadCapturaPedimento = Value
        End Set
    End Property

    ''' <summary>
    ''' 0 is written as NULL and anything else as a quoted number, so 12 becomes '12'. A NULL column
    ''' loads back as 0.
    ''' </summary>
    Public Property IDTipoSalidaImportacion() As Integer
        Get
            Return _IDTipoSalidaImportacion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalidaImportacion = Value
        End Set
    End Property

    Public Property IDTipoSalidaExportacion() As Integer
        Get
            Return _IDTipoSalidaExportacion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalidaExportacion = Value
        End Set
    End Property

    Public Property SolicitarPeso() As String
        Get
            Return _SolicitarPeso
        End Get
        Set(ByVal Value As String)
            _SolicitarPeso = Value
        End Set
    End Property

    ''' <summary>
    ''' The backing column is SaltarTarea, with an r, in every statement.
    ''' </summary>
    Public Property SaltaTarea() As String
        Get
            Return _SaltaTarea
        End Get
        Set(ByVal Value As String)
            _SaltaTarea = Value
        End Set
    End Property

    Public Property CapturaCajas() As String
        Get
            Return _CapturaCajas
        End Get
        Set(ByVal Value As String)
            _CapturaCajas = Value
        End Set
    End Property

    Public Property SolicitaDatosTransporteEmb() As String
        Get
            Return _SolicitaDatosTransporteEmb
        End Get
        Set(ByVal Value As String)
            _SolicitaDatosTransporteEmb = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only. It is set only by a successful SeleccionaProceso, from B.Nombre joined through
    ''' BodegaCompania.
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

    Public ReadOnly Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
    End Property

    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    Public ReadOnly Property NombreTipoSurtido() As String
        Get
            Return _NombreTipoSurtido
        End Get
    End Property

    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property

    Public ReadOnly Property NombreTipoEmbarque() As String
        Get
            Return _NombreTipoEmbarque
        End Get
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
    ''' Caja 'A' becomes Caja ''A''. Only apostrophes are changed, and numeric values never pass
    ''' through here.
    ''' </summary>
    Private Function _Texto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Inserts one row from the current properties. The column list and the VALUES list must stay
    ''' in the same order, so any new column has to be added at the matching position in both. It
    ''' also has to be added to the SELECT lists and to _SeleccionaProceso.
    ''' </summary>
    Private Sub _Agrega()
        Dim ConnSQL As Object, Registro As String

        ' The connection object is late-bound, so EjecutaDB, Err and ErrorStr are resolved at run
        ' time.
        ConnSQL = TipoDB("strConnSQL")

        Registro = "INSERT INTO ConfiguracionSurtido (IDBodega,IDCompania,IDTipoSalida,"
        Registro = Registro & " IDEstadoCalidad,IDTipoSurtido,IDEtiqueta,IDTipoEmbarque,AplicaModuloCitas,AplicaModuloPatios,CreaDocumentoAutomatico,"
        Registro = Registro & " AsignaExistencias,ArmadoEmbarque,LiberacionEmbarque,SurtidoInterno,SurtidoEmbarque,"
        Registro = Registro & " VerificacionUbicacion,VerificacionSurtido,SeleccionaPrioridad,CancelaSurtido,CierreEmbarque,"
        Registro = Registro & " AsignaExistenciaAutomatico,ArmaEmbarqueAutomatico,LiberaEmbarqueAutomatico,"
        Registro = Registro & " SurteEmbarqueAutomatico,CierraEmbarqueAutomatico,DistribucionSalida,ForzarReabastoEnSurtido,Empaque,VerificaEquipo,EmpaqueMultipleEtiqueta,"
        ' The column names here differ from some property names: ImprimirListaSurtido holds
        ' ImprimeListaSurtido, and further on EmpaqueMultiple and SaltarTarea hold
        ' EmpaquePorMultiplo and SaltaTarea.
        Registro = Registro & " PesarProducto, Transformacionproducto, idtiposalidaimportacion, idtiposalidaexportacion, ConfirmaProductoEmpaque, confirmaubicacion,  cancelaDoctoAsignacion, ImprimirListaSurtido, UbicaEmpaque, CapturaPedimento, IDEstadoCalidadCapturaPedimento,   "
        Registro = Registro & " EnviarAlerta,Empaque1a1,AgrupaEmpaque,AplicaDiasCaducidadDestino,CapturaSeriesCarga,EmpaqueMultiple,SolicitaObservacion,AplicaCaducidad,CargaCaptura,SolicitarPeso,SaltarTarea,CapturaCajas,SolicitaDatosTransporteEmb)"
        ' The quoting is spread over the lines that follow. Each line closes the previous value
        ' and opens the next one. A line ending in ",'" starts a quoted literal, and one ending in
        ' "," leaves the next value unquoted or lets an IIf bring its own quotes.
        Registro = Registro & " VALUES ("
        ' The three key values are numbers and go in unquoted. With IDBodega 1, IDCompania 2 and
        ' IDTipoSalida 3, the statement begins VALUES (1,2,3,'.
        Registro = Registro & Me.IDBodega.ToString & ","
        Registro = Registro & Me.IDCompania.ToString & ","
        Registro = Registro & Me.IDTipoSalida.ToString & ",'"
        Registro = Registro & _Texto(Me.IDEstadoCalidad) & "',"
        Registro = Registro & Me.IDTipoSurtido.ToString & ","
        Registro = Registro & Me.IDEtiqueta.ToString & ","
        Registro = Registro & Me.IDTipoEmbarque.ToString & ",'"
        Registro = Registro & _Texto(Me.AplicaModuloCitas) & "','"
        Registro = Registro & _Texto(Me.AplicaModuloPatios) & "','"
        Registro = Registro & _Texto(Me.CreaDocumentoAutomatico) & "','"
        Registro = Registro & _Texto(Me.AsignaExistencias) & "','"
        Registro = Registro & _Texto(Me.ArmadoEmbarque) & "','"
        Registro = Registro & _Texto(Me.LiberacionEmbarque) & "','"
        Registro = Registro & _Texto(Me.SurtidoInterno) & "','"
        Registro = Registro & _Texto(Me.SurtidoEmbarque) & "','"
        Registro = Registro & _Texto(Me.VerificacionUbicacion) & "','"
        Registro = Registro & _Texto(Me.VerificacionSurtido) & "','"
        Registro = Registro & _Texto(Me.SeleccionaPrioridad) & "','"
        Registro = Registro & _Texto(Me.CancelaSurtido) & "','"
        Registro = Registro & _Texto(Me.CierreEmbarque) & "','"
        Registro = Registro & _Texto(Me.AsignaExistenciaAutomatico) & "','"
        Registro = Registro & _Texto(Me.ArmaEmbarqueAutomatico) & "','"
        Registro = Registro & _Texto(Me.LiberaEmbarqueAutomatico) & "','"
        Registro = Registro & _Texto(Me.SurteEmbarqueAutomatico) & "','"
        Registro = Registro & _Texto(Me.CierraEmbarqueAutomatico) & "','"
        Registro = Registro & _Texto(Me.DistribucionSalida) & "','"
        Registro = Registro & _Texto(Me.ForzarReabastoEnSurtido) & "','"
        Registro = Registro & _Texto(Me.Empaque) & "','"
        Registro = Registro & _Texto(Me.VerificaEquipo) & "','"
        Registro = Registro & _Texto(Me.EmpaqueMultipleEtiqueta) & "','"
        Registro = Registro & _Texto(PesarProducto) & "','"
        ' This line ends with "'," rather than "','" because the next two values come from IIf and
        ' carry their own quotes or the word NULL.
        Registro = Registro & _Texto(TransformacionProducto) & "',"
        ' A value of 0 gives NULL, and 5 gives '5'. IIf evaluates both branches, so the quoted
        ' text is built even when NULL is chosen.
        Registro = Registro & IIf(IDTipoSalidaImportacion = 0, "NULL", "'" & IDTipoSalidaImportacion.ToString & "'") & ","
        Registro = Registro & IIf(IDTipoSalidaExportacion = 0, "NULL", "'" & IDTipoSalidaExportacion.ToString & "'") & ",'"
        Registro = Registro & _Texto(ConfirmaProductoEmpaque) & "','"
        Registro = Registro & _Texto(Me.ConfirmaUbicacion) & "','"
        Registro = Registro & _Texto(Me.CancelaDoctoAsignacion) & "','"
        Registro = Registro & _Texto(Me.ImprimeListaSurtido) & "','"
        Registro = Registro & _Texto(Me.UbicaEmpaque) & "','"
        Registro = Registro & _Texto(Me.CapturaPedimento) & "',"
        ' For strings, VB's = Nothing is also true for "", so both an unset value and an empty
        ' value are stored as NULL rather than as ''.
        Registro = Registro & IIf(Me.IDEstadoCalidadCapturaPedimento = Nothing, "NULL", "'" & _Texto(Me.IDEstadoCalidadCapturaPedimento) & "'") & ",'"
        Registro = Registro & _Texto(Me.EnviarAlerta) & "','"
        Registro = Registro & _Texto(Me.Empaque1a1) & "',"
        ' Here a nonzero AgrupaEmpaque is quoted. The database converts '4' to the column's type,
        ' while _Modifica sends it without quotes.
        Registro = Registro & IIf(AgrupaEmpaque = 0, "NULL", "'" & AgrupaEmpaque.ToString & "'") & ","
        Registro = Registro & IIf(Me.AplicaDiasCaducidadDestino = Nothing, "NULL", "'" & _Texto(Me.AplicaDiasCaducidadDestino) & "'") & ","
        Registro = Registro & IIf(Me.CapturaSeriesCarga = Nothing, "NULL", "'" & _Texto(Me.CapturaSeriesCarga) & "'") & ",'"
        ' EmpaquePorMultiplo fills the EmpaqueMultiple column listed in the header at the same
        ' position.
        Registro = Registro & _Texto(Me.EmpaquePorMultiplo) & "','"
        Registro = Registro & _Texto(Me.SolicitaObservacion) & "','"
        Registro = Registro & _Texto(Me.AplicaCaducidad) & "','"
        Registro = Registro & _Texto(Me.CargaCaptura) & "','"
        Registro = Registro & _Texto(Me.SolicitarPeso) & "','"
        Registro = Registro & _Texto(Me.SaltaTarea) & "','"
        Registro = Registro & _Texto(Me.CapturaCajas) & "','"
        ' The last value closes both its quote and the VALUES parenthesis.
        Registro = Registro & _Texto(Me.SolicitaDatosTransporteEmb) & "')"

        ' The outcome is not returned. The next two lines copy it into _Err and _ErrorStr, which
        ' is where callers of Agrega must look.
        ConnSQL.EjecutaDB(Registro)

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

    End Sub

    ''' <summary>
    ''' Removes the row whose key matches all three properties. Only the key properties are read, so
    ''' the other fields may be left unset.
    ''' </summary>
    Private Sub _Elimina()
        Dim ConnSQL As Object, Registro As String

        ConnSQL = TipoDB("strConnSQL")

        ' The key values are concatenated without quotes. With all three at 0, it matches only a
        ' row keyed 0, 0, 0.
        Registro = "DELETE FROM ConfiguracionSurtido"
        Registro = Registro & " WHERE IDBodega = " & Me.IDBodega.ToString
        Registro = Registro & "   AND IDCompania = " & Me.IDCompania.ToString
        Registro = Registro & "   AND IDTipoSalida = " & Me.IDTipoSalida.ToString

        ConnSQL.EjecutaDB(Registro)
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column with the current property values. Properties left unset are
    ''' written as empty text, or as NULL where the zero/Nothing rule applies. For that reason the
    ''' usual order is SeleccionaProceso, then change some properties, then Modifica. The key
    ''' columns are not changed; they only select the row.
    ''' </summary>
    Private Sub _Modifica()
        Dim ConnSQL As Object, Registro As String

        ConnSQL = TipoDB("strConnSQL")

        Registro = "UPDATE ConfiguracionSurtido SET "
        ' The SET list follows the same column spellings as _Agrega, so a column added there needs
        ' an entry here too.
        Registro = Registro & " IDEstadoCalidad = '" & _Texto(Me.IDEstadoCalidad) & "',"
        Registro = Registro & " IDTipoSurtido = " & Me.IDTipoSurtido.ToString & ","
        Registro = Registro & " IDEtiqueta = " & Me.IDEtiqueta.ToString & ","
        Registro = Registro & " IDTipoEmbarque = " & Me.IDTipoEmbarque.ToString & ","
        Registro = Registro & " AplicaModuloCitas = '" & _Texto(Me.AplicaModuloCitas) & "',"
        Registro = Registro & " AplicaModuloPatios = '" & _Texto(Me.AplicaModuloPatios) & "',"
        Registro = Registro & " CreaDocumentoAutomatico ='" & _Texto(Me.CreaDocumentoAutomatico) & "',"
        Registro = Registro & " AsignaExistencias ='" & _Texto(Me.AsignaExistencias) & "',"
        Registro = Registro & " ArmadoEmbarque ='" & _Texto(Me.ArmadoEmbarque) & "',"
        Registro = Registro & " LiberacionEmbarque ='" & _Texto(Me.LiberacionEmbarque) & "',"
        Registro = Registro & " SurtidoInterno ='" & _Texto(Me.SurtidoInterno) & "',"
        Registro = Registro & " SurtidoEmbarque ='" & _Texto(Me.SurtidoEmbarque) & "',"
        Registro = Registro & " VerificacionUbicacion ='" & _Texto(Me.VerificacionUbicacion) & "',"
        Registro = Registro & " VerificacionSurtido ='" & _Texto(Me.VerificacionSurtido) & "',"
        Registro = Registro & " SeleccionaPrioridad ='" & _Texto(Me.SeleccionaPrioridad) & "',"
        Registro = Registro & " CancelaSurtido ='" & _Texto(Me.CancelaSurtido) & "',"
        Registro = Registro & " CierreEmbarque ='" & _Texto(Me.CierreEmbarque) & "',"
        Registro = Registro & " AsignaExistenciaAutomatico ='" & _Texto(Me.AsignaExistenciaAutomatico) & "',"
        Registro = Registro & " ArmaEmbarqueAutomatico ='" & _Texto(Me.ArmaEmbarqueAutomatico) & "',"
        Registro = Registro & " LiberaEmbarqueAutomatico ='" & _Texto(Me.LiberaEmbarqueAutomatico) & "',"
        Registro = Registro & " SurteEmbarqueAutomatico ='" & _Texto(Me.SurteEmbarqueAutomatico) & "',"
        Registro = Registro & " CierraEmbarqueAutomatico ='" & _Texto(Me.CierraEmbarqueAutomatico) & "',"
        Registro = Registro & " DistribucionSalida ='" & _Texto(Me.DistribucionSalida) & "',"
        Registro = Registro & " ForzarReabastoEnSurtido = '" & _Texto(Me.ForzarReabastoEnSurtido) & "',"
        Registro = Registro & " Empaque = '" & _Texto(Me.Empaque) & "',"
        Registro = Registro & " VerificaEquipo = '" & _Texto(Me.VerificaEquipo) & "',"
        Registro = Registro & " EmpaqueMultipleEtiqueta = '" & _Texto(Me.EmpaqueMultipleEtiqueta) & "',"
        Registro = Registro & " PesarProducto = '" & _Texto(Me.PesarProducto) & "',"
        Registro = Registro & " Transformacionproducto = '" & _Texto(Me.TransformacionProducto) & "',"
        Registro = Registro & " ConfirmaProductoEmpaque = '" & _Texto(Me.ConfirmaProductoEmpaque) & "',"
        Registro = Registro & " confirmaubicacion = '" & _Texto(Me.ConfirmaUbicacion) & "',"
        Registro = Registro & " cancelaDoctoAsignacion = '" & _Texto(Me.CancelaDoctoAsignacion) & "',"
        Registro = Registro & " ImprimirListaSurtido = '" & _Texto(Me.ImprimeListaSurtido) & "',"
        Registro = Registro & " UbicaEmpaque = '" & _Texto(Me.UbicaEmpaque) & "',"
        Registro = Registro & " CapturaPedimento = '" & _Texto(Me.CapturaPedimento) & "',"
        ' Same NULL rule as the insert: Nothing or "" becomes NULL, otherwise it is a quoted and
        ' escaped literal.
        Registro = Registro & " IDEstadoCalidadCapturaPedimento = " & IIf(Me.IDEstadoCalidadCapturaPedimento = Nothing, "NULL", "'" & _Texto(Me.IDEstadoCalidadCapturaPedimento) & "'") & ","
        Registro = Registro & " IDTipoSalidaImportacion = " & IIf(IDTipoSalidaImportacion = 0, "NULL", "'" & IDTipoSalidaImportacion.ToString & "'") & ","
        Registro = Registro & " IDTipoSalidaExportacion = " & IIf(IDTipoSalidaExportacion = 0, "NULL", "'" & IDTipoSalidaExportacion.ToString & "'") & ","
        Registro = Registro & " EnviarAlerta = '" & _Texto(Me.EnviarAlerta) & "',"
        Registro = Registro & " Empaque1a1 = '" & _Texto(Me.Empaque1a1) & "',"
        ' Unlike _Agrega, a nonzero AgrupaEmpaque is unquoted here. A value of 4 gives
        ' AgrupaEmpaque = 4, and 0 gives NULL.
        Registro = Registro & " AgrupaEmpaque = " & IIf(AgrupaEmpaque = 0, "NULL", AgrupaEmpaque.ToString) & ","
        Registro = Registro & " AplicaDiasCaducidadDestino = " & IIf(Me.AplicaDiasCaducidadDestino = Nothing, "NULL", "'" & _Texto(Me.AplicaDiasCaducidadDestino) & "'") & ","
        Registro = Registro & " CapturaSeriesCarga = " & IIf(Me.CapturaSeriesCarga = Nothing, "NULL", "'" & _Texto(Me.CapturaSeriesCarga) & "'") & ","
        ' The property EmpaquePorMultiplo maps to column EmpaqueMultiple, as in the insert.
        Registro = Registro & " EmpaqueMultiple = '" & _Texto(Me.EmpaquePorMultiplo) & "',"
        Registro = Registro & " SolicitaObservacion = '" & _Texto(Me.SolicitaObservacion) & "',"
        Registro = Registro & " AplicaCaducidad = '" & _Texto(Me.AplicaCaducidad) & "',"
        Registro = Registro & " CargaCaptura = '" & _Texto(Me.CargaCaptura) & "',"
        Registro = Registro & " SolicitarPeso = '" & _Texto(Me.SolicitarPeso) & "',"
        Registro = Registro & " SaltarTarea = '" & _Texto(Me.SaltaTarea) & "',"
        Registro = Registro & " CapturaCajas = '" & _Texto(Me.CapturaCajas) & "',"
        ' This is the last SET item and has no trailing comma, because the WHERE clause follows.
        Registro = Registro & " SolicitaDatosTransporteEmb = '" & _Texto(Me.SolicitaDatosTransporteEmb) & "'"
        ' The row is located only by the key triple. If no row matches, the statement changes
        ' nothing.
        Registro = Registro & " WHERE IDBodega = " & Me.IDBodega.ToString
        Registro = Registro & " AND IDCompania = " & Me.IDCompania.ToString
        Registro = Registro & " AND IDTipoSalida = " & Me.IDTipoSalida.ToString

        ConnSQL.EjecutaDB(Registro)
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists configurations with the names of their warehouse, company, exit type, quality state,
    ''' supply type, label and shipment type. The comma-separated FROM list plus the equalities in
    ''' WHERE act as inner joins. A configuration row missing a match in any of the eight lookup
    ''' tables, including the BodegaCompania link, is left out of the result.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim ConnSQL As Object, Registro As String, Ds As DataSet

        ConnSQL = TipoDB("strConnSQL")

        ' The lookup names are aliased as NombreBodega, NombreCompania and so on. These are the
        ' column names _SeleccionaProceso reads through _SeleccionaLlave, which uses the same
        ' aliases.
        Registro = "SELECT CS.IDBodega,B.Nombre NombreBodega,CS.IDCompania,C.Nombre NombreCompania,CS.IDTipoSalida,"
        Registro = Registro & " TS.Nombre NombreTipoSalida,CS.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,CS.IDTipoSurtido,"
        Registro = Registro & " TSu.Nombre NombreTipoSurtido,CS.IDEtiqueta, E.Nombre NombreEtiqueta,"
        Registro = Registro & " CS.IDTipoEmbarque, TE.Nombre NombreTipoEmbarque,"
        Registro = Registro & " AplicaModuloCitas,AplicaModuloPatios,CreaDocumentoAutomatico,"
        Registro = Registro & " AsignaExistencias,ArmadoEmbarque,LiberacionEmbarque,SurtidoInterno,SurtidoEmbarque,"
        Registro = Registro & " VerificacionUbicacion,VerificacionSurtido,SeleccionaPrioridad,CancelaSurtido,CierreEmbarque,"
        Registro = Registro & " AsignaExistenciaAutomatico,ArmaEmbarqueAutomatico,LiberaEmbarqueAutomatico,"
        Registro = Registro & " CS.PesarProducto, CS.Transformacionproducto, CS.IDTipoSalidaImportacion, CS.IDTipoSalidaExportacion, CS.ConfirmaProductoEmpaque, CS.ConfirmaUbicacion,  CS.CancelaDoctoAsignacion, CS.ImprimirListaSurtido, CS.UbicaEmpaque, CS.CapturaPedimento,  CS.IDEstadoCalidadCapturaPedimento,   "
        ' This column list does not include CapturaCajas, which _SeleccionaLlave does select. Code
        ' that reads this DataSet cannot expect that column.
        Registro = Registro & " SurteEmbarqueAutomatico,CierraEmbarqueAutomatico,DistribucionSalida,ForzarReabastoEnSurtido,CS.Empaque,CS.VerificaEquipo,cs.EmpaqueMultipleEtiqueta, CS.EnviarAlerta, CS.AgrupaEmpaque, CS.Empaque1a1, CS.AplicaDiasCaducidadDestino, CS.CapturaSeriesCarga, CS.EmpaqueMultiple, CS.SolicitaObservacion , CS.AplicaCaducidad , CS.CargaCaptura, CS.SolicitarPeso, CS.SaltarTarea, CS.SolicitaDatosTransporteEmb "
        Registro = Registro & " FROM ConfiguracionSurtido CS, BodegaCompania BC, Bodega B, Compania C, TipoSalida TS,"
        Registro = Registro & " EstadoCalidad EC, TipoSurtido TSu, Etiqueta E, TipoEmbarque TE"
        ' Warehouse and company are reached through BodegaCompania. A configuration row only
        ' appears if its IDBodega/IDCompania pair is registered there.
        Registro = Registro & " WHERE CS.IDBodega = BC.IDBodega"
        Registro = Registro & " AND CS.IDCompania = BC.IDCompania"
        Registro = Registro & " AND BC.IDBodega = B.IDBodega"
        Registro = Registro & " AND BC.IDCompania = C.IDCompania"
        Registro = Registro & " AND CS.IDTipoSalida = TS.IDTipoSalida"
        Registro = Registro & " AND CS.IDEstadoCalidad = EC.IDEstadoCalidad"
        Registro = Registro & " AND CS.IDTipoSurtido = TSu.IDTipoSurtido"
        Registro = Registro & " AND CS.IDEtiqueta = E.IDEtiqueta"
        Registro = Registro & " AND CS.IDTipoEmbarque = TE.IDTipoEmbarque"

        ' A zero IDCompania lists every company. There is no warehouse filter in this query.
        If Me.IDCompania <> 0 Then Registro = Registro & " AND CS.IDCompania = " & Me.IDCompania.ToString

        ' When either CampoOrdena or TipoOrdena is empty, the default order by key is used.
        ' Otherwise both are placed into ORDER BY exactly as given. They must therefore name a
        ' column this query exposes, such as CS.IDTipoSalida or NombreBodega, and a direction such
        ' as ASC or DESC.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Registro = Registro & " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSalida"
        Else
            Registro = Registro & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        ' The result table is named ConfiguracionSurtido inside the returned DataSet.
        Ds = ConnSQL.SeleccionaDB(Registro, "ConfiguracionSurtido")

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Returns the joined row for the exact key triple. All three filters are always applied, even
    ''' when a value is 0. The same lookup joins apply, so a row without matching lookup entries is
    ''' not found even though it exists in ConfiguracionSurtido.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim ConnSQL As Object, Registro As String, Ds As DataSet

        ConnSQL = TipoDB("strConnSQL")

        Registro = "SELECT CS.IDBodega,B.Nombre NombreBodega,CS.IDCompania,C.Nombre NombreCompania,CS.IDTipoSalida,"
        Registro = Registro & " TS.Nombre NombreTipoSalida,CS.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,CS.IDTipoSurtido,"
        Registro = Registro & " TSu.Nombre NombreTipoSurtido,CS.IDEtiqueta, E.Nombre NombreEtiqueta,"
        Registro = Registro & " CS.IDTipoEmbarque, TE.Nombre NombreTipoEmbarque,"
        Registro = Registro & " AplicaModuloCitas,AplicaModuloPatios,CreaDocumentoAutomatico,"
        Registro = Registro & " AsignaExistencias,ArmadoEmbarque,LiberacionEmbarque,SurtidoInterno,SurtidoEmbarque,"
        Registro = Registro & " VerificacionUbicacion,VerificacionSurtido,SeleccionaPrioridad,CancelaSurtido,CierreEmbarque,"
        Registro = Registro & " AsignaExistenciaAutomatico,ArmaEmbarqueAutomatico,LiberaEmbarqueAutomatico,"
        Registro = Registro & " CS.PesarProducto, CS.Transformacionproducto, CS.IDTipoSalidaImportacion, CS.IDTipoSalidaExportacion, CS.ConfirmaProductoEmpaque, CS.ConfirmaUbicacion,  CS.CancelaDoctoAsignacion, CS.ImprimirListaSurtido, CS.UbicaEmpaque, CS.CapturaPedimento,  CS.IDEstadoCalidadCapturaPedimento,   "
        ' Includes CapturaCajas. _SeleccionaProceso depends on this, because it reads that column
        ' from this DataSet.
        Registro = Registro & " SurteEmbarqueAutomatico,CierraEmbarqueAutomatico,DistribucionSalida,ForzarReabastoEnSurtido,CS.Empaque,CS.VerificaEquipo,cs.EmpaqueMultipleEtiqueta,CS.EnviarAlerta, CS.AgrupaEmpaque, CS.Empaque1a1, CS.AplicaDiasCaducidadDestino, CS.CapturaSeriesCarga, CS.EmpaqueMultiple, CS.SolicitaObservacion , CS.AplicaCaducidad , CS.CargaCaptura, CS.SolicitarPeso, CS.SaltarTarea,CS.CapturaCajas, CS.SolicitaDatosTransporteEmb "
        Registro = Registro & " FROM ConfiguracionSurtido CS, BodegaCompania BC, Bodega B, Compania C, TipoSalida TS,"
        Registro = Registro & " EstadoCalidad EC, TipoSurtido TSu, Etiqueta E, TipoEmbarque TE"
        ' The key filters come first. The join conditions below are the same as in _Selecciona.
        Registro = Registro & " WHERE CS.IDBodega = " & Me.IDBodega.ToString
        Registro = Registro & " AND CS.IDCompania = " & Me.IDCompania.ToString
        Registro = Registro & " AND CS.IDTipoSalida = " & Me.IDTipoSalida.ToString
        Registro = Registro & " AND CS.IDBodega = BC.IDBodega"
        Registro = Registro & " AND CS.IDCompania = BC.IDCompania"
        Registro = Registro & " AND BC.IDBodega = B.IDBodega"
        Registro = Registro & " AND BC.IDCompania = C.IDCompania"
        Registro = Registro & " AND CS.IDTipoSalida = TS.IDTipoSalida"
        Registro = Registro & " AND CS.IDEstadoCalidad = EC.IDEstadoCalidad"
        Registro = Registro & " AND CS.IDTipoSurtido = TSu.IDTipoSurtido"
        Registro = Registro & " AND CS.IDEtiqueta = E.IDEtiqueta"
        Registro = Registro & " AND CS.IDTipoEmbarque = TE.IDTipoEmbarque"

        ' Only the DataSet is returned. Turning an empty result into an error happens in
        ' _SeleccionaProceso.
        Ds = ConnSQL.SeleccionaDB(Registro, "ConfiguracionSurtido")

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Same joined listing as _Selecciona, with one extra filter chosen by CampoBusca and built
    ''' from ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim ConnSQL As Object, Registro As String, Ds As DataSet

        ConnSQL = TipoDB("strConnSQL")

        Registro = "SELECT CS.IDBodega,B.Nombre NombreBodega,CS.IDCompania,C.Nombre NombreCompania,CS.IDTipoSalida,"
        Registro = Registro & " TS.Nombre NombreTipoSalida,CS.IDEstadoCalidad,EC.Nombre NombreEstadoCalidad,CS.IDTipoSurtido,"
        Registro = Registro & " TSu.Nombre NombreTipoSurtido,CS.IDEtiqueta, E.Nombre NombreEtiqueta,"
        Registro = Registro & " CS.IDTipoEmbarque, TE.Nombre NombreTipoEmbarque,"
        Registro = Registro & " AplicaModuloCitas,AplicaModuloPatios,CreaDocumentoAutomatico,"
        Registro = Registro & " AsignaExistencias,ArmadoEmbarque,LiberacionEmbarque,SurtidoInterno,SurtidoEmbarque,"
        Registro = Registro & " VerificacionUbicacion,VerificacionSurtido,SeleccionaPrioridad,CancelaSurtido,CierreEmbarque,"
        Registro = Registro & " AsignaExistenciaAutomatico,ArmaEmbarqueAutomatico,LiberaEmbarqueAutomatico,"
        Registro = Registro & " CS.PesarProducto, CS.Transformacionproducto, CS.IDTipoSalidaImportacion, CS.IDTipoSalidaExportacion, CS.ConfirmaProductoEmpaque, CS.ConfirmaUbicacion,  CS.CancelaDoctoAsignacion, CS.ImprimirListaSurtido, CS.UbicaEmpaque, CS.CapturaPedimento,  CS.IDEstadoCalidadCapturaPedimento,   "
        Registro = Registro & " SurteEmbarqueAutomatico,CierraEmbarqueAutomatico,DistribucionSalida,ForzarReabastoEnSurtido,CS.Empaque,CS.VerificaEquipo,CS.EmpaqueMultipleEtiqueta, CS.EnviarAlerta, CS.AgrupaEmpaque, CS.Empaque1a1, CS.AplicaDiasCaducidadDestino, CS.CapturaSeriesCarga, CS.EmpaqueMultiple, CS.SolicitaObservacion , CS.AplicaCaducidad , CS.CargaCaptura, CS.SolicitarPeso, CS.SaltarTarea, CS.SolicitaDatosTransporteEmb "
        Registro = Registro & " FROM ConfiguracionSurtido CS, BodegaCompania BC, Bodega B, Compania C, TipoSalida TS,"
        Registro = Registro & " EstadoCalidad EC, TipoSurtido TSu, Etiqueta E, TipoEmbarque TE"
        Registro = Registro & " WHERE CS.IDBodega = BC.IDBodega"
        Registro = Registro & " AND CS.IDCompania = BC.IDCompania"
        Registro = Registro & " AND BC.IDBodega = B.IDBodega"
        Registro = Registro & " AND BC.IDCompania = C.IDCompania"
        Registro = Registro & " AND CS.IDTipoSalida = TS.IDTipoSalida"
        Registro = Registro & " AND CS.IDEstadoCalidad = EC.IDEstadoCalidad"
        Registro = Registro & " AND CS.IDTipoSurtido = TSu.IDTipoSurtido"
        Registro = Registro & " AND CS.IDEtiqueta = E.IDEtiqueta"
        Registro = Registro & " AND CS.IDTipoEmbarque = TE.IDTipoEmbarque"

        ' The company filter is applied before the search filter. With IDCompania set and
        ' CampoBusca "IDCompania", both conditions apply.
        If Me.IDCompania <> 0 Then Registro = Registro & " AND CS.IDCompania = " & Me.IDCompania.ToString

        ' Only the listed names add a condition. Any other CampoBusca value, including an empty
        ' one, returns the unfiltered joined list.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of the text, so "12abc" filters on 12, and text
                ' with no leading digits filters on 0.
                Registro = Registro & " AND CS.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                ' Name searches are prefix matches with escaped apostrophes, so "Nor" becomes LIKE
                ' 'Nor%'.
                Registro = Registro & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDCompania"
                Registro = Registro & " AND CS.IDCompania = " & Val(ValorBusca).ToString
            Case "Compania"
                Registro = Registro & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoSalida"
                Registro = Registro & " AND CS.IDTipoSalida = " & Val(ValorBusca).ToString
            Case "TipoSalida"
                Registro = Registro & " AND TS.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoCalidad"
                ' IDEstadoCalidad is text, so it is matched by prefix like the name fields rather
                ' than by Val.
                Registro = Registro & " AND CS.IDEstadoCalidad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "EstadoCalidad"
                Registro = Registro & " AND EC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' EmpaqueMultipleEtiqueta is the only search that requires an exact match on the whole
            ' value.
            Case "EmpaqueMultipleEtiqueta"
                Registro = Registro & " AND CS.EmpaqueMultipleEtiqueta = '" & Replace(ValorBusca, "'", "''") & "'"
        End Select

        ' Same ordering rule as _Selecciona: verbatim CampoOrdena and TipoOrdena, or the key order
        ' when either is empty.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Registro = Registro & " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSalida"
        Else
            Registro = Registro & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Ds = ConnSQL.SeleccionaDB(Registro, "ConfiguracionSurtido")

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Loads the row for the current key triple into this object. On success it overwrites every
    ''' property, including the key values, and fills the read-only name fields. If _SeleccionaLlave
    ''' reports an error, nothing is copied and _Err keeps that error.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet
        Dim Dt As DataTable

        ' _SeleccionaLlave sets _Err, so the check below reflects the query itself.
        Ds = _SeleccionaLlave()

        If Not _Err Then
            Dt = Ds.Tables(0)
            ' Only the first row is copied. An empty table is turned into an error further down.
            If Dt.Rows.Count > 0 Then
                ' These columns are assigned without a DBNull check. VB converts the returned
                ' Object to each property's type, so these columns are expected to hold values.
                Me.IDBodega = Dt.Rows(0).Item("IDBodega")
                _NombreBodega = Dt.Rows(0).Item("NombreBodega")
                Me.IDCompania = Dt.Rows(0).Item("IDCompania")
                _NombreCompania = Dt.Rows(0).Item("NombreCompania")
                Me.IDTipoSalida = Dt.Rows(0).Item("IDTipoSalida")
                _NombreTipoSalida = Dt.Rows(0).Item("NombreTipoSalida")
                Me.IDEstadoCalidad = Dt.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = Dt.Rows(0).Item("NombreEstadoCalidad")
                Me.IDTipoSurtido = Dt.Rows(0).Item("IDTipoSurtido")
                _NombreTipoSurtido = Dt.Rows(0).Item("NombreTipoSurtido")
                Me.IDEtiqueta = Dt.Rows(0).Item("IDEtiqueta")
                _NombreEtiqueta = Dt.Rows(0).Item("NombreEtiqueta")
                Me.IDTipoEmbarque = Dt.Rows(0).Item("IDTipoEmbarque")
                _NombreTipoEmbarque = Dt.Rows(0).Item("NombreTipoEmbarque")
                Me.AplicaModuloCitas = Dt.Rows(0).Item("AplicaModuloCitas")
                Me.AplicaModuloPatios = Dt.Rows(0).Item("AplicaModuloPatios")
                Me.CreaDocumentoAutomatico = Dt.Rows(0).Item("CreaDocumentoAutomatico")
                Me.AsignaExistencias = Dt.Rows(0).Item("AsignaExistencias")
                Me.ArmadoEmbarque = Dt.Rows(0).Item("ArmadoEmbarque")
                Me.LiberacionEmbarque = Dt.Rows(0).Item("LiberacionEmbarque")
                Me.SurtidoInterno = Dt.Rows(0).Item("SurtidoInterno")
                Me.SurtidoEmbarque = Dt.Rows(0).Item("SurtidoEmbarque")
                Me.VerificacionUbicacion = Dt.Rows(0).Item("VerificacionUbicacion")
                Me.VerificacionSurtido = Dt.Rows(0).Item("VerificacionSurtido")
                Me.SeleccionaPrioridad = Dt.Rows(0).Item("SeleccionaPrioridad")
                Me.CancelaSurtido = Dt.Rows(0).Item("CancelaSurtido")
                Me.CierreEmbarque = Dt.Rows(0).Item("CierreEmbarque")
                Me.AsignaExistenciaAutomatico = Dt.Rows(0).Item("AsignaExistenciaAutomatico")
                Me.ArmaEmbarqueAutomatico = Dt.Rows(0).Item("ArmaEmbarqueAutomatico")
                Me.LiberaEmbarqueAutomatico = Dt.Rows(0).Item("LiberaEmbarqueAutomatico")
                Me.SurteEmbarqueAutomatico = Dt.Rows(0).Item("SurteEmbarqueAutomatico")
                Me.CierraEmbarqueAutomatico = Dt.Rows(0).Item("CierraEmbarqueAutomatico")
                Me.DistribucionSalida = Dt.Rows(0).Item("DistribucionSalida")
                Me.ForzarReabastoEnSurtido = Dt.Rows(0).Item("ForzarReabastoEnSurtido")
                Me.Empaque = Dt.Rows(0).Item("Empaque")
                Me.VerificaEquipo = Dt.Rows(0).Item("VerificaEquipo")
                Me.EmpaqueMultipleEtiqueta = Dt.Rows(0).Item("EmpaqueMultipleEtiqueta")
                Me.EnviarAlerta = Dt.Rows(0).Item("EnviarAlerta")
                ' IIf returns Nothing for a NULL column, and assigning Nothing to this Integer
                ' property gives 0. _Modifica then writes that 0 back as NULL.
                Me.AgrupaEmpaque = IIf(IsDBNull(Dt.Rows(0).Item("AgrupaEmpaque")) = True, Nothing, Dt.Rows(0).Item("AgrupaEmpaque"))
                ' For the String properties, a NULL column becomes Nothing. Where the write
                ' methods test = Nothing, that Nothing is stored as NULL again.
                Me.Empaque1a1 = IIf(IsDBNull(Dt.Rows(0).Item("Empaque1a1")) = True, Nothing, Dt.Rows(0).Item("Empaque1a1"))
                Me.AplicaDiasCaducidadDestino = IIf(IsDBNull(Dt.Rows(0).Item("AplicaDiasCaducidadDestino")) = True, Nothing, Dt.Rows(0).Item("AplicaDiasCaducidadDestino"))
                Me.CapturaSeriesCarga = IIf(IsDBNull(Dt.Rows(0).Item("CapturaSeriesCarga")) = True, Nothing, Dt.Rows(0).Item("CapturaSeriesCarga"))
                ' Reads column EmpaqueMultiple into EmpaquePorMultiplo, matching the mapping used
                ' when writing.
                Me.EmpaquePorMultiplo = IIf(IsDBNull(Dt.Rows(0).Item("EmpaqueMultiple")) = True, Nothing, Dt.Rows(0).Item("EmpaqueMultiple"))
                Me.SolicitaObservacion = IIf(IsDBNull(Dt.Rows(0).Item("SolicitaObservacion")) = True, Nothing, Dt.Rows(0).Item("SolicitaObservacion"))
                Me.AplicaCaducidad = IIf(IsDBNull(Dt.Rows(0).Item("AplicaCaducidad")) = True, Nothing, Dt.Rows(0).Item("AplicaCaducidad"))
                Me.CargaCaptura = IIf(IsDBNull(Dt.Rows(0).Item("CargaCaptura")) = True, Nothing, Dt.Rows(0).Item("CargaCaptura"))
                Me.SolicitarPeso = IIf(IsDBNull(Dt.Rows(0).Item("SolicitarPeso")) = True, Nothing, Dt.Rows(0).Item("SolicitarPeso"))
                ' Reads column SaltarTarea into SaltaTarea.
                Me.SaltaTarea = IIf(IsDBNull(Dt.Rows(0).Item("SaltarTarea")) = True, Nothing, Dt.Rows(0).Item("SaltarTarea"))
                Me.CapturaCajas = IIf(IsDBNull(Dt.Rows(0).Item("CapturaCajas")) = True, Nothing, Dt.Rows(0).Item("CapturaCajas"))
                ' Unlike its neighbours, this column is read without a DBNull check.
                Me.SolicitaDatosTransporteEmb = Dt.Rows(0).Item("SolicitaDatosTransporteEmb")
                Me.PesarProducto = IIf(IsDBNull(Dt.Rows(0).Item("PesarProducto")) = True, Nothing, Dt.Rows(0).Item("PesarProducto"))
                Me.TransformacionProducto = IIf(IsDBNull(Dt.Rows(0).Item("TransformacionProducto")) = True, Nothing, Dt.Rows(0).Item("TransformacionProducto"))
                ' A NULL column becomes 0, which the write methods turn back into NULL.
                Me.IDTipoSalidaImportacion = IIf(IsDBNull(Dt.Rows(0).Item("IDTipoSalidaImportacion")) = True, Nothing, Dt.Rows(0).Item("IDTipoSalidaImportacion"))
                Me.IDTipoSalidaExportacion = IIf(IsDBNull(Dt.Rows(0).Item("IDTipoSalidaExportacion")) = True, Nothing, Dt.Rows(0).Item("IDTipoSalidaExportacion"))
                Me.ConfirmaProductoEmpaque = IIf(IsDBNull(Dt.Rows(0).Item("ConfirmaProductoEmpaque")) = True, Nothing, Dt.Rows(0).Item("ConfirmaProductoEmpaque"))
                Me.ConfirmaUbicacion = IIf(IsDBNull(Dt.Rows(0).Item("ConfirmaUbicacion")) = True, Nothing, Dt.Rows(0).Item("ConfirmaUbicacion"))
                Me.CancelaDoctoAsignacion = IIf(IsDBNull(Dt.Rows(0).Item("CancelaDoctoAsignacion")) = True, Nothing, Dt.Rows(0).Item("CancelaDoctoAsignacion"))
                ' Reads column ImprimirListaSurtido into ImprimeListaSurtido.
                Me.ImprimeListaSurtido = IIf(IsDBNull(Dt.Rows(0).Item("ImprimirListaSurtido")) = True, Nothing, Dt.Rows(0).Item("ImprimirListaSurtido"))
                Me.UbicaEmpaque = IIf(IsDBNull(Dt.Rows(0).Item("UbicaEmpaque")) = True, Nothing, Dt.Rows(0).Item("UbicaEmpaque"))
                Me.CapturaPedimento = IIf(IsDBNull(Dt.Rows(0).Item("CapturaPedimento")) = True, Nothing, Dt.Rows(0).Item("CapturaPedimento"))
                Me.IDEstadoCalidadCapturaPedimento = IIf(IsDBNull(Dt.Rows(0).Item("IDEstadoCalidadCapturaPedimento")) = True, Nothing, Dt.Rows(0).Item("IDEstadoCalidadCapturaPedimento"))
            Else
                ' No row was found for the key, so an error is raised by hand. The message ends
                ' with the key, for example "…IDTipoSalida 1,2,3" for warehouse 1, company 2 and
                ' exit type 3.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionSurtido para el IDBodega,IDCompania,IDTipoSalida "
                _ErrorStr &= Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoSalida.ToString
            End If
        End If

        ' The DataSet is disposed whether or not the load succeeded. Every value needed has
        ' already been copied into fields.
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns raw configuration rows from ConfiguracionSurtido alone, with no lookup joins and no
    ''' name columns. Unlike the joined queries, it also returns rows whose lookup entries are
    ''' missing.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim ConnSQL As Object, Registro As String, Ds As DataSet

        ConnSQL = TipoDB("strConnSQL")

        ' CapturaCajas is not in this column list, although _SeleccionaLlave selects it.
        Registro = "SELECT IDBodega,IDCompania,IDTipoSalida,IDEstadoCalidad,IDTipoSurtido,IDEtiqueta,IDTipoEmbarque,"
        Registro = Registro & " AplicaModuloCitas,AplicaModuloPatios,CreaDocumentoAutomatico,"
        Registro = Registro & " AsignaExistencias,ArmadoEmbarque,LiberacionEmbarque,SurtidoInterno,SurtidoEmbarque,"
        Registro = Registro & " VerificacionUbicacion,VerificacionSurtido,SeleccionaPrioridad,CancelaSurtido,CierreEmbarque,"
        Registro = Registro & " AsignaExistenciaAutomatico,ArmaEmbarqueAutomatico,LiberaEmbarqueAutomatico,"
        Registro = Registro & " PesarProducto, Transformacionproducto, IDTipoSalidaImportacion, IDTipoSalidaExportacion, ConfirmaProductoEmpaque, ConfirmaUbicacion,  CancelaDoctoAsignacion, ImprimirListaSurtido, UbicaEmpaque, CapturaPedimento,  IDEstadoCalidadCapturaPedimento,   "
        Registro = Registro & " SurteEmbarqueAutomatico,CierraEmbarqueAutomatico,DistribucionSalida,ForzarReabastoEnSurtido,Empaque,VerificaEquipo,EmpaqueMultipleEtiqueta,EnviarAlerta,AgrupaEmpaque,Empaque1a1,AplicaDiasCaducidadDestino,CapturaSeriesCarga,EmpaqueMultiple, SolicitaObservacion, AplicaCaducidad, CargaCaptura, SolicitarPeso, SaltarTarea, SolicitaDatosTransporteEmb "
        Registro = Registro & " FROM ConfiguracionSurtido"
        ' WHERE 1 = 1 lets each optional filter below start with AND, whether or not the other one
        ' was added.
        Registro = Registro & " WHERE 1 = 1"

        ' Each filter is added only when its value is nonzero. With both at 0, every row in the
        ' table is returned.
        If Me.IDBodega <> 0 Then Registro = Registro & " AND IDBodega = " & Me.IDBodega.ToString
        If Me.IDCompania <> 0 Then Registro = Registro & " AND IDCompania = " & Me.IDCompania.ToString

        ' The default order uses unqualified names because only one table is queried. A custom
        ' CampoOrdena must also be unqualified here, not prefixed with CS.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            Registro = Registro & " ORDER BY IDBodega,IDCompania,IDTipoSalida"
        Else
            Registro = Registro & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        Ds = ConnSQL.SeleccionaDB(Registro, "ConfiguracionSurtido")

        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Turns a numeric TipoBusqueda value into the member's name, so 0 gives "IDBodega" and 5 gives
    ''' "EstadoCalidad". A number outside 0 to 5 matches no case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim TipoCombo As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                TipoCombo = TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                TipoCombo = TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDTipoSalida
                TipoCombo = TipoBusqueda.IDTipoSalida.ToString
            Case TipoBusqueda.TipoSalida
                TipoCombo = TipoBusqueda.TipoSalida.ToString
            Case TipoBusqueda.IDEstadoCalidad
                TipoCombo = TipoBusqueda.IDEstadoCalidad.ToString
            Case TipoBusqueda.EstadoCalidad
                TipoCombo = TipoBusqueda.EstadoCalidad.ToString
        End Select

        Return TipoCombo
    End Function

    ''' <summary>
    ''' Public entry point for the insert. Set every property first, including the three key values.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Public entry point for the delete. Only the three key properties need to be set.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Public entry point for the update. It writes every non-key column, so load the row with
    ''' SeleccionaProceso before changing only some fields.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' Returns the joined list, filtered by company only when IDCompania is nonzero.
    ''' </summary>
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Returns the joined row or rows for the exact key triple, without copying anything into this
    ''' object.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    ''' <summary>
    ''' Set CampoBusca and ValorBusca before calling. An unrecognised CampoBusca returns the
    ''' unfiltered list.
    ''' </summary>
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Returns raw table rows filtered by whichever of IDBodega and IDCompania are nonzero.
    ''' </summary>
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    ''' <summary>
    ''' Fills this object from the database. Check _Err afterwards, because a missing row is
    ''' reported there rather than thrown.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes the six TipoBusqueda names as one comma-separated list,
    ''' "IDBodega,Bodega,IDTipoSalida,TipoSalida,IDEstadoCalidad,EstadoCalidad", together with the
    ''' control to fill. The list order follows the enum values, so an item's position maps back to
    ''' its name through ComboSeleccion. SeleccionaBusca also accepts IDCompania, Compania and
    ''' EmpaqueMultipleEtiqueta, which are not offered in this list.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        _ComboBusqueda(TipoBusqueda.IDBodega.ToString & "," _
                & TipoBusqueda.Bodega.ToString & "," _
                & TipoBusqueda.IDTipoSalida.ToString & "," _
                & TipoBusqueda.TipoSalida.ToString & "," _
                & TipoBusqueda.IDEstadoCalidad.ToString & "," _
                & TipoBusqueda.EstadoCalidad.ToString, ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Used to turn the position chosen in the combo back into the name to assign to CampoBusca, so
    ''' position 1 gives "Bodega".
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function


End Class
