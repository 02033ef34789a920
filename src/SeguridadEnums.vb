''' <summary>
''' Ids that the pages pass to Valida, named by the pages as Seguridad_Class.X.Y. The numbers are the
''' IDSistema, IDModulo, IDSubModulo and IDProceso rows of Permiso/ProcesoSubModulo that the pages of the
''' same area pass as plain numbers (process 1 consulta, 2 alta, 3 baja, 4 modifica, 5 ejecuta).
''' </summary>
Partial Public Class Seguridad_Class

    Public Enum Acceso
        FULL = 5
    End Enum

    ''' <summary>
    ''' Accesar and Modificar both equal 4, so they compare equal, and Enum.GetName or ToString
    ''' gives the same single name for either one.
    ''' </summary>
    Public Enum Accion
        Accesar = 4
        Agregar = 2
        Borrar = 3
        Modificar = 4
    End Enum

    Public Enum Apartado
        ent_Desglose_btnAcuseRecibo = 5
    End Enum

    Public Enum Aplicacion
        LORSANIX = 1
        Stock = 4
    End Enum

    Public Enum Aplicativos
        COMUNES = 1
    End Enum

    Public Enum Application
        Web = 4
    End Enum

    Public Enum Carpeta
        Entradas = 1
    End Enum

    Public Enum Catalogos
        ConfiguracionSecuencia = 224
    End Enum

    Public Enum Empresa
        LORSANIX = 1
    End Enum

    Public Enum Entidad
        Menu = 1
        SurtidoPorAnden = 39
    End Enum

    Public Enum Estados
        Alta = 2
    End Enum

    Public Enum Form
        Salidas_sld_ArmaEmbarque = 4
    End Enum

    Public Enum Forma
        ConjuntoVerDet = 40
        DoctosSalida = 20
    End Enum

    Public Enum Funcion
        Agrega = 2
        Borra = 3
        Modifica = 4
    End Enum

    Public Enum GrupoOpciones
        ReportePersonal = 7
    End Enum

    Public Enum Intranet
        Stock = 1
    End Enum

    Public Enum ItemMenus
        Ajustes = 5
    End Enum

    ''' <summary>
    ''' Menu holds ids and, under Citas, the pages of the appointments menu.
    ''' </summary>
    Public Class Menu
        ''' <summary>
        ''' These three are plain Integer constants rather than enum members, so a page refers to
        ''' them as Seguridad_Class.Menu.Catalogos and similar, with no enum type name in between.
        ''' </summary>
        Public Const Catalogos As Integer = 5
        Public Const Informes As Integer = 4
        Public Const Procesos As Integer = 8

        ''' <summary>
        ''' Because Citas is nested, its members are written
        ''' Seguridad_Class.Menu.Citas.MoniMonitoreoCitaTransporte.
        ''' </summary>
        Public Enum Citas
            MoniMonitoreoCitaTransporte = 48
        End Enum
    End Class

    ''' <summary>
    ''' Consultas, General, Inventarios and Salidas all equal 1, so they cannot be told apart once
    ''' passed. Salida (54) and Salidas (1) differ by one letter but pick different rows.
    ''' </summary>
    Public Enum Modulo
        Catalogos = 5
        Citas = 4
        Consultas = 1
        Documentos = 2
        General = 1
        Inventarios = 1
        Salida = 54
        Salidas = 1
    End Enum

    Public Enum ModuloID
        Radio = 1
    End Enum

    ''' <summary>
    ''' Operativo and Productos share the value 1.
    ''' </summary>
    Public Enum Modulos
        Operativo = 1
        PERSONAL = 5
        Productos = 1
    End Enum

    Public Enum ModulosPersonal
        Reportes = 6
    End Enum

    Public Enum Objeto
        OpcionMenu = 1
    End Enum

    Public Enum Opcion
        EntradasRecibidas = 13
        EstacionUbicacion = 117
        TIPOTRANSPORTE = 122
    End Enum

    Public Enum OpcionMenu
        invCuentaInventarioPor = 36
    End Enum

    Public Enum Opciones
        Accesar = 2
    End Enum

    Public Enum Pagina
        ent_Desglose = 19
    End Enum

    Public Enum Pantalla
        Reportes = 35
    End Enum

    Public Enum Pantallas
        ImprimirEtiquetaMtraEmb = 62
        SeguimientoSurtido = 1
    End Enum

    ''' <summary>
    ''' ALTAS, Alta and Leer all equal 2, so the same check runs whichever of the three a page
    ''' passes.
    ''' </summary>
    Public Enum Permiso
        ALTAS = 2
        Alta = 2
        Ejecuta = 5
        Leer = 2
    End Enum

    Public Enum Permisos
        Consultar = 31
    End Enum

    Public Enum Proceso
        Surtido = 21
    End Enum

    Public Enum Programa
        RFTransMovtos = 10
    End Enum

    Public Enum Programas
        menu = 1
    End Enum

    Public Enum SO
        Windows = 1
    End Enum

    Public Enum Sistema
        Web = 1
    End Enum

    Public Enum Sistemas
        Personal = 1
    End Enum

    ''' <summary>
    ''' Catalogos and PantallasTablas both equal 4.
    ''' </summary>
    Public Enum SubAplicacion
        Catalogos = 4
        PantallasTablas = 4
    End Enum

    Public Enum SubCarpeta
        BodegaBalancin = 2
    End Enum

    Public Enum SubMenu
        Prod_ProductosSinMov = 15
        Salidas = 1
    End Enum

    Public Enum SubMenus
        mantenimiento = 11
    End Enum

    ''' <summary>
    ''' ConsultaProducto and TransferenciasMovimientos both equal 8.
    ''' </summary>
    Public Enum SubModulo
        ConsultaProducto = 8
        TransferenciasMovimientos = 8
    End Enum

    Public Enum SubProceso
        SurtidoACliente = 5
    End Enum

    Public Enum TipoAcceso
        Consulta = 2
    End Enum

    ''' <summary>
    ''' Configuracion and PK_RemisionesEntradas_Prk both equal 1.
    ''' </summary>
    Public Enum TipoAplicacion
        Configuracion = 1
        PK_RemisionesEntradas_Prk = 1
    End Enum

    Public Enum TipoForma
        Menu = 1
    End Enum

    Public Enum TipoItem
        Aplicacion = 4
    End Enum

    Public Enum TipoModulo
        Solicitudes = 5
    End Enum

    Public Enum TipoObjeto
        Puntero = 5
    End Enum

    Public Enum TipoOperacion
        Alta = 2
        Consulta = 5
    End Enum

    ''' <summary>
    ''' Several names share a value: Agrega, Alta, Surtido and tpPage are 2, Lista and tpForma are
    ''' 1, and Supervisor and tpBoton_Imprimir are 5. Agrega, Borra and Modifica follow the
    ''' alta/baja/modifica numbering of 2, 3 and 4, while ReimprimeFormas is 38.
    ''' </summary>
    Public Enum TipoPermiso
        Agrega = 2
        Alta = 2
        Borra = 3
        Lista = 1
        Modifica = 4
        ReimprimeFormas = 38
        Supervisor = 5
        Surtido = 2
        tpBoton_Imprimir = 5
        tpForma = 1
        tpPage = 2
    End Enum

    Public Enum TipoPrivilegio
        Consulta = 1
    End Enum

    Public Enum TipoSeguridad
        Comercio = 1
    End Enum

    Public Enum TipoSistema
        Web = 1
    End Enum

    Public Enum Tipo_Permiso
        Administrador = 2
    End Enum

    Public Enum TiposAdministracion
        SubModulo = 188
    End Enum

    ''' <summary>
    ''' Agrega, Elimina and Modifica carry 2, 3 and 4, the same values as Funcion's Agrega, Borra
    ''' and Modifica, so the two enums pass identical numbers.
    ''' </summary>
    Public Enum Validacion
        Agrega = 2
        Elimina = 3
        Modifica = 4
    End Enum

    ''' <summary>
    ''' The members are not declared in value order, and Enum.GetValues returns them sorted by
    ''' value: imp_Izaje, imp_DetalleIzaje, CancelaIzaje, ProdDeTransito.
    ''' </summary>
    Public Enum ePaginas
        CancelaIzaje = 5
        imp_DetalleIzaje = 2
        imp_Izaje = 1
        ProdDeTransito = 7
    End Enum

End Class
