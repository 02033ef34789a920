' Ids that the pages pass to Seguridad_Class.Valida (IDSistema, IDModulo, IDSubModulo, IDProceso) under
' these names; the numbers are those the pages of the same area pass as plain numbers.
Public Enum Accion
    ''' <summary>
    ''' Alta, AgregarNuevo and agregar are all 2, so they compare equal and ToString on any of them
    ''' may return any of the three names. Escritura is 4 here, unlike TipoPermiso.Escritura.
    ''' </summary>
    Alta = 2
    AgregarNuevo = 2
    Eliminar = 3
    Escritura = 4
    agregar = 2
End Enum

Public Enum AccionID
    Alta = 2
    Baja = 3
    Modificacion = 4
End Enum

Public Enum Accion_Inventario
    Visualizacion = 12
End Enum

''' <summary>
''' Agregar, Guardar and acc_Alta share 2, Borrar and acc_Bajas share 3, and Modificar and
''' acc_Modificacion share 4. In a Select Case on this enum, the first Case that matches any alias
''' is the one that runs.
''' </summary>
Public Enum Acciones
    Agregar = 2
    Borrar = 3
    Guardar = 2
    Modificar = 4
    acc_Alta = 2
    acc_Bajas = 3
    acc_Modificacion = 4
End Enum

Public Enum AccionesOpciones
    Alta = 2
End Enum

Public Enum Catalogos
    RangoDestino = 97
End Enum

Public Enum CategoriaAcceso
    catalogos = 1
End Enum

Public Enum EN_FORMULARIOS
    CU_ProductoSustituto = 82
End Enum

Public Enum FAM
    ALM_AreaCajon = 105
End Enum

Public Enum FormularioEnum
    inv_CierreInventarioCiclicoDet = 9
End Enum

Public Enum Func
    MonitoreoGeneral = 51
End Enum

Public Enum LinksCelsius
    DocumentoIngreso = 13
End Enum

Public Enum MenuSeccion
    Administracion_Naves = 89
End Enum

Public Enum MenuSistema
    Administracion_Seccion = 5
End Enum

''' <summary>
''' Enums.Modulos, SEG_Class.Modulos and Enumerado.Modulos are separate types with other numbers, so
''' the qualifier decides the value. Here Inventario and wmAdministracionMonitoreo are both 1.
''' </summary>
Public Enum Modulos
    Inventario = 1
    Producto = 4
    modu_Mantenimiento = 114
    wmAdministracionMonitoreo = 1
End Enum

Public Enum ModulosLM
    Operaciones = 1
End Enum

Public Enum NivelEnum
    agrega = 2
    elimina = 3
    modifica = 4
End Enum

Public Enum ObjetoLM
    Documentos_CierreInventarioCiclico = 2
End Enum

Public Enum ObjetosMonitoreo
    wobMonitoreoRastreoDocEnt = 4
End Enum

Public Enum Opcion
    Salidas_Relaciones_CierreEmbarques = 5
End Enum

Public Enum OpcionID
    IDTipoTransporteAnden_ABC = 119
End Enum

Public Enum OpcionesCatServiciosLogisticos
    _Menu = 2
End Enum

Public Enum OpcionesCatalogos
    ServiciosLogisticos = 3
End Enum

Public Enum OpcionesMenuProcesos
    tra = 13
End Enum

Public Enum OpcionesSubMenu
    tra_TrasladoDocumentosInventario = 1
End Enum

Public Enum Pagina
    Pasillo_Cajon_ABC = 106
    Ruta = 50
End Enum

''' <summary>
''' ConfiguracionUbicacion is 58 here and in _PaginasSeguridadEnum, while Pagina, the singular name,
''' is a separate enum with different members.
''' </summary>
Public Enum Paginas
    ConfiguracionUbicacion = 58
    EstadoCantidadConjuntoAgrupado = 16
End Enum

Public Enum PaginasClave
    CveUsuarios = 5
End Enum

Public Enum Pantalla
    c_ProcesoSubmodulo = 184
End Enum

Public Enum PermisoID
    Show = 51
End Enum

Public Enum Permisos
    Alta = 2
    Baja = 3
    Edita = 4
End Enum

''' <summary>
''' Declaration order does not set the numbers: DELETE is listed first but is 3, INSERT is 2 and
''' UPDATE is 4.
''' </summary>
Public Enum SECURITY
    DELETE = 3
    INSERT = 2
    UPDATE = 4
End Enum

Public Enum Seccion
    inv_EtiquetaInventarioInicial = 7
End Enum

Public Enum Secciones
    Tablas = 5
End Enum

Public Enum Sistemas
    LORSANIX = 1
End Enum

Public Enum SubArea
    FINANZAS = 1
End Enum

Public Enum SubMenu
    OperandoEmbarques = 2
    Salidas_Relaciones = 7
End Enum

''' <summary>
''' ALM and Catalogos are both 5, so either name sends the same number.
''' </summary>
Public Enum SubSistemas
    ALM = 5
    Catalogos = 5
