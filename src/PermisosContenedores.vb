' Types that hold the ids the pages pass to Seguridad_Class.Valida under a container name
' (X.Y.Z); the numbers are those the pages of the same area pass as plain numbers.

Public Class AccionSeguridad_Class
    ''' <summary>
    ''' Nested enum, so callers write AccionSeguridad_Class.Accion.Create; its value is 1, the same
    ''' number Enums.Acciones.Desplegar and Operacion.Leer carry.
    ''' </summary>
    Public Enum Accion
        Create = 1
    End Enum
End Class

Public Class AccionesClass
    ''' <summary>
    ''' Agrega 2, Elimina 3 and Modifica 4 follow the add, delete and modify numbering that many
    ''' enums in these files repeat, so AccionesClass.Acciones.Elimina and SECURITY.DELETE both pass
    ''' 3.
    ''' </summary>
    Public Enum Acciones
        Agrega = 2
        Elimina = 3
        Modifica = 4
    End Enum
End Class

''' <summary>
''' The constants here are plain Integers and the nested enums hold their own numbers, so the path
''' picks the value: Aplicacion.LORSANIX gives 5 while Aplicacion.Aplicaciones.LORSANIX gives 1.
''' </summary>
Public Class Aplicacion
    Public Const Catalogos As Integer = 5
    Public Const LORSANIX As Integer = 5

    Public Enum Aplicaciones
        LORSANIX = 1
    End Enum

    Public Enum Paginas
        diag_ConjSurtidosEnAlmacen = 54
    End Enum

    Public Enum SubAplicaciones
        LORSANIX_Stock = 4
    End Enum
End Class

''' <summary>
''' A module's members are in scope without the module name, so GrupoSistema or OpcionModuloSistema
''' can be written unqualified wherever this module's namespace is visible.
''' </summary>
Public Module AplicacionRF_Module
    Public Enum GrupoSistema
        RFRadioFrecuencia = 1
    End Enum

    Public Enum ModuloSistema
        Traspasos = 5
    End Enum

    ''' <summary>
    ''' Members are listed by name, not by number, so ResurtidoAutomatico is 22 though it comes
    ''' last.
    ''' </summary>
    Public Enum OpcionModuloSistema
        ReabastecimientoAutomatico = 25
        ReabastecimientoSimple = 28
        ResurtidoAutomatico = 22
    End Enum

    Public Enum SubGrupoSistema
        SistemaOperacion = 8
    End Enum

    ' IDTipoReposicion of PasilloSurtido as Resurtido_Class reads it (1 pallets, 2 boxes, 3 pieces).
    Public Enum TipoReposicion
        Cajas = 2
    End Enum
End Module

Public Class AplicacionesClass
    Public Enum Aplicaciones
        Detalle_PDF = 203
    End Enum

    Public Enum Conjunto
        Personal = 5
    End Enum

    Public Enum SubConjunto
        Configuracion = 1
    End Enum
End Class

Public Class Catalogo_Class
    Public Enum TipoCatalogo
        ModuloVentas = 1
    End Enum
End Class

Public Class EntidadP_Class
    Public Enum Forma
        Anden_Detalle_FRM = 103
    End Enum
End Class

Public Class EntidadSeguridad_Class
    Public Enum Entidad
        Menu = 2
    End Enum
End Class

Public Class Enums
    Public Enum Acciones
        Desplegar = 1
    End Enum

    Public Enum Modulos
        ProductosSinRestriccionSurtido = 85
    End Enum

    Public Enum Sistemas
        SCE = 5
    End Enum
End Class

Public Class Item
    ''' <summary>
    ''' Item.OperandoEmbarques and Menu.OperandoEmbarques are separate nested classes. The first
    ''' holds an enum named Registro and the second a constant Registro of 20, so the outer class
    ''' name decides which Registro a page gets.
    ''' </summary>
    Public Class OperandoEmbarques
        Public Enum Registro
            PanelDetalle = 4
            PanelDetalle_AgregarRegistro = 2
            PanelDetalle_EliminarRegistro = 3
        End Enum
    End Class
End Class

''' <summary>
''' menu_Ejes_Tractivos and Salidas are both 1; as Integer constants they compare equal and carry no
''' type that tells them apart.
''' </summary>
Public Class Menu
    Public Const menu_Ejes_Tractivos As Integer = 1
    Public Const opcn_Estaciones As Integer = 5
    Public Const Salidas As Integer = 1

    Public Class OperandoEmbarques
        Public Const Registro As Integer = 20
    End Class
