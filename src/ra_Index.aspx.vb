' Builds and drives a numbered text menu system for the mobile (radio) interface, where each menu
' lives in its own form and is shown by switching ActiveForm. Each MenuX routine fills a List
' inside a panel with "n.- text" items whose Value is either a page path or a "#form" reference.
' The matching _MenuX routine reads the number typed into that panel's TextBox, then redirects to
' a page or activates another form. Button Click handlers and two TextChanged handlers call these
' routines. Page_Load first resumes any process stored for the user, then on the first request
' builds every list and picks the starting form from the SubMenu query value.
Imports System.Web.UI.MobileControls

''' <summary>
''' One MobilePage holds the main menu and every submenu as separate forms. Navigation inside this
''' page only changes ActiveForm, while leaving the menu system uses RedirectToMobilePage, including
''' coming back here with ?SubMenu=.
''' </summary>
Public Class ra_Index
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere esta llamada de método
    'No la modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Returns the request keys that begin with "_ctl", joined with no separator, so callers can
    ''' test with InStr whether a given button's name was posted. Example: for keys "__VIEWSTATE",
    ''' "_ctl3", "_ctl7:cmdAceptaOpcionMain", "ASP.NET_SessionId", the result is
    ''' "_ctl3_ctl7:cmdAceptaOpcionMain" and the scan ends on the fourth key.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        ' Double counter, converted to the integer index each time Keys is read.
        Dim i As Double
        Dim Parametro As String
        Dim listaParametros As String
        i = 0

        ' The body runs before the exit test, so the first key is always read and the session key
        ' is itself checked against the prefix before the loop ends.
        Do
            Parametro = Page.Request.Params.Keys(i)
            ' InStr is 1-based and returns 1 only when the key starts with "_ctl". A key that
            ' merely contains "_ctl" later on gives a larger value and is skipped.
            If InStr(Parametro, "_ctl") = 1 Then
                ' No separator is added. Callers only search for a substring in the result, so the
                ' boundaries between keys do not matter to them.
                listaParametros &= Parametro
            End If
            i += 1
        Loop Until i >= Page.Request.Params.Count Or Parametro = "ASP.NET_SessionId"
        ' When no key matches, listaParametros was never assigned and Nothing is returned. InStr
        ' on Nothing gives 0, which the TextChanged handlers treat as "no button posted".
        Return listaParametros

    End Function

    ''' <summary>
    ''' Fills the inventory list. The numbering jumps from 7 to 9, matching _MenuInventario, which
    ''' has no case "8". Each "n.-" prefix here must stay in step with the Case "n" that handles the
    ''' typed number.
    ''' </summary>
    Private Sub MenuInventario()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        ' FindControl searches the panel's templated content. The id must exist there: otherwise
        ' Nothing comes back and the Clear call below throws.
        listMenuPrincipal = PanelInventario.Content.FindControl("lstMenuInventario")
        ' Clearing first means a second call rebuilds the list instead of appending duplicate
        ' items.
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Inventario Inicial"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Inventarios/ra_Inventario.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Inventario Ciclico"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Pasillo Surtido"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)  'Se agrego opcion Pasillo Surtido

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Código Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal) 'Se agrego opcion Codigo Producto

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Armado"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Utilerias/ra_Armado.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)  'Se agrego opcion Armado

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Etiqueta Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Utilerias/ra_EtiquetaProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)  'Se agrego opcion Etiqueta Producto

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Inventario Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        ' A Value starting with "#" refers to a form on this same page rather than to another
        ' page. This mirrors case "9" in _MenuInventario, which sets ActiveForm to
        ' frmMenuPrincipal.
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

    End Sub

    ''' <summary>
    ''' Fills the restock list. Options 2, 3 and 4 open the same page and differ only in the
    ''' TipoProceso query value, which that page reads to choose its process.
    ''' </summary>
    Private Sub MenuResurtido()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelResurtido.Content.FindControl("lstMenuResurtido")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Resurtido Manual"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Resurtido Automático"
        ' TipoProceso=Reabastecer. Item 3 uses ReabastecerSimple and item 4 uses UbicarReabasto
        ' against the same page.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=Reabastecer"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Resurtido Automático Simple"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=ReabastecerSimple"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Ubicar Resurtido"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=UbicarReabasto"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Extraccion a produccion"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccion.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Extraccion a produccion por Producto/Cantidad"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccionAMP.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Resurtido Producto Sustituto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

    End Sub

    ''' <summary>
    ''' Fills the transfer list. Items 6 and 7 point into the MovimientoInterno folder although they
    ''' are offered under this menu. Their paths must match cases "6" and "7" in _MenuTraspaso.
    ''' </summary>
    Private Sub MenuTraspaso()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelTraspaso.Content.FindControl("lstMenuTraspaso")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Traspaso Interno"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Traspaso de Piezas"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_TraspasosPieza.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Traspaso de Piezas Calidad"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_TraspasosPiezaCalidad.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Traspaso Automatico"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_TraspasoAutomatico.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Pasillo Surtido Dinamico"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_PasilloSurtidoDinamico.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Ajuste de pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Control de calidad"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/MovimientoInterno/ra_ControlCalidad.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Traspaso Aut. X Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Traspasos/ra_TraspasoAutomaticoProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the load/packing list, whose entries span the Carga and Empaque folders. Items 2 and 3
    ''' share one page and are told apart by TipoProceso.
    ''' </summary>
    Private Sub MenuCargaCamion()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelCargaCamion.Content.FindControl("lstMenuCargaCamion")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Carga Dirigida"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_Carga.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        ' CARGA POR PRODUCTO.
        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Carga por Producto"
        ' TipoProceso=Producto here and Etiqueta in the next item select the mode of the shared
        ' load page.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Producto"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        'CARGA POR ETIQUETA
        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Carga por Etiqueta"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)


        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Consulta Etiqueta"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Empaque"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Reimpresion de Etiqueta"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Empaque/ra_ReimpresionEtiquetaEmpaque.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Traspaso Etiqueta Maestra"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Carga Embarque"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the dock/yard list. Items 1 and 2 share one page distinguished by TipoAccion, and item
    ''' 7 opens the interleaving submenu, which lives on this page.
    ''' </summary>
    Private Sub MenuAndenPatio()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelAndenPatio.Content.FindControl("lstMenuAndenPatio")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Confirmación de Anden"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Confirmacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Liberación de Anden"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Liberacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Recepcion por Anden"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Recepcion por producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Distribución cross dock"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Recepcion por codigo"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Interleaving"
        ' Points to the interleaving form on this page. The typed-number path in _MenuAndenPatio
        ' reaches the same menu by reloading this page with ?SubMenu=Interleaving.
        itmMenuPrincipal.Value = "#frmInterleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Arrastre por Contenedor"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreContenedor.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menu Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the interleaving list. Every target carries FormaSubMenu=Interleaving, the only
    ''' difference from the same pages reached through other menus. Its "9" entry leads back to the
    ''' dock/yard menu rather than the main menu.
    ''' </summary>
    Private Sub MenuInterleaving()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem

        listMenuPrincipal = PanelInterleaving.Content.FindControl("lstMenuInterleaving")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Verificación de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion&FormaSubMenu=Interleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Surtido de Embarque por Andén"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb&FormaSubMenu=Interleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Carga por Etiqueta"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta&FormaSubMenu=Interleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Arrastre Manual de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx?FormaSubMenu=Interleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Consulta de Producto/Ubicacion"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx?FormaSubMenu=Interleaving"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menu Anterior"
        ' "Menu Anterior" returns to the dock/yard form that links here, not to the main menu.
        itmMenuPrincipal.Value = "#frmAndenPatio"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the receiving and verification list. Items 2, 3 and 8 pass TipoProceso so the target
    ''' pages know whether to pre-verify or verify.
    ''' </summary>
    Private Sub MenuRecepcionVerificacion()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelRecepcionVerificacion.Content.FindControl("lstMenuRecepcionVerificacion")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Recepción de Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Preverificación de Pallet"
        ' The same page as item 3, run with PreVerificacion instead of Verificacion.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=PreVerificacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Verificación de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Asociar a Contenedor"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Desasociar Contenedor"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Cambiar Tipo Contenedor"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Contenedor/ra_CambiaTipoContenedor.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Asociar a Contenedor por Ubicación"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedorUbicacion.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Verificación de Pallet con Contenedor"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Aduana/ra_ChkAduanaBConContenedor.aspx?TipoProceso=Verificacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the query list, a submenu of internal movements. Its "9" entry therefore goes back to
    ''' that menu instead of the main menu.
    ''' </summary>
    Private Sub MenuConsulta()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelConsulta.Content.FindControl("lstMenuConsulta")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Consulta de Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Consulta de Ubicación/Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Consulta de Ubicación/Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Consulta de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Consulta de Producto/Ubicacion"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Consulta de Contenedor/Ubicacion"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Consulta de etiqueta de empaque"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Detalle de etiqueta de empaque"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/Carga/ra_DetalleEtiquetaEmpaque.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menu anterior"
        ' The back entry is a full page URL rather than "#frmMenuMovInterno". It reloads this
        ' page, and Page_Load maps SubMenu=MovInterno to frmMenuMovInterno.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the internal movements list. Item 1 opens the query submenu by reloading this page
    ''' with SubMenu=Consulta instead of switching forms directly.
    ''' </summary>
    Private Sub MenuMovInterno()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelMovInterno.Content.FindControl("lstMenuMovInterno")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Consultas"
        ' Page_Load turns SubMenu=Consulta into ActiveForm = frmMenuConsulta on a first,
        ' non-postback request.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Ajuste a Ubicacion"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Salida de pallet por destino"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Control de pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/MovimientoInterno/ra_ControlPallet.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Conversion de Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)  ' Se agrego menu conversionProducto

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the automatic task list. Items 4 and 5 share ra_Surtido.aspx and differ only in
    ''' tipoEmb (Doc or Emb).
    ''' </summary>
    Private Sub MenuTareaAutomatica()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelTareaAutomatica.Content.FindControl("lstMenuTareaAutomatica")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Arrastre Automático de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Arrastre.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Arrastre Manual de Pallet"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Arrastre Multiple X Producto"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Surtido de Documento"
        ' tipoEmb=Doc selects document picking. The next item passes Emb to the same page for
        ' picking by dock.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Surtido de Embarque por Andén"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Surtido de Producto por Selección"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx?tipoEmb=Emb"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Surtido multianden"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_SurtidoCons.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Ubicacion en Anden"
        itmMenuPrincipal.Value = "/LORSANIX/Radio/TareaAutomatica/ra_UbicaEnAnden.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Menú Principal"
        itmMenuPrincipal.Value = "#frmMenuPrincipal"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Fills the main menu. Items 1 to 8 each activate a submenu form on this page, and item 9
    ''' leaves the system by redirecting to the logout page.
    ''' </summary>
    Private Sub MenuPrincipal()
        Dim listMenuPrincipal As List
        Dim itmMenuPrincipal As MobileListItem
        listMenuPrincipal = PanelPrincipal.Content.FindControl("lstMenuPrincipal")
        listMenuPrincipal.Items.Clear()

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "1.- Tarea Automática"
        ' Form references here must name forms declared on this page, matching the ActiveForm
        ' assignments in _MenuPrincipal.
        itmMenuPrincipal.Value = "#frmMenuTareaAutomatica"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "2.- Movimientos Internos"
        itmMenuPrincipal.Value = "#frmMenuMovInterno"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "3.- Recepción y Verificación"
        itmMenuPrincipal.Value = "#frmMenuRecepcionVerificacion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "4.- Anden/Patio"
        itmMenuPrincipal.Value = "#frmAndenPatio"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "5.- Carga/Empaque"
        itmMenuPrincipal.Value = "#frmMenuCargaCamion"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "6.- Traspaso"
        itmMenuPrincipal.Value = "#frmMenuTraspaso"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "7.- Resurtido"
        itmMenuPrincipal.Value = "#frmMenuResurtido"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "8.- Inventario"
        itmMenuPrincipal.Value = "#frmMenuInventario"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)

        itmMenuPrincipal = New MobileListItem
        itmMenuPrincipal.Text = "9.- Salir del Sistema"
        ' The only main-menu entry that leaves this page. Exit goes through the logout page
        ' instead of a form switch.
        itmMenuPrincipal.Value = "/LORSANIX/Radio/ra_LogOut.aspx"
        listMenuPrincipal.Items.Add(itmMenuPrincipal)
    End Sub

    ''' <summary>
    ''' Handles the number typed on the inventory form. "1" to "7" redirect to the same pages listed
    ''' in MenuInventario, and "9" shows the main menu. Any other text, including empty, only clears
    ''' the field.
    ''' </summary>
    Private Sub _MenuInventario()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        ' The TextBox id must exist in the panel content: a missing id leaves Nothing, and reading
        ' Text throws.
        RefIDSeleccion = PanelInventario.Content.FindControl("txtOpcionMenuInventario")
        OpcionMenu = RefIDSeleccion.Text
        ' The comparison is against exact strings, so " 1" or "01" does not match "1" and falls to
        ' Case Else.
        Select Case OpcionMenu
            ' INVENTARIO.
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Inventarios/ra_Inventario.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Inventarios/ra_InventarioCiclico.aspx")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Utilerias/ra_PasilloSurtido.aspx")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Utilerias/ra_Armado.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Utilerias/ra_EtiquetaProducto.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/Inventarios/ra_InventarioConjunto.aspx")
            ' Stays on this page: only the visible form changes, so no request to another page is
            ' made.
            Case "9" : ActiveForm = frmMenuPrincipal
            ' Unrecognized or empty input leaves the current form active and just empties the
            ' field for a new attempt.
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        ' Clearing after every branch means the field is empty when this form is shown again, even
        ' after a form switch.
        RefIDSeleccion.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles the number typed on the restock form. Each case must match the path and TipoProceso
    ''' of the same-numbered item in MenuResurtido. "9" returns to the main menu.
    ''' </summary>
    Private Sub _MenuResurtido()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelResurtido.Content.FindControl("txtOpcionMenuResurtido")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ResurtidoManual.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=Reabastecer")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=ReabastecerSimple")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ResurtidoAutomatico.aspx?TipoProceso=UbicarReabasto")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccion.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ExtraccionProduccionAMP.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_ResurtidoSustituto.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles the number typed on the transfer form. It uses the same eight targets as
    ''' MenuTraspaso, and "9" returns to the main menu.
    ''' </summary>
    Private Sub _MenuTraspaso()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelTraspaso.Content.FindControl("txtOpcionMenuTraspaso")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_Traspasos.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_TraspasosPieza.aspx")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_TraspasosPiezaCalidad.aspx") ' 2014-03-01
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_TraspasoAutomatico.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_PasilloSurtidoDinamico.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/MovimientoInterno/ra_AjusteDePallet.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/MovimientoInterno/ra_ControlCalidad.aspx")  ' 2014-05-26
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/Traspasos/ra_TraspasoAutomaticoProducto.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub


    ''' <summary>
    ''' Handles the number typed on the load/packing form. Cases "2" and "3" must keep the same
    ''' TipoProceso values as the list items so both entry paths open the same mode.
    ''' </summary>
    Private Sub _MenuCargaCamion()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelCargaCamion.Content.FindControl("txtOpcionMenuCargaCamion")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_Carga.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Producto")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaMtra.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Empaque/ra_EmpaqueSurtido.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Empaque/ra_ReimpresionEtiquetaEmpaque.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_UbicaEtiquetaMaestra.aspx")
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_CargaEmbarque.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub


    ''' <summary>
    ''' Handles the number typed on the dock/yard form. It is also reached from
    ''' txtOpcionMenuAndenPatio_OnTextChanged when the text changes without a button being posted.
    ''' </summary>
    Private Sub _MenuAndenPatio()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelAndenPatio.Content.FindControl("txtOpcionMenuAndenPatio")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Confirmacion")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/AndenPatio/ra_AndenPatio.aspx?TipoAccion=Liberacion")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Ingreso/ra_IngresoDoctoIngreso.aspx")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Ingreso/ra_IngresoXProducto.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Contenedor/ra_AsociaContenedorXDestino.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Ingreso/ra_IngresoXCodigo.aspx")
            ' Unlike the list item, which refers to #frmInterleaving, the typed option reloads
            ' this page. Page_Load then activates frmInterleaving from the SubMenu value.
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Interleaving")
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreContenedor.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub


    ''' <summary>
    ''' Handles the number typed on the interleaving form. Each redirect keeps
    ''' FormaSubMenu=Interleaving, as in MenuInterleaving, and "9" goes back one level rather than
    ''' to the main menu.
    ''' </summary>
    Private Sub _MenuInterleaving()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelInterleaving.Content.FindControl("txtOpcionMenuInterleaving")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion&FormaSubMenu=Interleaving")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb&FormaSubMenu=Interleaving")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_CargaProducto.aspx?TipoProceso=Etiqueta&FormaSubMenu=Interleaving")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx?FormaSubMenu=Interleaving")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx?FormaSubMenu=Interleaving")
            ' Returns one level up, toward the dock/yard menu, instead of the main menu used by
            ' the other submenus.
            Case "9" : ActiveForm = frmMenuAndenPatio
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles the number typed on the receiving and verification form. The TextBox id is the
    ''' shortened "txtOpcionMenuRecepcionVer", which must match the control id, unlike the list id.
    ''' </summary>
    Private Sub _MenuRecepcionVerificacion()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelRecepcionVerificacion.Content.FindControl("txtOpcionMenuRecepcionVer")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Ingreso/ra_DocumentoIngreso.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=PreVerificacion")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx?TipoProceso=Verificacion")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Contenedor/ra_DesAsociaContenedor.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Contenedor/ra_CambiaTipoContenedor.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/Contenedor/ra_AsociaContenedorUbicacion.aspx")
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/Aduana/ra_ChkAduanaBConContenedor.aspx?TipoProceso=Verificacion")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub
    ''' <summary>
    ''' Handles the number typed on the query form. "9" goes back to internal movements, the menu
    ''' that opens this one.
    ''' </summary>
    Private Sub _MenuConsulta()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelConsulta.Content.FindControl("txtOpcionMenuConsulta")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionProducto.aspx")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionPallet.aspx")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/Consultas/ra_ConsultaUbicacionContenedor.aspx")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_ConsultaEtiquetaEmpaque.aspx")
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/Carga/ra_DetalleEtiquetaEmpaque.aspx")
            ' Switches forms directly, while the list's back item reaches the same form by
            ' reloading this page with SubMenu=MovInterno.
            Case "9" : ActiveForm = frmMenuMovInterno
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles the number typed on the internal movements form. "1" opens the query submenu by
    ''' reloading the page, and "9" returns to the main menu.
    ''' </summary>
    Private Sub _MenuMovInterno()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelMovInterno.Content.FindControl("txtOpcionMenuMovInterno")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            ' Goes through a redirect instead of ActiveForm = frmMenuConsulta. The Consulta form
            ' is then chosen in Page_Load from the query value.
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/MovimientoInterno/ra_AjusteUbicacion.aspx")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/MovimientoInterno/ra_ControlPallet.aspx")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub
    ''' <summary>
    ''' Handles the number typed on the automatic task form. Cases "4" and "5" must keep the same
    ''' tipoEmb values as MenuTareaAutomatica.
    ''' </summary>
    Private Sub _MenuTareaAutomatica()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelTareaAutomatica.Content.FindControl("txtOpcionMenuTareaAuto")
        OpcionMenu = RefIDSeleccion.Text
        Select Case OpcionMenu
            Case "1" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_Arrastre.aspx")
            Case "2" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx")
            Case "3" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_ArrastreMultipleXProducto.aspx")
            Case "4" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Doc")
            Case "5" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx?tipoEmb=Emb")
            Case "6" : RedirectToMobilePage("/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx?tipoEmb=Emb")
            Case "7" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_SurtidoCons.aspx")
            Case "8" : RedirectToMobilePage("/LORSANIX/Radio/TareaAutomatica/ra_UbicaEnAnden.aspx")
            Case "9" : ActiveForm = frmMenuPrincipal
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles the number typed on the main form. "1" to "8" only switch to a submenu form on this
    ''' page, and "9" redirects to logout, the same as the cancel button.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim RefIDSeleccion As TextBox
        Dim OpcionMenu As String
        RefIDSeleccion = PanelPrincipal.Content.FindControl("txtOpcionMenuPrincipal")
        OpcionMenu = RefIDSeleccion.Text
        ' These eight form switches must stay in step with the "#form" values built in
        ' MenuPrincipal.
        Select Case OpcionMenu
            Case "1" : ActiveForm = frmMenuTareaAutomatica
            Case "2" : ActiveForm = frmMenuMovInterno
            Case "3" : ActiveForm = frmMenuRecepcionVerificacion
            Case "4" : ActiveForm = frmAndenPatio
            Case "5" : ActiveForm = frmMenuCargaCamion
            Case "6" : ActiveForm = frmMenuTraspaso
            Case "7" : ActiveForm = frmMenuResurtido
            Case "8" : ActiveForm = frmMenuInventario
            ' Exit by number is the same as pressing the cancel button on the main form.
            Case "9" : RedirectToMobilePage("/LORSANIX/Radio/ra_LogOut.aspx")
            Case Else
                RefIDSeleccion.Text = Nothing
        End Select
        RefIDSeleccion.Text = Nothing
    End Sub
    ''' <summary>
    ''' Runs when the main menu's text changes. It acts only if neither main-menu button name
    ''' appears among the posted "_ctl" keys. A posted button runs its own Click handler, so the
    ''' option is processed once either way.
    ''' </summary>
    Public Sub txtOpcionMenuPrincipal_OnTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Flujo As String
        Flujo = cadenaDeFlujo()
        ' Both tests must be 0, meaning neither button was posted. An empty or Nothing result from
        ' cadenaDeFlujo passes, and the option is then processed here.
        If InStr(Flujo, "cmdAceptaOpcionMain") = 0 And InStr(Flujo, "cmdCancelaOpcionMain") = 0 Then
            cmdAceptaOpcionMain_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' The accept button and the no-button text change both go through _MenuPrincipal, so the
    ''' selection logic lives in one place.
    ''' </summary>
    Public Sub cmdAceptaOpcionMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuPrincipal()
    End Sub
    ''' <summary>
    ''' Cancelling on the main form logs out, the same target as option "9".
    ''' </summary>
    Public Sub cmdCancelaOpcionMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Aqui va Logout
        RedirectToMobilePage("/LORSANIX/Radio/ra_LogOut.aspx")
    End Sub
    ''' <summary>
    ''' Accept and cancel handlers for each submenu follow one pattern: accept calls that menu's
    ''' _MenuX, and cancel switches back to the parent form.
    ''' </summary>
    Public Sub cmdAceptaOpcionTareaAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuTareaAutomatica()
    End Sub
    ''' <summary>
    ''' Cancel only changes the visible form. The typed text is left as it is, since
    ''' _MenuTareaAutomatica is not called.
    ''' </summary>
    Public Sub cmdCancelaOpcionTareaAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionConsulta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuConsulta()
    End Sub
    Public Sub cmdCancelaOpcionConsulta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionMovInterno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuMovInterno()
    End Sub
    Public Sub cmdCancelaOpcionMovInterno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionRecepcionVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuRecepcionVerificacion()
    End Sub
    Public Sub cmdCancelaOpcionRecepcionVer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    ''' <summary>
    ''' The same no-button check as the main menu, applied to the dock/yard form and its two
    ''' buttons. Only these two menus react to a bare text change.
    ''' </summary>
    Public Sub txtOpcionMenuAndenPatio_OnTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Flujo As String
        Flujo = cadenaDeFlujo()
        ' The button names tested here must match the ids of the dock/yard buttons, or the option
        ' could run twice or not at all.
        If InStr(Flujo, "cmdAceptaOpcionAndenPatio") = 0 And InStr(Flujo, "cmdCancelaOpcionAndenPatio") = 0 Then
            cmdAceptaOpcionAndenPatio_Click(sender, e)
        End If
    End Sub
    Public Sub cmdAceptaOpcionAndenPatio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuAndenPatio()
    End Sub
    Public Sub cmdCancelaOpcionAndenPatio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    ''' <summary>
    ''' Accept on the interleaving form passes through _MenuInterleaving, the same routine used by
    ''' typed options.
    ''' </summary>
    Public Sub cmdAceptaOpcionInterleaving_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuInterleaving()
    End Sub
    ''' <summary>
    ''' Cancel on interleaving returns to the dock/yard form, one level up, not to the main menu.
    ''' </summary>
    Public Sub cmdCancelaOpcionInterleaving_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmAndenPatio
    End Sub
    Public Sub cmdAceptaOpcionCargaCamion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuCargaCamion()
    End Sub
    Public Sub cmdCancelaOpcionCargaCamion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionTraspaso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuTraspaso()
    End Sub
    Public Sub cmdCancelaOpcionTraspaso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuResurtido()
    End Sub
    Public Sub cmdCancelaOpcionResurtido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    Public Sub cmdAceptaOpcionInventario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _MenuInventario()
    End Sub
    Public Sub cmdCancelaOpcionInventario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActiveForm = frmMenuPrincipal
    End Sub
    ''' <summary>
    ''' On every request, including postbacks, it first looks up a stored "URL" for the logged-in
    ''' user and redirects there to resume an unfinished process. Only on the first request does it
    ''' build all eleven lists and choose the initial form from SubMenu.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' The stored value is read with the user name and the key "URL" through
        ' VariablesRF_Class.ObtieneValor.
        Dim VariablesRF As New VariablesRF_Class
        Dim Procedimiento As String
        ' Verificar si existe algun flujo a continuar
        Procedimiento = VariablesRF.ObtieneValor(User.Identity.Name, "URL")
        'En caso de haber un procedimiento activo se redirecciona a su contenido
        If Procedimiento <> Nothing Then
            ' In VB, a string compared with Nothing is treated as "", so an empty stored value
            ' counts as no pending process and no redirect is made.
            RedirectToMobilePage(Procedimiento)
        End If

        ' Lists are built only on the first request. Postbacks keep the items the controls already
        ' hold, and each MenuX clears its list before filling, so a rebuild never duplicates
        ' items.
        If Not Page.IsPostBack Then
            ' The order of these calls does not matter: each one touches only its own panel's
            ' list.
            MenuPrincipal()
            MenuTareaAutomatica()
            MenuConsulta()
            MenuRecepcionVerificacion()
            MenuAndenPatio()
            MenuInterleaving()
            MenuCargaCamion()
            MenuTraspaso()
            MenuResurtido()
            MenuInventario()
            MenuMovInterno()

            ' Verificar si Existe variable en getParameter
            If Page.Request.QueryString.Get("SubMenu") <> Nothing Then
                ' Only these ten values select a form, and the match is on exact strings. Example:
                ' "?SubMenu=Consulta" shows frmMenuConsulta, while "?SubMenu=consulta" falls to
                ' Case Else and shows the main menu.
                Select Case Page.Request.QueryString.Get("SubMenu")
                    Case "TareaAutomatica" : ActiveForm = frmMenuTareaAutomatica
                    Case "Consulta" : ActiveForm = frmMenuConsulta
                    Case "Recepcion" : ActiveForm = frmMenuRecepcionVerificacion
                    Case "AndenPatio" : ActiveForm = frmAndenPatio
                    Case "Interleaving" : ActiveForm = frmInterleaving
                    Case "Carga" : ActiveForm = frmMenuCargaCamion
                    Case "Traspaso" : ActiveForm = frmMenuTraspaso
                    Case "Resurtido" : ActiveForm = frmMenuResurtido
                    Case "Inventario" : ActiveForm = frmMenuInventario
                    Case "MovInterno" : ActiveForm = frmMenuMovInterno
                    ' An unknown value shows the main menu. A missing or empty SubMenu skips this
                    ' Select entirely and leaves the page's default form active.
                    Case Else : ActiveForm = frmMenuPrincipal
                End Select
            End If
        End If
    End Sub

End Class