End Enum

Public Enum SubTiposOperacion
    DespachoManual = 5
    DetallePackingList = 56
End Enum

Public Enum Submodulo_Inventario
    Ubicaciones = 4
End Enum

''' <summary>
''' Agrega and Agregar both equal 2; Ejecuta is 5, the only value here outside the 2 to 4 add,
''' delete and modify range.
''' </summary>
Public Enum TipoAcceso
    Agrega = 2
    Agregar = 2
    Borra = 3
    Ejecuta = 5
    Modifica = 4
End Enum

''' <summary>
''' LORSANIX and SIA are both 1, so Enum.GetName for 1 returns only one of the two names.
''' </summary>
Public Enum TipoAplicacion
    LORSANIX = 1
    SIA = 1
End Enum

Public Enum TipoMenu
    CATMUNICIPIOS = 5
End Enum

Public Enum TipoOpcion
    Privilegiado = 4
End Enum

''' <summary>
''' Escritura is 2 here, the add number, whereas Accion.Escritura is 4; the same name maps to
''' different numbers in the two enums.
''' </summary>
Public Enum TipoPermiso
    Agregar = 2
    Borrar = 3
    Escritura = 2
    Modificar = 4
End Enum

''' <summary>
''' TipoPermisos.Consulta is 60 and TiposPermisos.Consulta is 1; the type names differ by one
''' letter, so that letter changes the number passed.
''' </summary>
Public Enum TipoPermisos
    Consulta = 60
End Enum

Public Enum TipoSeguridad
    Formas = 1
End Enum

Public Enum TipoServicio
    Personal = 1
End Enum

Public Enum TipoSistema
    TMS = 1
End Enum

Public Enum TipoSubMenu
    Configuracion = 5
End Enum

Public Enum TiposPermisos
    Alta = 2
    Consulta = 1
End Enum

Public Enum TypeOfForm
    Formulario_de_Tipos_de_Etiquetas_Maestras = 118
End Enum

Public Enum TypeOfOperation
    Alta = 2
End Enum

Public Enum _ArbolModulosSeguridadEnum
    Catalogos = 5
End Enum

Public Enum _ModuloSeguridadEnum
    Almacenes = 1
End Enum

Public Enum _OpcionesSeguridadEnum
    Agrega = 2
    Elimina = 3
    Modifica = 4
End Enum

Public Enum _PaginasSeguridadEnum
    ConfiguracionUbicacion = 58
End Enum

Public Enum eAcciones
    Consulta = 1
End Enum

Public Enum eMenu
    eCatalogos = 1
End Enum

Public Enum eModulos
    Documentos = 1
    Radio = 1
End Enum

Public Enum eOpciones
    Radio = 30
End Enum

Public Enum eOpcionesSistema
    CancelarBatch = 13
End Enum

''' <summary>
''' eConsultar is 40, apart from the 2, 3 and 4 used for add, delete and modify.
''' </summary>
Public Enum ePermiso
    eAgregar = 2
    eConsultar = 40
    eEliminar = 3
    eModificar = 4
End Enum

Public Enum eProcesos
    radio = 8
End Enum

Public Enum eSubMenu
    eBodegas = 5
End Enum

Public Enum eSubModulos
    Batch = 2
End Enum

Public Enum enumAplicaciones
    RF = 1
End Enum

Public Enum enumModulosRF
    Empaque = 8
End Enum

Public Enum enumOpcionesMenu
    Acceso = 5
End Enum

Public Enum enumTareasRF
    Surtido = 21
    SurtidoConsolida = 23
    SurtidoOtro = 24
End Enum

Public Enum iPermisos_Ctte
    Catalogo_ArmadoOrigen = 84
End Enum

''' <summary>
''' Altas 2, Bajas 3 and Cambios 4 repeat the add, delete and modify numbering, so
''' iTipoPermiso_Ctte.Bajas equals 3 just as Permisos.Baja does.
''' </summary>
Public Enum iTipoPermiso_Ctte
    Altas = 2
    Bajas = 3
    Cambios = 4
End Enum