End Class

Public Class Menu_Class
    Public Enum TipoMenu
        ''' <summary>
        ''' DoctosSalida is 20, the same number as Menu.OperandoEmbarques.Registro.
        ''' </summary>
        DoctosSalida = 20
    End Enum
End Class

Public Class Operacion_class
    Public Enum TipoOperacion
        Alta = 2
    End Enum
End Class

' Shipment-area ids of the cross-dock page (doc_DoctoCruceAnden): the shipment module and the
' shipment-building sub-module that the cross-dock feeds (sld_Embarques passes 1, 1, 4).
Public Enum LigaEmbarque
    IDMenuEmbarque = 1
    DoctoCruceAnden = 4
End Enum

Public Enum Operacion
    ''' <summary>
    ''' Leer is the only member, so any other Integer cast to Operacion still converts but matches
    ''' no named member.
    ''' </summary>
    Leer = 1
End Enum

Public Class PermisoEspecialMenu_Class
    Public Enum ID
        IngresoPorDevolucionPermiso = 57
    End Enum
End Class

''' <summary>
''' Consultar is 9 here, while ePermiso.eConsultar is 40 and TiposPermisos.Consulta is 1; the
''' consult numbers are not shared across enums.
''' </summary>
Public Class SEG_Class
    Public Enum Acciones
        Alta = 2
        Consultar = 9
    End Enum

    Public Enum Formas
        PDA_UBICACIONES = 6
    End Enum

    Public Enum Modulos
        Usuarios = 1
    End Enum
End Class

Partial Public Class EntidadC_Class
    Public Enum Aplicaciones
        Comun = 1
    End Enum

    Public Enum Modulo
        Transacciones = 2
    End Enum
End Class

Partial Public Class SubModulo_Class
    Public Enum TipoSubmodulo
        EntradasSalidas = 2
    End Enum
End Class

' Pages whose class name is also the name the other pages use for their ids.
Partial Public Class Modulo
    ''' <summary>
    ''' IDEnterprise, Documentacion and Monitoreo all equal 1, so passing Modulo.Monitoreo sends the
    ''' same number as passing Modulo.Documentacion.
    ''' </summary>
    Public Const IDEnterprise As Integer = 1
    Public Const Catalogos As Integer = 5
    Public Const Documentacion As Integer = 1
    Public Const INV As Integer = 2
    Public Const Monitoreo As Integer = 1
End Class

Partial Public Class SubModulo
    Public Const MonitoreoGeneral As Integer = 4
    ''' <summary>
    ''' PDFs is 203, matching AplicacionesClass.Aplicaciones.Detalle_PDF.
    ''' </summary>
    Public Const PDFs As Integer = 203
End Class

Partial Public Class Permiso
    Public Const Alta As Integer = 2
    Public Const Menu As Integer = 1
End Class

Namespace Enumerado
    ''' <summary>
    ''' These need the Enumerado prefix or an Imports of that namespace. Enumerado.Modulos is a
    ''' different type from the root-level Modulos enum, even though both have a member numbered 1.
    ''' </summary>
    Public Enum AccionesRadio
        ControlTraspasoProducto = 10
    End Enum

    Public Enum Modulos
        Radio = 1
    End Enum

    Public Enum PermisosRadio
        Consulta = 5
    End Enum

    Public Enum SubModulosRadio
        Traspasos = 8
    End Enum
End Namespace

Namespace Proceso.Enums
    ''' <summary>
    ''' These are declared inside the namespace Proceso.Enums, so Proceso.Enums.SMOpciones is a
    ''' different path from anything in the root-level class Enums.
    ''' </summary>
    Public Enum ModulesDralanixSistemV3
        Inventario = 1
    End Enum

    Public Enum SMOpciones
        Ejecucion = 2
    End Enum

    Public Enum SubMenu_Inventario
        InicioInventarioCiclico = 9
    End Enum
End Namespace

Namespace Nomade.NBase.Enumeraciones
    ''' <summary>
    ''' Enumeraciones.Aplicacion is an enum, while the root-level Aplicacion is a class; the
    ''' namespace is what tells them apart.
    ''' </summary>
    Public Enum Aplicacion
        Web = 1
    End Enum
End Namespace

Public Class Rol_Class
    Public Enum TipoRol
        Lectura = 1
    End Enum
End Class
