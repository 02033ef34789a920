''' <summary>
''' Ids that the pages pass to Seguridad_Class.Valida, named by the pages as Common_Class.X.Y; the
''' numbers are those the pages of the same area pass as plain numbers.
''' </summary>
Partial Public Class Common_Class

    Public Enum Accesos
        Consultar = 5
    End Enum

    ''' <summary>
    ''' LORSANIX and OPER share the value 1, so they are interchangeable in comparisons, and
    ''' converting 1 back to a name yields only one of them.
    ''' </summary>
    Public Enum Aplicacion
        LORSANIX = 1
        OPER = 1
    End Enum

    Public Enum Aplicaciones
        LORSANIX = 1
    End Enum

    Public Enum Areas
        Seguridad = 6
    End Enum

    Public Enum Catalogos
        UsuarioBodegaCompania = 10
    End Enum

    Public Enum Fam
        Catalogos = 5
    End Enum

    Public Enum Forms
        con_TraspasoContenedor = 49
    End Enum

    Public Enum ListaAcciones
        Alta = 2
    End Enum

    Public Enum Menu
        Productos = 5
        Transacciones = 2
    End Enum

    Public Enum ModulesList
        Contenedor = 2
    End Enum

    Public Enum Modulo
        Catalogos = 1
    End Enum

    ''' <summary>
    ''' Bodega and Monitoreo both hold 1, so code that switches on this enum cannot tell them apart.
    ''' </summary>
    Public Enum Modulos
        Bodega = 1
        Monitoreo = 1
    End Enum

    ''' <summary>
    ''' The pages pass these values as Valida's last argument to set button visibility: 2 for add, 3
    ''' for delete and 4 for modify.
    ''' </summary>
    Public Enum Opcion
        Alta = 2
        Baja = 3
        Modificacion = 4
    End Enum

    ''' <summary>
    ''' Holds the same three values as Opcion, so the matching members of the two enums convert to
    ''' the same numbers.
    ''' </summary>
    Public Enum Ope
        Agrega = 2
        Elimina = 3
        Modifica = 4
    End Enum

    Public Enum Paginas
        MonitoreoDocSalEnProceso = 47
    End Enum

    Public Enum PermisoTypes
        Saltar = 5
    End Enum

    Public Enum SubMenu
        Proceso_de_Ingreso = 219
    End Enum

    Public Enum SubMod
        MontOrdenSalida = 4
    End Enum

    Public Enum TMenu
        Transportes = 5
    End Enum

    Public Enum TPantalla
        TipoTransporteCajon = 107
    End Enum

    Public Enum TPermiso
        Actualizacion = 2
        SoloLectura = 1
    End Enum

    Public Enum TipoAplicacion
        LORSANIX = 1
    End Enum

    Public Enum TipoPermiso
        Escritura = 2
    End Enum

    Public Enum eFuncionalidad
        Reportes = 4
    End Enum

    Public Enum eSistema
        Framework = 1
    End Enum

    Public Enum eTransaccion
        Abrir = 44
    End Enum

End Class
