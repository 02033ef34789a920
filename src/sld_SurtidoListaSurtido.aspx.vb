' Shows the picking tasks of one shipment detail in one warehouse and records the picks the user
' ticks in the grid. On first load it reads the shipment, detail, shipment type and warehouse from
' the query string and fills the transport and dock fields. It then validates the dock, loads two
' combos and binds the task grid, and RecorreGrid decides which grid rows can be edited.
' Registering reserves equipment -1 for the user and passes each ticked row through task
' reservation, master label creation, location reservation and the weighed or unweighed pick path.
' It then releases the equipment, which may close the shipment. A grid delete command asks for
' confirmation, and a postback that returns txtConfirma as SI cancels that task.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LORSANIX.General_Module

''' <summary>
''' Most helpers report a failure through DisplayError(Me, ...) and return False. Callers chain them
''' with nested Ifs, so the first step that fails stops the rest of the chain without an exception
''' reaching the page.
''' </summary>
Public Class sld_SurtidoListaSurtido
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' After the first load every handler reads the shipment, detail, warehouse and dock IDs back
    ''' from these text boxes, not from the query string, so they must keep the values set in
    ''' InicializaForma and DatosEmbarque.
    ''' </summary>
    Protected WithEvents txtEmbarque As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDetEmbarque As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTipoEmbarque As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreTipoEmbarque As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtBodegaDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAndenID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAndenDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ddlTipoAgrupacion As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents ddlTipoSecuenciaCarga As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblPesoVolumen As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblTipoTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTipoUnidadID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtTipoUnidadDesc As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblUnidadTransporte As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUnidadID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtUnidadDesc As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Some cells are read by fixed index (0 in DGDatos_DeleteCommand, 2 for the task, 3 for the
    ''' product) and others by counting back from Columns.Count. Adding or removing a column in the
    ''' markup shifts the offsets used by RecorreGrid and ControlaSurtido.
    ''' </summary>
    Protected WithEvents DGDatos As Global.System.Web.UI.WebControls.DataGrid
    ''' <summary>
    ''' Holds the sort expression last clicked. refreshGrid(String) compares the next click with it
    ''' to decide between ASC and DESC.
    ''' </summary>
    Protected WithEvents lblSort As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Set to the signed-in user name on the first load. CierreEmbarque passes it as the user that
    ''' closes the shipment.
    ''' </summary>
    Protected WithEvents lblUsuario As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRegistraSurtido As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdRegresar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdCerrar3 As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents cmdAplicaFiltro As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtVolumen As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblDiagonal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtPeso As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDEstacion As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtNombreEstacion As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' txtIDProducto and txtIDTarea carry the row picked in DGDatos_DeleteCommand across the
    ''' confirmation postback, so CierraSurtido knows which task to cancel.
    ''' </summary>
    Protected WithEvents txtIDProducto As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtIDTarea As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Is NO at rest. Page_Load acts only when a postback brings it back as SI, and it resets it
    ''' first so a later postback does not cancel the task again.
    ''' </summary>
    Protected WithEvents txtConfirma As Global.System.Web.UI.WebControls.TextBox

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region

#Region "Declaraciones"
    ''' <summary>
    ''' Lock states for Ubicacion_Class.IDBloqueo. RevisaUbicacion clears a lock only when it is
    ''' BloqueoPorProceso, and LiberaUbicacion and CierraTarea write SinBloqueo.
    ''' </summary>
    Private Enum Bloqueo As Integer
        SinBloqueo = 1
        BloqueoPorProceso = 2
    End Enum

    ''' <summary>
    ''' The value -1 is the equipment reserved and released around a registration, and the equipment
    ''' written on each task picked from this page.
    ''' </summary>
    Private Enum Equipo As Integer
        EquipoLORSANIX = -1
    End Enum

    ''' <summary>
    ''' ModificaEstadoTarea writes only EnProcesoUsuario. The Select Case in RecorreGrid lists the
    ''' same numeric values as literals (1 to 6 and 12), so these two places must stay in step.
    ''' </summary>
    Private Enum EstadoTarea As Integer
        ProcesarPorColaPeticiones = 1
        ProcesoColaDePeticiones = 2
        EsperaColaDePeticiones = 3
        PorEjecutarPorUsuario = 4
        EnProcesoUsuario = 5
        EnEsperaUsuario = 6
        ProcesoManual = 12
    End Enum

    ''' <summary>
    ''' ValidaTipoEmbarque hides the weight, volume and transport fields when the shipment type has
    ''' this value.
    ''' </summary>
    Private Enum TipoEmbarque As Integer
        SinUnidad = 2
    End Enum

    ''' <summary>
    ''' For a full-pallet movement the set ID becomes the master label, the quantity checks pass at
    ''' once, and the pallet is placed at the dock right after it is registered.
    ''' </summary>
    Private Enum TipoMovimiento As Integer
        TarimaCompleta = 1
    End Enum
#End Region

#Region "Métodos"
    ''' <summary>
    ''' Runs only after CierraEmbarque succeeds. It sets export option 2 and requests the default
    ''' exchange of type DocumentoSalidaExportacion for the shipment, passing the detail ID as text.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDEmbarque As String, _
                         ByVal _IDDetalleEmbarque As Integer)
        Dim Objeto As New Interfaz_Class
        Objeto.OpcionExportacionEmbarque = 2
        Objeto.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.DocumentoSalidaExportacion, _
                                      _IDEmbarque, _
                                      CStr(_IDDetalleEmbarque))
    End Sub

    ''' <summary>
    ''' Returns True only when the detail reads without error and CargaCamion is exactly "NO". Any
    ''' other value shows the message that picking is complete and ready to load and returns False,
    ''' so CierreEmbarque then does nothing.
    ''' </summary>
    Private Function ValidaEmbarque(ByVal _IDEmbarque As String, _
                                    ByVal _IDDetalleEmbarque As Integer) As Boolean
        Dim objEmbarque As New DetalleEmbarque_Class
        Dim Exito As Boolean = False

        objEmbarque.IDEmbarque = _IDEmbarque
        objEmbarque.IDDetalleEmbarque = _IDDetalleEmbarque
        objEmbarque.SeleccionaProceso()

        ' When the read fails, Exito stays False, so a detail that cannot be read is never closed.
        If Not objEmbarque.Err Then
            If objEmbarque.CargaCamion = "NO" Then
                Exito = True
            Else
                DisplayMsg(Me, "Surtido de producto", "Surtido del embarque " & _IDEmbarque & " completado con exito listo para cargarse", False)
            End If
        Else
            DisplayError(Me, objEmbarque.ErrorStr, False)
        End If

        objEmbarque = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Reached only from ValidaCierreEmbarque once the configuration says SI. The steps run in a
    ''' fixed order: check the shipment, close it, export it, then show a message. The export runs
    ''' only when the close reports no error.
    ''' </summary>
    Private Sub CierreEmbarque()
        Dim objSalida As New Salida_Class(Salida_Class.TipoConstructor.CierraEmbarque)
        Dim ValidaCierre As Boolean = False
        Dim IDEmbarque As String = txtEmbarque.Text.Trim
        Dim IDDetalleEmbarque As Integer = txtDetEmbarque.Text
        Dim IDCompania As Long = Session("Cia")
        Dim Usuario As String = lblUsuario.Text.Trim
        Dim IDRol As Integer = Session("Rol")

        ' The detail text box is converted to Integer implicitly, so a detail that is not numeric
        ' raises an InvalidCastException before any database work.
        ValidaCierre = ValidaEmbarque(IDEmbarque, IDDetalleEmbarque)

        If ValidaCierre Then
            ' The company and role come from Session, and the user comes from lblUsuario, not from
            ' User.Identity. The last two arguments are passed as 0.
            objSalida.CierraEmbarque(IDEmbarque, IDDetalleEmbarque, IDCompania, Usuario, IDRol, 0, 0)
            If Not objSalida.Err Then
                Interfaz(IDEmbarque, IDDetalleEmbarque)
                DisplayMsg(Me, "Surtido de producto", "Cierre del embarque " & IDEmbarque & " completado con exito", False)
            Else
                DisplayError(Me, objSalida.ErrorStr, False)
            End If
        End If

        objSalida = Nothing
    End Sub

    ''' <summary>
    ''' Reads the picking configuration for the page's warehouse and the given company and output
    ''' type. The local named Err is set to True when the read succeeds, and only then is
    ''' CierreEmbarque copied out. On a failed read _CierreEmbarque keeps the value it came in with.
    ''' </summary>
    Private Function ConfiguracionSurtido(ByVal _IDCompania As Long, _
                                          ByVal _IDTipoSalida As Integer, _
                                          ByRef _CierreEmbarque As String) As Boolean
        Dim objConfiguracionSurtido As New ConfiguracionSurtido_Class
        Dim IDBodega As Long = CLng(txtBodegaID.Text.Trim())
        Dim Err As Boolean = False

        objConfiguracionSurtido.IDBodega = IDBodega
        objConfiguracionSurtido.IDCompania = _IDCompania
        objConfiguracionSurtido.IDTipoSalida = _IDTipoSalida
        objConfiguracionSurtido.SeleccionaProceso()

        If objConfiguracionSurtido.Err Then
            DisplayError(Me, objConfiguracionSurtido.ErrorStr, False)
        Else
            ' This value is what DocumentoSalida and ValidaCierreEmbarque compare with "SI" to
            ' decide whether the shipment closes.
            _CierreEmbarque = objConfiguracionSurtido.CierreEmbarque
            Err = True
        End If

        objConfiguracionSurtido = Nothing

        Return Err
    End Function

    ''' <summary>
    ''' Walks the shipment's output documents that are still open, one configuration lookup per
    ''' document. It stops at the first failed lookup and returns False, or at the first document
    ''' whose configuration says SI and returns True. If every lookup succeeds and none says SI, it
    ''' returns True with the last document's value.
    ''' </summary>
    Private Function DocumentoSalida(ByRef _CierreEmbarque As String) As Boolean
        Dim objDocumentoSalida As New DocumentoSalida_Class
        Dim IDEmbarque As String = txtEmbarque.Text.Trim()
        Dim IDDetalleEmbarque As Integer = txtDetEmbarque.Text
        Dim ds As DataSet
        Dim dtDocumentoSalida As DataTable
        Dim Exito As Boolean = False
        Dim flag As Integer = 0
        Dim IDCompania As Long
        Dim IDTipoSalida As Integer

        objDocumentoSalida.IDEmbarque = IDEmbarque
        objDocumentoSalida.IDDetalleEmbarque = IDDetalleEmbarque
        ' flag counts in step with the For Each, so Rows(flag) is always the current row.
        ds = objDocumentoSalida.Selecciona(DocumentoSalida_Class.TipoConsulta.SeleccionaDocumentosEnEmbarqueSinCerrar)

        If objDocumentoSalida.Err Then
            DisplayError(Me, objDocumentoSalida.ErrorStr, False)
        Else
            dtDocumentoSalida = ds.Tables(0)
            ' With no open documents the method shows an error and returns False, and
            ' _CierreEmbarque stays as the caller passed it (Nothing from ValidaCierreEmbarque).
            If dtDocumentoSalida.Rows.Count > 0 Then
                For Each oDataRow As DataRow In dtDocumentoSalida.Rows
                    IDCompania = dtDocumentoSalida.Rows(flag).Item("IDCompania")
                    IDTipoSalida = dtDocumentoSalida.Rows(flag).Item("IDTipoSalida")
                    ' Example: documents A (NO), B (SI), C. The loop returns True and "SI" after
                    ' B, and C is never read.
                    Exito = ConfiguracionSurtido(IDCompania, IDTipoSalida, _CierreEmbarque)
                    If Not Exito Then
                        Exit For
                    ElseIf _CierreEmbarque = "SI" Then
                        Exit For
                    End If
                    flag += 1
                Next
            Else
                DisplayError(Me, "Falta información en la entidad DocumentoSalida para el IDEmbarque, IDDetalleEmbarque " & IDEmbarque & "," & IDDetalleEmbarque.ToString(), False)
            End If
        End If

        objDocumentoSalida = Nothing
        ' ds stays Nothing when Selecciona fails, and dtDocumentoSalida is only set from ds, so
        ' both need the Nothing checks before Dispose.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        If Not dtDocumentoSalida Is Nothing Then
            dtDocumentoSalida.Dispose()
            dtDocumentoSalida = Nothing
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' Runs after the equipment is released. The configuration is checked only when at least one
    ''' detail counts as ready to close. AplicaCierre starts as Nothing, and only an exact "SI"
    ''' leads to CierreEmbarque.
    ''' </summary>
    Private Sub ValidaCierreEmbarque()
        Dim objDetalleEmbarque As New DetalleEmbarque_Class
        Dim IDEmbarque As String = txtEmbarque.Text.Trim()
        Dim IDDetalleEmbarque As Integer = txtDetEmbarque.Text
        Dim DetallesEmbarque As Long = 0
        Dim AplicaCierre As String

        objDetalleEmbarque.IDEmbarque = IDEmbarque
        objDetalleEmbarque.IDDetalleEmbarque = IDDetalleEmbarque
        ' A failed count shows the error and skips the configuration and the close.
        DetallesEmbarque = objDetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaPorEmbarqueListoCierre)

        If objDetalleEmbarque.Err Then
            DisplayError(Me, objDetalleEmbarque.ErrorStr, False)
        Else
            If DetallesEmbarque > 0 Then
                If DocumentoSalida(AplicaCierre) Then
                    If AplicaCierre = "SI" Then
                        CierreEmbarque()
                    End If
                End If
            End If
        End If

        objDetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' Releases equipment -1 for the signed-in user, and the shipment close check runs only when
    ''' the release succeeds. cmdRegistraSurtido_ServerClick calls it from a Finally block, so it
    ''' also runs when ControlaSurtido throws.
    ''' </summary>
    Private Sub LiberaEquipo()
        Dim objEquipo As New Equipo_Class
        Dim Usuario As Object
        Dim IDEquipo As Integer

        Usuario = User.Identity.Name()
        IDEquipo = Equipo.EquipoLORSANIX

        objEquipo.Libera(CStr(IDEquipo), Usuario)

        If objEquipo.Err Then
            DisplayError(Me, objEquipo.ErrorStr, False)
        Else
            ValidaCierreEmbarque()
        End If

        objEquipo = Nothing
    End Sub

    ''' <summary>
    ''' Only shows the confirmation through confirmWindow, using the product stored in
    ''' txtIDProducto. The task is cancelled later, on the postback that brings txtConfirma back as
    ''' SI.
    ''' </summary>
    Private Sub ConfirmarCierre()
        Dim Caption As String = "Cierre Surtido Producto"
        Dim TextAccept As String = "Aceptar"
        Dim TextCancel As String = "Cancelar"
        Dim Message As String = "¿Desea cerrar el surtido del producto " & txtIDProducto.Text & "?"

        confirmWindow(Me, Caption, TextAccept, TextCancel, Message)
    End Sub

    ''' <summary>
    ''' Cancels the task held in txtIDTarea and rebinds the grid, so RecorreGrid checks the row's
    ''' state again. Unlike CierraTarea, it leaves the location lock as it is.
    ''' </summary>
    Private Sub CierraSurtido()
        Dim obj As New ColaTarea_Class
        Dim IDTarea As String = txtIDTarea.Text.Trim()

        obj.CancelaTarea(IDTarea)

        If obj.Err Then
            DisplayError(Me, obj.ErrorStr, False)
        Else
            refreshGrid()
            DisplayMsg(Me, "Surtido de producto", "Cierre de surtido de producto completado con exito", False)
        End If

        obj = Nothing
    End Sub

    ''' <summary>
    ''' Counts the RF variables of this user named IDEmbarque whose value is the shipment. A count
    ''' of 0 sets _Err to False and _ErrStr to Nothing. Any other count is an error saying the user
    ''' is signed in to that shipment's picking, and a failed count passes on the class's error
    ''' text.
    ''' </summary>
    Private Sub ValidaLlevaAnden(ByVal _IDUsuario As String, _
                                 ByVal _IDEmbarque As String, _
                                 ByRef _Err As Boolean, _
                                 ByRef _ErrStr As String)
        Dim objVariablesRF As New VariablesRF_Class
        Dim CuentaFirma As Long

        objVariablesRF.IDUsuario = _IDUsuario
        objVariablesRF.NombreVariable = "IDEmbarque"
        objVariablesRF.Valor = _IDEmbarque
        CuentaFirma = objVariablesRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorLlave)

        If Not objVariablesRF.Err Then
            If CuentaFirma = 0 Then
                _Err = False
                _ErrStr = Nothing
            Else
                _Err = True
                _ErrStr = "El usuario " & _IDUsuario & " se encuentra firmado en el surtido del embarque " & _IDEmbarque
            End If
        Else
            _Err = True
            _ErrStr = objVariablesRF.ErrorStr
        End If

        objVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Loads the pick records for the master label that still have to be placed at the dock,
    ''' ordered by user and then by equipment. The sort puts rows of the same pair next to each
    ''' other, so each pair triggers one UbicaSurtidoEnAnden call, using that row's destination and
    ''' dock and client -1. Example: rows (u1,-1), (u1,-1), (u2,-1) lead to two calls.
    ''' </summary>
    Private Sub LlevaAnden(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim objRegistroSurtido As New RegistroSurtido_Class
        Dim objColaTarea As New ColaTarea_Class
        Dim dsRegistroSurtido As DataSet
        Dim dtRegistroSurtido As DataTable
        Dim flag As Integer = 0
        Dim IDBodega As Long = _DatosSurtir.IDBodega
        Dim NuevoIDUsuario As String
        Dim OldIDUsuario As String
        Dim NuevoIDEquipo As Integer
        Dim OldIDEquipo As Integer
        Dim IDUbicacionDestino As Long
        Dim IDAnden As Integer
        Dim CodigoBarras As String
        Dim EtiquetaMaestra As String = _DatosSurtir.EtiquetaMaestra
        Dim Err As Boolean
        Dim ErrStr As String

        objRegistroSurtido.EtiquetaMaestra = EtiquetaMaestra
        ' The sort is what makes the change check below work. Unsorted rows could alternate
        ' between pairs and move the same pair more than once.
        objRegistroSurtido.CampoOrdena = "IDUsuario, IDEquipo"
        objRegistroSurtido.TipoOrdena = "ASC"
        dsRegistroSurtido = objRegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.PorUbicarEnAnden)

        If objRegistroSurtido.Err Then
            DisplayError(Me, objRegistroSurtido.ErrorStr, False)
        Else
            dtRegistroSurtido = dsRegistroSurtido.Tables(0)

            ' An empty result does nothing and shows nothing.
            If dtRegistroSurtido.Rows.Count > 0 Then
                For Each oDataRow As DataRow In dtRegistroSurtido.Rows
                    NuevoIDUsuario = dtRegistroSurtido.Rows(flag).Item("IDUsuario")
                    NuevoIDEquipo = dtRegistroSurtido.Rows(flag).Item("IDEquipo")
                    IDUbicacionDestino = dtRegistroSurtido.Rows(flag).Item("IDUbicacionDestino")
                    IDAnden = dtRegistroSurtido.Rows(flag).Item("IDAnden")
                    CodigoBarras = dtRegistroSurtido.Rows(flag).Item("IDEmbarque")

                    ' OldIDUsuario starts as Nothing, which VB string comparison treats as empty,
                    ' and OldIDEquipo starts as 0. So the first row triggers a move unless its
                    ' user is empty and its equipment is 0.
                    If NuevoIDUsuario <> OldIDUsuario Or NuevoIDEquipo <> OldIDEquipo Then

                        ' The check uses each row's own shipment (column IDEmbarque), not the
                        ' page's shipment.
                        ValidaLlevaAnden(NuevoIDUsuario, CodigoBarras, Err, ErrStr)

                        If Err Then
                            Exit For
                        Else
                            objColaTarea.UbicaSurtidoEnAnden(NuevoIDUsuario, _
                                                             NuevoIDEquipo, _
                                                             IDBodega, _
                                                             IDUbicacionDestino, _
                                                             IDAnden, _
                                                             EtiquetaMaestra, _
                                                             -1)

                            If Not objColaTarea.Err Then
                                Err = False
                                ErrStr = Nothing
                                OldIDUsuario = NuevoIDUsuario
                                OldIDEquipo = NuevoIDEquipo
                            Else
                                Err = objColaTarea.Err
                                ErrStr = objColaTarea.ErrorStr
                                Exit For
                            End If
                        End If
                    Else
                        ' A row of the same pair only carries the pair forward. Its destination
                        ' and dock are not used.
                        OldIDUsuario = NuevoIDUsuario
                        OldIDEquipo = NuevoIDEquipo
                    End If


                    flag += 1
                Next

                ' A failure ends the loop at the first pair that fails and is shown once here.
                ' Pairs moved before it are not undone.
                If Err Then
                    DisplayError(Me, ErrStr, False)
                End If
            End If

        End If

        objColaTarea = Nothing
        objRegistroSurtido = Nothing

        If Not dsRegistroSurtido Is Nothing Then
            dsRegistroSurtido.Dispose()
            dsRegistroSurtido = Nothing
        End If

        If Not dtRegistroSurtido Is Nothing Then
            dtRegistroSurtido.Dispose()
            dtRegistroSurtido = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes SinBloqueo for the given warehouse and location whatever lock it had. Callers decide
    ''' when this is allowed.
    ''' </summary>
    Private Sub LiberaUbicacion(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim objUbicacion As New Ubicacion_Class

        objUbicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
        objUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion
        objUbicacion.IDBloqueo = Bloqueo.SinBloqueo
        objUbicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)

        If objUbicacion.Err Then
            DisplayError(Me, objUbicacion.ErrorStr, False)
        End If

        objUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Reads the location and clears the lock only when it is BloqueoPorProceso, so other lock
    ''' types survive. SurtidoProducto calls it after every attempt, successful or not.
    ''' </summary>
    Private Sub RevisaUbicacion(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim objUbicacion As New Ubicacion_Class

        objUbicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
        objUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion
        objUbicacion.SeleccionaProceso()

        If objUbicacion.Err Then
            DisplayError(Me, objUbicacion.ErrorStr, False)
        Else
            ' This unlocks what ApartaUbicacion reserved for the current pick.
            If objUbicacion.IDBloqueo = Bloqueo.BloqueoPorProceso Then
                LiberaUbicacion(_DatosSurtir)
            End If
        End If

        objUbicacion = Nothing
    End Sub

    ''' <summary>
    ''' Registers a weighed pick with ColaTarea_Class and, on success, checks the location lock
    ''' again. The last two arguments are Nothing.
    ''' </summary>
    Private Function RegistraSurtidoConPeso(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        ' A full pallet is recorded under its own set ID, which is also what
        ' RegistraProductoEnAnden later moves to the dock.
        If _DatosSurtir.IDTipoMovimiento = TipoMovimiento.TarimaCompleta Then
            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
        End If

        objColaTarea.RegistraSurtidoConPeso(_DatosSurtir.IDUsuario, _
                                            _DatosSurtir.IDTarea, _
                                            _DatosSurtir.IDEquipo, _
                                            _DatosSurtir.IDConjunto, _
                                            _DatosSurtir.CantidadTomada, _
                                            _DatosSurtir.EtiquetaMaestra, _
                                            _DatosSurtir.IDRol, Nothing, Nothing)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        Else
            ' SurtidoProducto calls RevisaUbicacion again afterwards, so on this path the location
            ' is checked twice.
            RevisaUbicacion(_DatosSurtir)
            Exito = True
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Only a quantity above CantidadATomar needs approval from
    ''' ColaTarea_Class.ValidaSurtidoAdicional. An equal or smaller quantity passes without any
    ''' call. Example: CantidadATomar 10 and CantidadTomada 12 send 12 for approval, while 9 returns
    ''' True at once.
    ''' </summary>
    Private Function ValidaSurtidoAdicional(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        ' A failed approval shows the error and returns False, which stops SurtidoProductoConPeso
        ' before anything is registered.
        If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar Then
            objColaTarea.ValidaSurtidoAdicional(_DatosSurtir.IDTarea, _DatosSurtir.CantidadTomada)
            If objColaTarea.Err Then
                DisplayError(Me, objColaTarea.ErrorStr, False)
            Else
                Exito = True
            End If
        Else
            Exito = True
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' The weighed version of ValidaCantidades, without the limit from the task's remaining
    ''' quantity. A full pallet always passes.
    ''' </summary>
    Private Function ValidaCantidadesConPeso(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim CantidadUbicacion As Double = Nothing
        Dim Exito As Boolean = False

        ' Both accepting branches below come down to CantidadTomada <= CantidadTarima. Example:
        ' CantidadTarima 12 and CantidadATomar 10 accept 11 and reject 13.
        If _DatosSurtir.IDTipoMovimiento <> TipoMovimiento.TarimaCompleta Then
            ' Picking from a set caps the quantity at what the set holds. Without a set, an
            ' over-pick is checked against the stock available at the location.
            If _DatosSurtir.IDConjunto <> Nothing Then
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                    Exito = True
                ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                    Exito = True
                Else
                    DisplayError(Me, "Se intenta surtir mas producto del que tiene el conjunto para el producto " & _DatosSurtir.IDProducto, False)
                End If
            Else
                ' The location stock is queried only for an over-pick. A failed lookup shows its
                ' own error before the general message below.
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then
                    Exito = True
                ElseIf ObtieneCantidadUbicacion(_DatosSurtir, CantidadUbicacion) Then
                    If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= CantidadUbicacion Then
                        Exito = True
                    End If
                End If

                If Not Exito Then
                    DisplayError(Me, "Se intenta surtir mas producto del que tiene la ubicación para el producto " & _DatosSurtir.IDProducto, False)
                End If
            End If
        Else
            Exito = True
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' The steps run in order: field checks (which also take part of _Cantidad), quantity limits,
    ''' extra approval, registration, and dock placement for a full pallet. Any failed step returns
    ''' False with its own message already shown.
    ''' </summary>
    Private Function SurtidoProductoConPeso(ByVal _DatosSurtir As DatosSurtir_Class, _
                                            ByRef _Cantidad As Double) As Boolean
        Dim Exito As Boolean = False

        If ValidaDatosSurtido(_DatosSurtir, _Cantidad) Then
            If ValidaCantidadesConPeso(_DatosSurtir) Then
                If ValidaSurtidoAdicional(_DatosSurtir) Then
                    If RegistraSurtidoConPeso(_DatosSurtir) Then
                        ' A full pallet is placed at the dock at once, while other picks wait
                        ' under the shared master label until LlevaAnden runs.
                        If _DatosSurtir.IDTipoMovimiento = TipoMovimiento.TarimaCompleta Then
                            Exito = RegistraProductoEnAnden(_DatosSurtir)
                        Else
                            Exito = True
                        End If
                    End If
                End If
            End If
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' Moves the just-registered pick to the page's dock, using the task's destination location as
    ''' the origin and client -1. Exito has no initializer, so it is False unless the move reports
    ''' no error.
    ''' </summary>
    Private Function RegistraProductoEnAnden(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim IDUsuario As String = _DatosSurtir.IDUsuario
        Dim IDEquipo As Long = _DatosSurtir.IDEquipo
        Dim IDBodega As Long = _DatosSurtir.IDBodega
        ' The variable named origin is filled from IDUbicacionDestino, the destination that
        ' SurtidoTarea read from the task detail.
        Dim IDUbicacionOrigen As Long = _DatosSurtir.IDUbicacionDestino
        Dim Exito As Boolean
        Dim IDCliente As Integer = -1
        Dim IDAnden As Integer = _DatosSurtir.IDAnden
        Dim EtiquetaMaestra As String = _DatosSurtir.EtiquetaMaestra

        objColaTarea.UbicaSurtidoEnAnden(IDUsuario, IDEquipo, IDBodega, IDUbicacionOrigen, IDAnden, EtiquetaMaestra, IDCliente)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        Else
            Exito = True
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' The unweighed version of RegistraSurtidoConPeso. It registers the pick but does not check
    ''' the location lock again, because SurtidoProducto does that afterwards.
    ''' </summary>
    Private Function RegistraSurtido(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        ' As in the weighed path, a full pallet uses its set ID as the master label, so the dock
        ' step finds it under that ID.
        If _DatosSurtir.IDTipoMovimiento = TipoMovimiento.TarimaCompleta Then
            _DatosSurtir.EtiquetaMaestra = _DatosSurtir.IDConjunto
        End If
        objColaTarea.RegistraSurtido(_DatosSurtir.IDUsuario, _
                                     _DatosSurtir.IDTarea, _
                                     _DatosSurtir.IDEquipo, _
                                     _DatosSurtir.IDConjunto, _
                                     _DatosSurtir.CantidadTomada, _
                                     _DatosSurtir.EtiquetaMaestra, _
                                     _DatosSurtir.IDRol, Nothing, Nothing)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        Else
            Exito = True
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Used when an unweighed, non-full-pallet pick ends with a zero quantity. It cancels the task
    ''' and then unlocks the location, and returns True only if both succeed. If the cancel fails,
    ''' the location is left as it was.
    ''' </summary>
    Private Function CierraTarea(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim objUbicacion As New Ubicacion_Class
        Dim Exito As Boolean = False

        objColaTarea.CancelaTarea(_DatosSurtir.IDTarea)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        Else
            ' The location unlocked here is the one that ControlaSurtido read from the grid row.
            objUbicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
            objUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion
            objUbicacion.IDBloqueo = Bloqueo.SinBloqueo
            objUbicacion.Modifica(Ubicacion_Class.TipoModificacion.Bloqueo)

            If objUbicacion.Err Then
                DisplayError(Me, objUbicacion.ErrorStr, False)
            Else
                Exito = True
            End If
        End If

        objUbicacion = Nothing
        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Works out how much of the task's product the origin location can still give. It builds the
    ''' search from the task detail (warehouse, company, product, quality state, lot, lot type,
    ''' container, units per box, boxes per set) and from the product's expiry rule. A failure at
    ''' either read shows its message and returns False.
    ''' </summary>
    Private Function ObtieneCantidadUbicacion(ByVal _DatosSurtir As DatosSurtir_Class, _
                                              ByRef _CantidadUbicacion As Double) As Boolean
        Dim objDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim objCriterioSurtido As New CriterioSurtido_Class
        Dim objConjunto As New Conjunto_Class
        Dim TiempoCaducidad As TimeSpan
        Dim Exito As Boolean = False

        objDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        objDetalleTareaSurtido.SeleccionaProceso()

        If objDetalleTareaSurtido.Err Then
            DisplayError(Me, objDetalleTareaSurtido.ErrorStr, False)
        Else
            ' IDBodega, IDCompania and CajaXConjunto are narrowed with CInt, so values outside
            ' Integer range raise an OverflowException.
            objConjunto.IDBodega = CInt(objDetalleTareaSurtido.IDBodega)
            objConjunto.IDCompania = CInt(objDetalleTareaSurtido.IDCompania)
            objConjunto.IDProducto = objDetalleTareaSurtido.IDProducto
            objConjunto.IDEstadoCalidad = objDetalleTareaSurtido.IDEstadoCalidad
            objConjunto.CondicionesBusqueda.Lote = objDetalleTareaSurtido.Lote
            objConjunto.CondicionesBusqueda.IDTipoLote = objDetalleTareaSurtido.IDTipoLote
            objConjunto.IDTipoContenedor = objDetalleTareaSurtido.IDTipoContenedor
            objConjunto.UnidadXCaja = objDetalleTareaSurtido.UnidadXCaja
            objConjunto.IDUbicacion = objDetalleTareaSurtido.IDUbicacionOrigen
            objConjunto.CajaXConjunto = CInt(objDetalleTareaSurtido.CajaXConjunto)

            objCriterioSurtido.IDCompania = objDetalleTareaSurtido.IDCompania
            objCriterioSurtido.IDProducto = objDetalleTareaSurtido.IDProducto
            objCriterioSurtido.SeleccionaProceso()

            If objCriterioSurtido.Err Then
                DisplayError(Me, objCriterioSurtido.ErrorStr, False)
            Else
                ' The expiry flag and days come from the product's picking criteria, not from the
                ' task.
                objConjunto.CondicionesBusqueda.IndicaCaducidad = objCriterioSurtido.AplicaCaducidad
                objConjunto.CondicionesBusqueda.DiasCaducidad = objCriterioSurtido.DiasCaducidad
                ' Example: DiasCaducidad 30 gives a FechaCaducidad 30 days after the current
                ' server time, including its time of day.
                TiempoCaducidad = New TimeSpan(objCriterioSurtido.DiasCaducidad, 0, 0, 0)
                objConjunto.CondicionesBusqueda.FechaCaducidad = Now.Add(TiempoCaducidad)

                _CantidadUbicacion = objConjunto.DisponibleLocalidad()

                ' A Double compared with Nothing is compared with 0, so an available amount of
                ' exactly 0 counts as an empty location and returns False.
                If _CantidadUbicacion <> Nothing Then
                    Exito = True
                Else
                    DisplayError(Me, "Ya no hay producto en la ubicación", False)
                End If
            End If
        End If

        objConjunto = Nothing
        objCriterioSurtido = Nothing
        objDetalleTareaSurtido = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' The remaining quantity is CantidadRequerida minus CantidadSurtida from the task detail.
    ''' Example: required 50 and already picked 35 give 15.
    ''' </summary>
    Private Function ObtieneCantidadTarea(ByVal _DatosSurtir As DatosSurtir_Class, _
                                          ByRef _CantidadRequerida As Double) As Boolean
        Dim objDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Exito As Boolean = False

        objDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        objDetalleTareaSurtido.SeleccionaProceso()

        If objDetalleTareaSurtido.Err Then
            DisplayError(Me, objDetalleTareaSurtido.ErrorStr, False)
        Else
            ' There is no lower bound here, so a task picked beyond its requirement yields a
            ' negative remainder that rejects any over-pick in ValidaCantidades.
            _CantidadRequerida = objDetalleTareaSurtido.CantidadRequerida - objDetalleTareaSurtido.CantidadSurtida
            Exito = True
        End If

        objDetalleTareaSurtido = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Limits an unweighed pick. Up to CantidadATomar it passes within the set or without a set.
    ''' Above it, the quantity must also fit the task's remaining quantity and the set or location
    ''' stock. A full pallet passes without checks.
    ''' </summary>
    Private Function ValidaCantidades(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim CantidadRequerida As Double = Nothing
        Dim CantidadUbicacion As Double = Nothing
        Dim Exito As Boolean = False

        If _DatosSurtir.IDTipoMovimiento <> TipoMovimiento.TarimaCompleta Then
            ' The remaining quantity is read even when it ends up unused. If that read fails, the
            ' method returns False with only the lookup's message.
            If _DatosSurtir.IDConjunto <> Nothing Then
                If ObtieneCantidadTarea(_DatosSurtir, CantidadRequerida) Then
                    If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima Then
                        Exito = True
                    ElseIf _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadTarima And _DatosSurtir.CantidadTomada <= CantidadRequerida Then
                        Exito = True
                    Else
                        DisplayError(Me, "Se intenta surtir mas producto del que tiene el conjunto o mas de lo que se requiere para el producto " & _DatosSurtir.IDProducto, False)
                    End If
                End If
            Else
                ' Without a set, the location and the remainder are queried only for an over-pick,
                ' and any failure ends with the combined message below.
                If _DatosSurtir.CantidadTomada <= _DatosSurtir.CantidadATomar Then
                    Exito = True
                ElseIf ObtieneCantidadUbicacion(_DatosSurtir, CantidadUbicacion) Then
                    If ObtieneCantidadTarea(_DatosSurtir, CantidadRequerida) Then
                        If _DatosSurtir.CantidadTomada > _DatosSurtir.CantidadATomar And _DatosSurtir.CantidadTomada <= CantidadUbicacion And _DatosSurtir.CantidadTomada <= CantidadRequerida Then
                            Exito = True
                        End If
                    End If
                End If

                If Not Exito Then
                    DisplayError(Me, "Se intenta surtir mas producto del que tiene la ubicación o mas de lo que se requiere para el producto " & _DatosSurtir.IDProducto, False)
                End If
            End If
        Else
            Exito = True
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' Loads the set by its key and stores its quantity in CantidadTarima, the limit used by
    ''' ValidaDatosSurtido and both quantity validators.
    ''' </summary>
    Private Function ObtieneCantidadConjunto(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objConjunto As New Conjunto_Class
        Dim Exito As Boolean = False

        objConjunto.IDConjunto = _DatosSurtir.IDConjunto
        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If objConjunto.Err Then
            DisplayError(Me, objConjunto.ErrorStr, False)
        Else
            ' Whatever the set held from an earlier pass is replaced, so each loop pass works with
            ' the set's current quantity.
            _DatosSurtir.CantidadTarima = objConjunto.Cantidad
            Exito = True
        End If

        objConjunto = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Takes the part of the requested quantity that this pass can pick and subtracts it from
    ''' _Cantidad, which is what ends ControlaSurtido's loop. It then checks the taken quantity.
    ''' Both parameters are ByRef, so the caller sees the changed quantities.
    ''' </summary>
    Private Function ValidaDatosSurtido(ByRef _DatosSurtir As DatosSurtir_Class, _
                                        ByRef _Cantidad As Double) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        ' Example: 30 requested from a set holding 12 gives CantidadTomada 12 and leaves _Cantidad
        ' at 18, so ControlaSurtido calls SurtidoTarea again for 18 on the same task.
        If _DatosSurtir.IDConjunto <> Nothing Then
            If ObtieneCantidadConjunto(_DatosSurtir) Then
                If _Cantidad <= _DatosSurtir.CantidadTarima Then
                    _DatosSurtir.CantidadTomada = _Cantidad
                Else
                    _DatosSurtir.CantidadTomada = _DatosSurtir.CantidadTarima
                End If

                ' _Cantidad is reduced before the checks below, so a pass that fails validation
                ' has still used up its part of the request.
                _Cantidad = _Cantidad - _DatosSurtir.CantidadTomada
                ' A full-pallet set must also be accepted for this task by ValidaConjuntoSurtido.
                ' When it is rejected, ColaTarea's error text is shown.
                If _DatosSurtir.IDTipoMovimiento = TipoMovimiento.TarimaCompleta Then
                    If objColaTarea.ValidaConjuntoSurtido(_DatosSurtir.IDTarea, _DatosSurtir.IDConjunto) Then
                        Exito = True
                    Else
                        Exito = False
                        DisplayError(Me, objColaTarea.ErrorStr, False)
                    End If
                Else
                    Exito = True
                End If
            End If
        Else
            ' Without a set the whole remaining request is taken in one pass, so _Cantidad becomes
            ' 0 and the caller's loop ends.
            Exito = True
            _DatosSurtir.CantidadTomada = _Cantidad
            _Cantidad = _Cantidad - _DatosSurtir.CantidadTomada
        End If

        ' The taken quantity is checked only when the set and pallet steps succeeded. A quantity
        ' equal to Nothing is reported as not entered.
        If Exito Then
            If _DatosSurtir.CantidadTomada <> Nothing Then
                If IsNumeric(_DatosSurtir.CantidadTomada) Then
                    ' A zero quantity asks DesgloseDetalleTareaSurtido to cancel the picker's
                    ' share of the task. On success both quantities become 0, which makes
                    ' SurtidoProductoSinPeso close the task instead of registering a pick.
                    If _DatosSurtir.CantidadTomada = 0 Then
                        Dim DesgloseDetalleTareaSurtido As New DesgloseDetalleTareaSurtido_Class

                        DesgloseDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
                        If DesgloseDetalleTareaSurtido.CancelaSurtidoSurtidor Then
                            Exito = True
                            _DatosSurtir.CantidadATomar = _DatosSurtir.CantidadTomada
                            _DatosSurtir.CantidadTomada = 0
                        Else
                            Exito = False
                            DisplayError(Me, "La cantidad a surtir debe ser mayor a cero para el producto " & _DatosSurtir.IDProducto, False)
                        End If
                    Else
                        ' CantidadATomar is overwritten with the value before rounding, and only
                        ' CantidadTomada is rounded to nDECIMALES places. A value that rounds up,
                        ' such as 2.346 at two places becoming 2.35, ends above CantidadATomar, so
                        ' the validators treat it as an over-pick.
                        Exito = True
                        _DatosSurtir.CantidadATomar = _DatosSurtir.CantidadTomada
                        _DatosSurtir.CantidadTomada = Math.Round(_DatosSurtir.CantidadTomada, nDECIMALES)
                    End If
                Else
                    Exito = False
                    DisplayError(Me, "La cantidad a surtir debe ser un valor numérico para el producto " & _DatosSurtir.IDProducto, False)
                End If
            Else
                Exito = False
                DisplayError(Me, "No ha indicado la cantidad a surtir para el producto " & _DatosSurtir.IDProducto, False)
            End If
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Does the same field checks and quantity limits as the weighed path. A non-full-pallet pick
    ''' that ends at zero closes the task. Anything else is registered, and a full pallet also goes
    ''' to the dock.
    ''' </summary>
    Private Function SurtidoProductoSinPeso(ByVal _DatosSurtir As DatosSurtir_Class, _
                                            ByRef _Cantidad As Double) As Boolean
        Dim Exito As Boolean = False

        If ValidaDatosSurtido(_DatosSurtir, _Cantidad) Then
            If ValidaCantidades(_DatosSurtir) Then
                ' Zero is reached only through the cancel branch of ValidaDatosSurtido, which has
                ' already confirmed the cancellation.
                If _DatosSurtir.CantidadTomada = 0 And _DatosSurtir.IDTipoMovimiento <> TipoMovimiento.TarimaCompleta Then
                    If CierraTarea(_DatosSurtir) Then
                        Exito = True
                    End If
                Else
                    If RegistraSurtido(_DatosSurtir) Then
                        If _DatosSurtir.IDTipoMovimiento = TipoMovimiento.TarimaCompleta Then
                            Exito = RegistraProductoEnAnden(_DatosSurtir)
                        Else
                            Exito = True
                        End If
                    End If
                End If
            End If
        End If

        Return Exito
    End Function

    ''' <summary>
    ''' Assigns the task's product to the user through ColaTarea_Class and copies back the set to
    ''' pick from and the weigh flag. SurtidoProducto chooses the weighed or unweighed path from
    ''' that flag.
    ''' </summary>
    Private Function ExisteProductoSurtir(ByRef _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        objColaTarea.AsignaProductoSurtido(_DatosSurtir.IDUsuario, _DatosSurtir.IDTarea)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        Else
            ' The set ID copied here decides whether ValidaDatosSurtido caps the quantity at a set
            ' or takes all of it.
            _DatosSurtir.IDConjunto = objColaTarea.DatosSurtido.IDConjunto
            _DatosSurtir.ConPeso = objColaTarea.DatosSurtido.Pesar
            Exito = True
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Reserves the location through Ubicacion_Class.Aparta. When the reservation fails, the whole
    ''' pick stops before the product is assigned.
    ''' </summary>
    Private Function ApartaUbicacion(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objUbicacion As New Ubicacion_Class
        Dim Exito As Boolean = False

        objUbicacion.IDBodega = CInt(_DatosSurtir.IDBodega)
        objUbicacion.IDUbicacion = _DatosSurtir.IDUbicacion

        If objUbicacion.Aparta() Then
            Exito = True
        Else
            DisplayError(Me, objUbicacion.ErrorStr, False)
        End If

        objUbicacion = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Reserves the location, assigns the product, and runs the pick path matching the weigh flag.
    ''' </summary>
    Private Function SurtidoProducto(ByVal _DatosSurtir As DatosSurtir_Class, _
                                     ByRef _Cantidad As Double) As Boolean
        Dim Exito As Boolean = False

        If ApartaUbicacion(_DatosSurtir) Then
            If ExisteProductoSurtir(_DatosSurtir) Then
                ' Only the exact text "NO" selects the unweighed path. Any other value, including
                ' an empty one, goes to the weighed path.
                If _DatosSurtir.ConPeso = "NO" Then
                    Exito = SurtidoProductoSinPeso(_DatosSurtir, _Cantidad)
                Else
                    Exito = SurtidoProductoConPeso(_DatosSurtir, _Cantidad)
                End If
            End If
        End If

        ' Runs whether or not the pick succeeded, so a process lock set during this attempt is
        ' cleared even after a failed step.
        RevisaUbicacion(_DatosSurtir)

        Return Exito
    End Function

    ''' <summary>
    ''' Returns False without any call when the label is Nothing or empty. Otherwise it returns
    ''' ColaTarea_Class.ValidaEtiquetaMaestra's answer.
    ''' </summary>
    Private Function ValidaEtiqueta(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objColaTarea As New ColaTarea_Class
        Dim Exito As Boolean = False

        ' A String compared with Nothing in VB is compared with "", so an empty label is treated
        ' the same as a missing one.
        If _DatosSurtir.EtiquetaMaestra <> Nothing Then
            If objColaTarea.ValidaEtiquetaMaestra(_DatosSurtir.EtiquetaMaestra) Then
                Exito = True
            End If
        End If

        objColaTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Creates a new master label from the warehouse's label sequence and registers it with type
    ''' -1. If the new label fails validation, one more sequence value is tried. The label stays in
    ''' DatosSurtir and is reused by the following rows of the same registration.
    ''' </summary>
    Private Function CreaEtiquetaSurtido(ByRef _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objSecuencia As New SecuenciaB_Class(SecuenciaB_Class.Entidad.SecuenciaEtiquetaMaestra)
        Dim objEtiquetaMaestra As New EtiquetaMaestra_Class
        Dim Exito As Boolean = False

        objSecuencia.IDBodega = _DatosSurtir.IDBodega
        ' The generated label is written into DatosSurtir before its error is checked, so a
        ' failure can leave a value in the label field.
        _DatosSurtir.EtiquetaMaestra = objSecuencia.GeneraSecuencia()

        If objSecuencia.Err Then
            DisplayError(Me, objSecuencia.ErrorStr, False)
        Else
            objEtiquetaMaestra.IDBodega = _DatosSurtir.IDBodega
            objEtiquetaMaestra.EtiquetaMaestra = _DatosSurtir.EtiquetaMaestra
            objEtiquetaMaestra.IDTipoEtiquetaMaestra = -1
            objEtiquetaMaestra.Agrega()

            If Not objEtiquetaMaestra.Err Then
                ' A second validation failure shows the "could not get the master label" message
                ' and returns False, which skips the pick for that pass.
                If ValidaEtiqueta(_DatosSurtir) Then
                    Exito = True
                Else
                    ' The retry only generates and validates a second value.
                    _DatosSurtir.EtiquetaMaestra = objSecuencia.GeneraSecuencia()

                    If objSecuencia.Err Then
                        DisplayError(Me, objSecuencia.ErrorStr, False)
                    ElseIf ValidaEtiqueta(_DatosSurtir) Then
                        Exito = True
                    Else
                        DisplayError(Me, "No se pudo obtener la etiqueta maestra de surtido", False)
                    End If
                End If
            Else
                DisplayError(Me, objEtiquetaMaestra.ErrorStr, False)
            End If
        End If

        objEtiquetaMaestra = Nothing
        objSecuencia = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Takes over the transaction that ApartaTarea opened and always ends it: each path commits or
    ''' rolls back. Both the task and its picking detail are set to EnProcesoUsuario with this user
    ''' and equipment on the same command, so either both change or neither does.
    ''' </summary>
    Private Function ModificaEstadoTarea(ByVal _DatosSurtir As DatosSurtir_Class, _
                                         ByVal _Tarea As Tarea_Class, _
                                         ByVal _TransaccionDB As Object) As Boolean
        Dim objDetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim Exito As Boolean = False

        objDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        objDetalleTareaSurtido.Comando = _TransaccionDB.Cmd
        ' The detail is read inside the transaction before it is modified, so Modifica works on
        ' the row just loaded.
        objDetalleTareaSurtido.SeleccionaProceso()
        If objDetalleTareaSurtido.Err Then
            _TransaccionDB.Rollback()
            DisplayError(Me, objDetalleTareaSurtido.ErrorStr, False)
        Else
            ' The task is updated before the detail. A failure here rolls back and leaves the
            ' detail untouched.
            _Tarea.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
            _Tarea.IDUsuario = _DatosSurtir.IDUsuario
            _Tarea.IDEquipo = _DatosSurtir.IDEquipo
            _Tarea.Modifica()
            If _Tarea.Err Then
                _TransaccionDB.RollBack()
                DisplayError(Me, _Tarea.ErrorStr, False)
            Else
                ' The command is assigned again after the task update so that the detail update
                ' uses the same transaction.
                objDetalleTareaSurtido.Comando = _TransaccionDB.cmd
                objDetalleTareaSurtido.IDEstadoTarea = EstadoTarea.EnProcesoUsuario
                objDetalleTareaSurtido.IDUsuario = _DatosSurtir.IDUsuario
                objDetalleTareaSurtido.IDEquipo = _DatosSurtir.IDEquipo
                objDetalleTareaSurtido.Modifica()
                If objDetalleTareaSurtido.Err Then
                    _TransaccionDB.RollBack()
                    DisplayError(Me, objDetalleTareaSurtido.ErrorStr, False)
                Else
                    ' The commit is reached only after both updates succeed, and it is what makes
                    ' the reservation visible to other users.
                    _TransaccionDB.Commit()
                    Exito = True
                End If
            End If
        End If

        objDetalleTareaSurtido = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Called by ControlaSurtido after a row fails, so the failed task is released through
    ''' ColaTarea_Class.LiberaTarea. An error here is shown as well.
    ''' </summary>
    Private Sub LiberaTarea(ByVal _DatosSurtir As DatosSurtir_Class)
        Dim objColaTarea As New ColaTarea_Class

        objColaTarea.LiberaTarea(_DatosSurtir.IDTarea)

        If objColaTarea.Err Then
            DisplayError(Me, objColaTarea.ErrorStr, False)
        End If

        objColaTarea = Nothing
    End Sub

    ''' <summary>
    ''' Opens a transaction, marks the task as reserved, and reads it back to see who holds it. It
    ''' hands the transaction to ModificaEstadoTarea only when the task is free or already held by
    ''' this same user and equipment.
    ''' </summary>
    Private Function ApartaTarea(ByVal _DatosSurtir As DatosSurtir_Class) As Boolean
        Dim objTarea As New Tarea_Class
        Dim Exito As Boolean = False
        Dim objTransaccionDB As Object

        ' The connection key "strConnSQL" is passed to TipoTransaccionDB. Every branch below
        ' either rolls back itself or passes the transaction on to be finished.
        objTransaccionDB = TipoTransaccionDB("strConnSQL")
        objTarea.IDTarea = _DatosSurtir.IDTarea
        objTarea.Comando = objTransaccionDB.Cmd
        objTarea.Modifica(Tarea_Class.TipoModificacion.ApartaTarea)
        If objTarea.Err Then
            objTransaccionDB.Rollback()
            DisplayError(Me, objTarea.ErrorStr, False)
        Else
            objTarea.SeleccionaProceso()
            If objTarea.Err Then
                objTransaccionDB.Rollback()
                DisplayError(Me, objTarea.ErrorStr, False)
            Else
                ' An empty or Nothing user together with equipment 0 means nobody holds the task.
                ' Because an existing hold by the same user and equipment is also accepted, the
                ' repeated passes of a split quantity can reserve the same task again.
                If objTarea.IDUsuario = Nothing And objTarea.IDEquipo = Nothing Then
                    Exito = ModificaEstadoTarea(_DatosSurtir, objTarea, objTransaccionDB)
                ElseIf objTarea.IDUsuario = _DatosSurtir.IDUsuario And objTarea.IDEquipo = _DatosSurtir.IDEquipo Then
                    Exito = ModificaEstadoTarea(_DatosSurtir, objTarea, objTransaccionDB)
                Else
                    ' A task held by someone else is rolled back, and the message names the user
                    ' and equipment holding it.
                    objTransaccionDB.Rollback()
                    DisplayError(Me, "El producto " & _DatosSurtir.IDProducto & " ya fue apartado por el usuario " & objTarea.IDUsuario & " con el equipo " & objTarea.IDEquipo, False)
                End If
            End If
        End If

        objTarea = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Runs one pick pass for a task. It fills DatosSurtir from the page and session, reserves the
    ''' task, then picks with the current master label, creating one if needed. _Cantidad shrinks by
    ''' what this pass takes.
    ''' </summary>
    Private Function SurtidoTarea(ByRef _DatosSurtir As DatosSurtir_Class, ByRef _Cantidad As Double) As Boolean
        Dim objDetalleTareaSurtido As Object = New DetalleTareaSurtido_Class
        Dim IDBodega As Long = CLng(txtBodegaID.Text.Trim())
        Dim IDCompania As Long = Session("Cia")
        Dim IDUsuario As String = User.Identity.Name
        Dim IDRol As Integer = Session("Rol")
        Dim IDEquipo As Integer = Equipo.EquipoLORSANIX
        Dim IDAnden As Integer = CInt(txtAndenID.Text.Trim())
        Dim Exito As Boolean = False

        ' These values are written again on every pass because the same DatosSurtir object is
        ' shared by all rows of one registration.
        _DatosSurtir.IDBodega = IDBodega
        _DatosSurtir.IDCompania = IDCompania
        _DatosSurtir.IDUsuario = IDUsuario
        _DatosSurtir.IDRol = IDRol
        _DatosSurtir.IDEquipo = IDEquipo
        _DatosSurtir.IDAnden = IDAnden

        objDetalleTareaSurtido.IDTarea = _DatosSurtir.IDTarea
        objDetalleTareaSurtido.SeleccionaProceso()

        If objDetalleTareaSurtido.Err Then
            DisplayError(Me, objDetalleTareaSurtido.ErrorStr, False)
        Else
            If ApartaTarea(_DatosSurtir) Then
                ' The movement type and destination come from the detail read before the
                ' reservation, not from a read after it.
                _DatosSurtir.IDTipoMovimiento = objDetalleTareaSurtido.IDTipoMovimiento
                _DatosSurtir.IDUbicacionDestino = objDetalleTareaSurtido.IDUbicacionDestino

                ' Non-full-pallet picks collect under one master label shared by the following
                ' rows. It is created only when none exists yet.
                If _DatosSurtir.IDTipoMovimiento <> TipoMovimiento.TarimaCompleta Then
                    ' A label left over from an earlier row is reused as it is, so several
                    ' products end up under one label.
                    If _DatosSurtir.EtiquetaMaestra = Nothing Then
                        If CreaEtiquetaSurtido(_DatosSurtir) Then
                            Exito = SurtidoProducto(_DatosSurtir, _Cantidad)
                        End If
                    Else
                        Exito = SurtidoProducto(_DatosSurtir, _Cantidad)
                    End If
                Else
                    ' Before a full pallet is picked, any label still collecting earlier picks is
                    ' sent to the dock so that those picks are not merged with the pallet.
                    If _DatosSurtir.EtiquetaMaestra <> Nothing Then
                        LlevaAnden(_DatosSurtir)
                    End If

                    Exito = SurtidoProducto(_DatosSurtir, _Cantidad)

                    ' Clearing the label after a full pallet, whose label was its set ID, makes
                    ' the next non-full pick start a new label.
                    If Exito Then
                        _DatosSurtir.EtiquetaMaestra = Nothing
                    End If
                End If
            End If
        End If

        objDetalleTareaSurtido = Nothing

        Return Exito
    End Function

    ''' <summary>
    ''' Processes every ticked, enabled grid row in order with one shared DatosSurtir object, then
    ''' sends any label still open to the dock. It stops at the first row that fails.
    ''' </summary>
    Private Sub ControlaSurtido()
        Dim objDatosSurtir As New DatosSurtir_Class
        Dim Cantidad As Double
        Dim chkSelect As CheckBox
        Dim Exito As Boolean
        Dim ErrorGeneral As Boolean = False
        Dim ExisteCheck As Boolean = False
        Dim x As Long = DGDatos.Items.Count

        ' x is the number of rows bound on the last refresh, so the loop covers only rows shown to
        ' the user.
        For flag As Long = 0 To x - 1
            ' The checkbox and quantity box are the second control (index 1) of their cells.
            chkSelect = DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 4).Controls(1)
            If chkSelect.Enabled Then
                If chkSelect.Checked = True Then
                    ExisteCheck = True
                    objDatosSurtir.IDTarea = DGDatos.Items(flag).Cells(2).Text
                    objDatosSurtir.IDProducto = DGDatos.Items(flag).Cells(3).Text
                    ' CLng and CDbl raise InvalidCastException for a non-numeric cell or an empty
                    ' quantity box, which cmdRegistraSurtido_ServerClick lets through after
                    ' releasing the equipment.
                    objDatosSurtir.IDUbicacion = CLng(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 9).Text)
                    Cantidad = CDbl(CType(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 12).Controls(1), TextBox).Text)

                    ' Each pass takes at most one set's quantity, so a request larger than one set
                    ' runs SurtidoTarea several times on the same task. A quantity of 0 or less
                    ' skips the row without any call.
                    Do While Cantidad > 0 And Not ErrorGeneral
                        Exito = SurtidoTarea(objDatosSurtir, Cantidad)
                        ErrorGeneral = Not Exito
                    Loop

                    ' Only the failed task is released. Rows already processed earlier in this
                    ' loop are not undone here.
                    If ErrorGeneral Then
                        LiberaTarea(objDatosSurtir)
                        Exit For
                    End If
                End If
            Else
                chkSelect.Checked = False
            End If
        Next

        ' The grid is refreshed whenever any row was ticked, even after an error, so the states
        ' shown match the database.
        If ExisteCheck Then
            If Not ErrorGeneral Then
                If objDatosSurtir.EtiquetaMaestra <> Nothing Then
                    LlevaAnden(objDatosSurtir)
                End If
                DisplayMsg(Me, "Surtido de producto", "Surtido de producto completado con exito", False)
            End If
            ' The open label is sent to the dock only when every row succeeded. After an error the
            ' label stays as it was.
            refreshGrid()
        Else
            DisplayMsg(Me, "Surtido de producto", "Seleccionar al menos un producto", False)
        End If

        objDatosSurtir = Nothing
    End Sub

    ''' <summary>
    ''' Reserves equipment -1 for the signed-in user. False stops the registration before any row is
    ''' read, and then LiberaEquipo does not run.
    ''' </summary>
    Private Function ApartaEquipo() As Boolean
        Dim objEquipo As New Equipo_Class
        Dim Usuario As Object
        Dim IDEquipo As Integer
        Dim Cond As Boolean = False

        Usuario = User.Identity.Name()
        IDEquipo = Equipo.EquipoLORSANIX


        objEquipo.Aparta(CStr(IDEquipo), Usuario)

        If objEquipo.Err Then
            DisplayError(Me, objEquipo.ErrorStr, False)
        Else
            Cond = True
        End If

        objEquipo = Nothing

        Return Cond
    End Function

    ''' <summary>
    ''' Fills each row's quantity box with the quantity still to pick and enables the row only when
    ''' its state allows it, the quantity is positive and the location has stock. The register
    ''' button stays enabled only if at least one row is enabled.
    ''' </summary>
    Private Sub RecorreGrid()
        Dim chkDatos As CheckBox
        Dim txtDatos As TextBox
        Dim sInventario As String
        Dim dInventario As Long
        Dim dCantidadTareaMadre As Double
        Dim dInventarioDisponible As Double
        Dim dCantidadSurtir As Double
        Dim dTotal As Double
        Dim iEstado As Integer
        Dim bControl As Boolean = False
        Dim x As Long = DGDatos.Items.Count


        'Para cada renglón del grid
        For flag As Long = 0 To x - 1
            'sInventario contiene el valor de la columna Inventario
            sInventario = DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 9).Text
            'Si sInventario no contiene valores, entonces dInventario es 0
            'sino dInventrio es el valor entero de sInventario
            If sInventario = Nothing Or sInventario = "&nbsp;" Then
                dInventario = 0
            Else
                ' Assigning a Double to the Long dInventario rounds it. A fractional stock such as
                ' 0.4 becomes 0, which locks the row at the stock check below.
                dInventario = CDbl(sInventario)
            End If
            'Obtiene el valor de la cantidad de la tarea padre
            dCantidadTareaMadre = CDbl(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 15).Text)
            'Obtiene el valor de la Cantidad Surtida
            dInventarioDisponible = CDbl(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 14).Text)
            'Obtiene el valor de la Cantidad Necesaria por surtir
            dCantidadSurtir = CDbl(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 13).Text)
            'Obtiene el valor del Estado de la Tarea
            iEstado = CInt(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 2).Text)

            'la variable dInventario es la catidad de inventario existente en la ubicación
            'el dInventarioDisponible es la cantidad que se dispone para apartar, la variación 
            'puede depender por conjunto, por producto o por lote, dado que  existe reglas de 
            'surtido y de cantidades por bodega. dCantidadSurtir es lo que ya se ha surtido 
            'mediante surtidores-asignador
            'Si la cantidad a surtir por tarea no es 0 entonces se toma el valor de la observada
            'Sino la diferencia entre la cantidad en la tarea padre y la ya surtida es la cantidad
            'que se necesita surtir
            If dInventarioDisponible = 0 Then
                ' Example: parent 50, picked 20 and available 0 give 30. With available 40 and
                ' picked 20 the result is 20.
                dTotal = dCantidadTareaMadre - dCantidadSurtir
            Else
                dTotal = dInventarioDisponible - dCantidadSurtir
            End If

            ' These are the same checkbox and quantity cells that ControlaSurtido reads, so the
            ' value written here is what gets submitted unless the user edits it.
            chkDatos = CType(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 4).Controls(1), CheckBox)
            txtDatos = CType(DGDatos.Items(flag).Cells(DGDatos.Columns.Count - 12).Controls(1), TextBox)
            'La cantidad obtenida se pone en el textBox tomado
            txtDatos.Text = CStr(dTotal)
            'De acuerdo al estado de la tarea en el grid
            'La tarea hija tiene estado 1, por lo que si el sistema adquiere mas tareas el checkbox correspondiente se desbloquea
            'La tarea hija tiene estado 3, por lo que si se presenta alguna desviación y el sistema no adquiere mas producto de
            'ese lote y caducidad, el checkbox se procesará para que siga disponible y se consuman los faltantes
            'La tarea hija tiene estado 12, corresponde a una tarea creada por un supervisor y que puede ser modificada cantidades
            Select Case iEstado
                ' The listed values are the EstadoTarea numbers. Any other state, such as a closed
                ' task, always locks the row.
                Case 1, 1, 2, 3, 4, 5, 6, 12
                    If dTotal > 0 Then
                        ' A positive quantity on a location without stock is shown but locked.
                        If dInventario > 0 Then
                            Editable(txtDatos)
                            chkDatos.Enabled = True
                            bControl = True
                        Else
                            NoEditable(txtDatos)
                            chkDatos.Enabled = False
                        End If
                    Else
                        txtDatos.Text = CStr(0)
                        NoEditable(txtDatos)
                        chkDatos.Enabled = False
                    End If
                Case Else
                    NoEditable(txtDatos)
                    chkDatos.Enabled = False
            End Select
        Next

        ' This runs after every bind, so the button state follows the rows currently in the grid.
        If bControl Then
            cmdRegistraSurtido.Disabled = False
        Else
            cmdRegistraSurtido.Disabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds the shipment and detail to the query and, only when a station is entered, the warehouse
    ''' and station. It then binds the result and lets RecorreGrid set the row states. On a query
    ''' error the previous grid contents stay.
    ''' </summary>
    Private Sub Grid(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class)
        Dim ds As DataSet

        _DetalleTareaSurtido.IDEmbarque = txtEmbarque.Text.Trim()
        _DetalleTareaSurtido.IDDetalleEmbarque = txtDetEmbarque.Text

        ' Without a station, IDBodega is not set on the query here, so the results are not
        ' narrowed to the warehouse.
        If txtIDEstacion.Text <> Nothing Then
            _DetalleTareaSurtido.IDBodega = txtBodegaID.Text
            _DetalleTareaSurtido.IDEstacion = txtIDEstacion.Text
        End If

        ds = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.TareasDeEmbarque)

        If _DetalleTareaSurtido.Err Then
            DisplayError(Me, _DetalleTareaSurtido.ErrorStr, False)
        Else
            ' RecorreGrid must run after DataBind, because it works on the freshly created row
            ' controls.
            DGDatos.DataSource = ds
            DGDatos.DataBind()
            RecorreGrid()
        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Uses the last sort stored in ViewState if any. Otherwise it sorts by the location's sector,
    ''' aisle, side, X and Y, then by product and task, all ascending.
    ''' </summary>
    Private Sub refreshGrid()
        Dim objDetalleTareaSurtido As New DetalleTareaSurtido_Class

        objDetalleTareaSurtido.CampoOrdena = "U.IDSector,U.IDPasillo,U.IDLado,U.Posx,U.PosY,DTS.IDProducto,DTS.IDTarea"
        ' lblSort takes the default order only when no sort was ever clicked, so a later click on
        ' the same expression toggles from it.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objDetalleTareaSurtido.CampoOrdena
        objDetalleTareaSurtido.TipoOrdena = "ASC"
        ' CampoOrdena and TipoOrdena are stored together by refreshGrid(String), so both are
        ' present whenever CampoOrdena is.
        If ViewState("CampoOrdena") IsNot Nothing Then
            objDetalleTareaSurtido.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objDetalleTareaSurtido.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(objDetalleTareaSurtido)

        objDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Applies a sort clicked in the grid. A second click on the same expression switches to
    ''' descending, and a third switches back to ascending. Example: IDProducto gives ASC, then DESC
    ''' with lblSort cleared, then ASC again.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objDetalleTareaSurtido As New DetalleTareaSurtido_Class

        ' Only IDProducto is qualified with the table alias DTS. Other expressions are used as
        ' they arrive.
        Select Case _CampoOrdena
            Case "IDProducto"
                objDetalleTareaSurtido.CampoOrdena = "DTS.IDProducto"
            Case Else
                objDetalleTareaSurtido.CampoOrdena = _CampoOrdena
        End Select

        ' The comparison uses the raw expression, which is also what lblSort stores, not the
        ' qualified one.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objDetalleTareaSurtido.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objDetalleTareaSurtido.TipoOrdena = "ASC"
        End If
        ' Stored so that the refreshes after a pick, a close or a filter keep the user's sort.
        ViewState("CampoOrdena") = objDetalleTareaSurtido.CampoOrdena
        ViewState("TipoOrdena") = objDetalleTareaSurtido.TipoOrdena
        Grid(objDetalleTareaSurtido)

        objDetalleTareaSurtido = Nothing
    End Sub

    ''' <summary>
    ''' Shows the station's name when a station ID is entered, then rebinds with the station filter
    ''' that Grid applies. CInt and CLng fail on non-numeric IDs.
    ''' </summary>
    Private Sub AplicaFiltro()
        If txtIDEstacion.Text <> Nothing Then
            txtNombreEstacion.Text = Estacion_Class.readIndex(CLng(txtBodegaID.Text), CInt(txtIDEstacion.Text))
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Loads the grouping and load-sequence combos, then binds the grid. A failure in either combo
    ''' leaves the grid unbound on the first load.
    ''' </summary>
    Private Sub LlenaCombos()
        Dim objTipoAgrupacion As New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
        Dim objTipoSecuenciaCarga As New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)

        objTipoAgrupacion.CargaComboDB(ddlTipoAgrupacion)
        If objTipoAgrupacion.Err Then
            DisplayError(Me, objTipoAgrupacion.ErrorStr, False)
        Else
            ' The second combo is loaded only when the first one loaded.
            objTipoSecuenciaCarga.CargaComboDB(ddlTipoSecuenciaCarga)
            If objTipoSecuenciaCarga.Err Then
                DisplayError(Me, objTipoSecuenciaCarga.ErrorStr, False)
            Else
                refreshGrid()
            End If
        End If

        objTipoAgrupacion = Nothing
        objTipoSecuenciaCarga = Nothing
    End Sub

    ''' <summary>
    ''' Checks the dock for the user, warehouse, shipment and detail through
    ''' ColaTarea_Class.ValidaAnden. Only when it passes does the first load continue to the combos
    ''' and the grid.
    ''' </summary>
    Private Sub ValidaAnden()
        Dim objTareaNomina As New ColaTarea_Class
        Dim IDUsuario As String = User.Identity.Name()
        Dim IDBodega As Long = CLng(txtBodegaID.Text.Trim())
        Dim IDAnden As Integer = CInt(txtAndenID.Text.Trim())
        Dim IDEmbarque As String = txtEmbarque.Text.Trim()
        Dim IDDetalleEmbarque As Integer = txtDetEmbarque.Text

        ' IDBodega is held as Long but passed narrowed with CInt.
        objTareaNomina.ValidaAnden(IDUsuario, CInt(IDBodega), IDAnden, IDEmbarque, IDDetalleEmbarque)

        If objTareaNomina.Err Then
            DisplayError(Me, objTareaNomina.ErrorStr, False)
        Else
            LlenaCombos()
        End If

        objTareaNomina = Nothing
    End Sub

    ''' <summary>
    ''' Loads the detail's weight, volume, transport type and unit, and dock into the form, then
    ''' validates the dock. The dock ID it writes is what SurtidoTarea and ValidaAnden read back
    ''' later.
    ''' </summary>
    Private Sub DatosEmbarque()
        Dim objDetalleEmbarque As New DetalleEmbarque_Class

        objDetalleEmbarque.IDEmbarque = txtEmbarque.Text.Trim()
        objDetalleEmbarque.IDDetalleEmbarque = txtDetEmbarque.Text
        objDetalleEmbarque.SeleccionaProceso()

        If objDetalleEmbarque.Err Then
            DisplayError(Me, objDetalleEmbarque.ErrorStr, False)
        Else
            ' IIf evaluates both branches, and a value equal to Nothing (0 for numbers) becomes an
            ' empty box. Example: a weight of 0 shows nothing rather than "0".
            txtPeso.Text = CStr(IIf(objDetalleEmbarque.Peso = Nothing, Nothing, objDetalleEmbarque.Peso))
            txtVolumen.Text = CStr(IIf(objDetalleEmbarque.Volumen = Nothing, Nothing, objDetalleEmbarque.Volumen))
            txtTipoUnidadID.Text = CStr(IIf(objDetalleEmbarque.IDTipoTransporte = Nothing, Nothing, objDetalleEmbarque.IDTipoTransporte))
            txtTipoUnidadDesc.Text = objDetalleEmbarque.NombreTipoTransporte
            txtUnidadID.Text = CStr(IIf(objDetalleEmbarque.IDUnidadTransporte = Nothing, Nothing, objDetalleEmbarque.IDUnidadTransporte))
            txtUnidadDesc.Text = objDetalleEmbarque.NombreUnidadTransporte
            txtAndenID.Text = CStr(IIf(objDetalleEmbarque.IDAnden = Nothing, Nothing, objDetalleEmbarque.IDAnden))
            txtAndenDesc.Text = objDetalleEmbarque.NombreAnden

            ValidaAnden()
        End If

        objDetalleEmbarque = Nothing
    End Sub

    ''' <summary>
    ''' For a shipment without a transport unit, hides the weight, volume and transport labels and
    ''' passes 1, 1 to CambioTamano for the four transport boxes. Other types leave the form as it
    ''' is.
    ''' </summary>
    Private Sub ValidaTipoEmbarque()
        ' CInt raises an InvalidCastException when the type box is not numeric.
        If CInt(txtIDTipoEmbarque.Text) = TipoEmbarque.SinUnidad Then
            lblPesoVolumen.Visible = False
            txtPeso.Visible = False
            lblDiagonal.Visible = False
            txtVolumen.Visible = False
            lblTipoTransporte.Visible = False
            CambioTamano(txtTipoUnidadID, 1, 1)
            CambioTamano(txtTipoUnidadDesc, 1, 1)
            lblUnidadTransporte.Visible = False
            CambioTamano(txtUnidadID, 1, 1)
            CambioTamano(txtUnidadDesc, 1, 1)
        End If
    End Sub

    ''' <summary>
    ''' Runs only on the first load. It copies the query-string parameters into the form, resolves
    ''' the type and warehouse names, adjusts the form for the shipment type, and starts the data
    ''' loading chain.
    ''' </summary>
    Private Sub InicializaForma()
        txtConfirma.Text = "NO"
        ' A missing embarqueID raises NullReferenceException at Trim, and missing or non-numeric
        ' numeric parameters raise InvalidCastException from CLng or CInt.
        txtEmbarque.Text = Page.Request.QueryString.Get("embarqueID").Trim()
        txtDetEmbarque.Text = CLng(Page.Request.QueryString.Get("detalleEmbarqueID"))
        txtIDTipoEmbarque.Text = CInt(Page.Request.QueryString.Get("tipoEmbarqueID"))
        txtNombreTipoEmbarque.Text = EntidadC_Class.readIndex(CInt(txtIDTipoEmbarque.Text), EntidadC_Class.Entidad.TipoEmbarque)
        txtBodegaID.Text = CLng(Page.Request.QueryString.Get("BodegaID"))
        txtBodegaDesc.Text = Bodega_Class.readIndex(CLng(Page.Request.QueryString.Get("BodegaID")))
        ' The type must be adjusted before DatosEmbarque, which goes on to validate the dock and
        ' bind the grid.
        ValidaTipoEmbarque()
        DatosEmbarque()
    End Sub

    ''' <summary>
    ''' Runs on every request before anything else. The user and the role from Session must pass the
    ''' listing, picking, output-module and supervisor checks, or the request is redirected to the
    ''' invalid-access page.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim objSeguridad As New Seguridad_Class

        ' On postbacks EliminaCookie is called before the permission check.
        If Page.IsPostBack Then objSeguridad.EliminaCookie(Me.Page)
        If Not objSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), Seguridad_Class.TipoPermiso.Lista, Seguridad_Class.TipoPermiso.Surtido, Seguridad_Class.Modulo.Salida, Seguridad_Class.TipoPermiso.Supervisor) Then
            ' Response.Redirect with only a URL ends the response, so none of the page logic runs
            ' for a user without permission.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        objSeguridad = Nothing
    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Permissions are checked first on every request. The first load initializes the form, and
    ''' later postbacks only handle a confirmed close here, leaving the other actions to their own
    ''' event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        ' lblUsuario is written only once and then kept in ViewState, so CierreEmbarque uses the
        ' name captured on the first load.
        If Not Page.IsPostBack() Then
            lblUsuario.Text = User.Identity.Name()
            InicializaForma()
        Else
            ' txtConfirma is set to NO on the first load and after each close. A postback that
            ' arrives with SI closes the task held in txtIDTarea.
            If txtConfirma.Text = "SI" Then
                txtConfirma.Text = "NO"
                CierraSurtido()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the clicked column's sort expression to the overload that toggles the order.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub


    ''' <summary>
    ''' Writes the number of bound rows in the footer, since the footer is created after all item
    ''' rows.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(1).Text = "Registros:"
                ' Items holds only the data rows, so the header and footer are not counted.
                e.Item.Cells(3).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' The equipment is reserved before any row is processed and released in Finally even if a
    ''' conversion or call throws. The release also triggers the shipment close check.
    ''' </summary>
    Private Sub cmdRegistraSurtido_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegistraSurtido.ServerClick
        If ApartaEquipo() Then
            Try
                ControlaSurtido()
            Finally
                LiberaEquipo()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The grid's delete command asks to close a product's picking. Only rows whose first cell is
    ''' SI go on to confirmation. The others get a message that closing applies only to weighed
    ''' products.
    ''' </summary>
    Private Sub DGDatos_DeleteCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridCommandEventArgs) Handles DGDatos.DeleteCommand
        Dim msg As String

        ' The task and product are stored in hidden boxes because the actual cancellation happens
        ' on the later postback that confirms it.
        If e.Item.Cells(0).Text = "SI" Then
            txtIDTarea.Text = e.Item.Cells(2).Text
            txtIDProducto.Text = e.Item.Cells(3).Text
            ConfirmarCierre()
        Else
            msg = "El cierre del surtido de un producto solo es para productos que se pesan"
            DisplayMsg(Me, "Surtido de producto", msg, False)
        End If
    End Sub

    ''' <summary>
    ''' Applies the station filter and rebinds the grid with the current sort.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        AplicaFiltro()
    End Sub
#End Region

End Class
