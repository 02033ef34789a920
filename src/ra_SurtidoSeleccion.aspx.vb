' Runs a step-by-step picking workflow for a handheld device: reserve equipment, choose a
' destination, confirm a master label, scan a location, choose a product or pallet, enter a
' quantity and record the pick in an outbound document. Everything that must survive between
' requests is kept in per-user variables through VariablesRF_Class. The key variables are
' "FormaActual" (the step to show), "URL" (the page that owns the workflow) and document data such
' as "IDDocumentoSalida", "IDDetalleSalida", "Peso" and "Volumen". A button handler first checks
' with _ValidaForma that the stored step matches its own form, then runs validations that put
' errors in lblErrorMsg and return a Boolean. It then stores the next step name and shows that
' step through _ActivaForma. The pick itself runs in _SurteProducto, which chains product
' selection, document and detail creation and the equipment link on one transaction object, then
' commits or rolls back.
Option Explicit On
Imports System.Web.UI.MobileControls


''' <summary>
''' Form fields hold nothing across requests, so any value a later step needs must be written with
''' VarRF.Escribe. The next postback reads it back with ObtieneValor or SeleccionaProceso.
''' </summary>
Public Class ra_SurtidoSeleccion
    Inherits System.Web.UI.MobileControls.MobilePage
    'Selecciona producto para surtir por ubicacion.
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Page_Load creates these three commands on every request. The matching addCommand handlers
    ''' add each one to its ObjectList only when the list has no command with that name yet. Each
    ''' list therefore offers a single "Seleccionar" command, and the olXxx_command handlers test
    ''' for that name.
    ''' </summary>
    Public cmdSelDestinosVista As ObjectListCommand
    Public cmdSelProductosVista As ObjectListCommand
    Public cmdSelConjuntosVista As ObjectListCommand
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The only member, 1, is passed as the back-order mode to both CreaDocumentoSalida and
    ''' CreaDetalleSalida.
    ''' </summary>
    Private Enum TipoBackOrder
        PedidosCompletos = 1
    End Enum
    ''' <summary>
    ''' _ValidaUbicacion compares this with Ubicacion.IDBloqueo. Any location whose block id is not
    ''' 1 is rejected as blocked.
    ''' </summary>
    Private Enum Bloqueo
        SinBloqueo = 1
    End Enum
    'Nombre: CadenaDeFlujo
    'Proposito: Obtiene las varibles enviadas por el control que regresan un valor
    '           al hacer un post back
    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim PrmInf As String = Nothing
        Dim pos As Integer
        Dim cadena As String = Nothing

        ' Reads the request parameter keys in order and appends every key that starts with "_ctl"
        ' (InStr returns 1 only for a prefix match). It stops after the last key or right after it
        ' reads "ASP.NET_SessionId". For example, keys "_ctl0", "txt", "_ctl3" give "_ctl0_ctl3".
        ' If no key matches, the result stays Nothing.
        Do
            PrmInf = Page.Request.Params.Keys(i)
            pos = InStr(PrmInf, "_ctl")
            If pos = 1 Then
                cadena &= PrmInf
            End If
            i += 1
        Loop Until i >= Page.Request.Params.Count Or PrmInf = "ASP.NET_SessionId"

        Return cadena
    End Function

    ''' <summary>
    ''' Calls rollback on the late-bound transaction object and drops any exception, including the
    ''' one raised when the object is Nothing. Callers can therefore use it on any failure path
    ''' without another try block.
    ''' </summary>
    Private Sub _Rollback(ByVal TransaccionDB As Object)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim e As Exception

        'Rollback a la transaccion
        Try
            TransaccionDB.rollback()

        Catch e
        End Try
    End Sub
    ''' <summary>
    ''' Commits the shared transaction. The Boolean result comes from the object's Err flag, read in
    ''' Finally, and not from whether commit threw. When Err is set, the work is rolled back and
    ''' lblErrorMsg gets ErrorStr, replacing any exception message written in Catch.
    ''' </summary>
    Private Function _Procesa(ByVal TransaccionDB As Object) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim e As Exception
        Dim retval As Object = False

        Try
            TransaccionDB.commit()

        Catch e
            lblErrorMsg.Text = e.Message
        Finally
            If TransaccionDB.Err Then
                'No se surtio ninguna unidad del detalle SE HACE ROLLBACK
                _Rollback(TransaccionDB)
                lblErrorMsg.Text = TransaccionDB.ErrorStr
            Else
                retval = True

            End If
        End Try

        Return retval
    End Function
    ''' <summary>
    ''' Releases the equipment stored in "IDEquipo" for this user. The cancel-destination and exit
    ''' handlers call it so that the reservation made by _ValidaEquipo does not outlive the
    ''' session's workflow.
    ''' </summary>
    Private Sub _LiberaEquipo()
        Dim VarRF As New VariablesRF_Class
        Dim Equpo As New Equipo_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        Equpo.IDEquipo = CType(VarRF.ObtieneValor(IDUsuario, "IDEquipo"), Integer)

        Equpo.Libera(CStr(Equpo.IDEquipo), IDUsuario)
        VarRF = Nothing

    End Sub
    ''' <summary>
    ''' Adds the just-committed pick to the running weight and volume of the open document. It reads
    ''' the stored "Cantidad", "Peso" and "Volumen", loads the product, adds Cantidad times unit
    ''' weight and volume, and writes both totals back. _SurteProducto calls it only after a
    ''' successful commit, so the totals track committed picks.
    ''' </summary>
    Private Function _ObtienePeso()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Integer = 0
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim Cantidad As Double
        Dim Peso As Double
        Dim Volumen As Double
        Dim TotalPeso As Double
        Dim TotalVolumen As Double
        Dim PesoTotal As Double
        Dim VolumenTotal As Double


        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))
        Cantidad = CDbl(VarRF.ObtieneValor(IDUsuario, "Cantidad"))
        Peso = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Peso"), Nothing, VarRF.ObtieneValor(IDUsuario, "Peso")))
        Volumen = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Volumen"), Nothing, VarRF.ObtieneValor(IDUsuario, "Volumen")))
        Producto.IDCompania = IDCompania
        Producto.IDProducto = IDProducto
        Producto.SeleccionaProceso()
        If Not Producto.Err Then
            'Asigna el valor del peso del producto
            PesoTotal = Producto.Peso
            VolumenTotal = Producto.Volumen
            ' Worked example: Cantidad 12, product Peso 0.5 and Volumen 0.002 give TotalPeso 6 and
            ' TotalVolumen 0.024, so a stored Peso of 10 becomes 16. If the product weight is 0,
            ' TotalPeso is 0, and the next line then also adds no volume.
            TotalPeso = CDbl(Cantidad * IIf(PesoTotal = 0, 0, PesoTotal))
            TotalVolumen = CDbl(Cantidad * IIf(TotalPeso = 0, 0, VolumenTotal))
            Peso += TotalPeso
            Volumen += TotalVolumen

            VarRF.Escribe(IDUsuario, "Peso", CStr(Peso))
            VarRF.Escribe(IDUsuario, "Volumen", CStr(Volumen))
        Else
            lblErrorMsg.Text = Producto.ErrorStr
        End If
        Producto = Nothing
        VarRF = Nothing
        Return Retval <> 0
    End Function
    ''' <summary>
    ''' Links the reserved equipment to the new outbound document. It uses the transaction's command
    ''' object, so the insert commits or rolls back together with the document. _SurteProducto calls
    ''' it only on the branch that has just created the document.
    ''' </summary>
    Private Function _EquipoDocumentoSalida(ByVal _TransaccionDB As Object)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim EquipoDoc As New EquipoDoctoSalida_Class
        Dim Retval As Boolean = False
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDEquipo As Integer
        Dim IDDocumentoSalida As String

        IDEquipo = CInt(VarRF.ObtieneValor(IDUsuario, "IDEquipo"))
        IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))

        EquipoDoc.Comando = _TransaccionDB.cmd
        EquipoDoc.IDEquipo = IDEquipo
        EquipoDoc.IDDocumentoSalida = IDDocumentoSalida
        EquipoDoc.Agrega()
        If Not EquipoDoc.Err Then
            Retval = True
        Else
            lblErrorMsg.Text = EquipoDoc.ErrorStr
        End If
        Return Retval
    End Function

    ''' <summary>
    ''' Adds one detail line to a document. Picking mark "S", lock type "LoteInterno", back-order
    ''' mode PedidosCompletos, the lot returned by the selection step and the stored master label
    ''' are passed with the line. On success the line number is stored in "IDDetalleSalida", where
    ''' _RevisaDetalleSalida reads it to number the next line.
    ''' </summary>
    Private Function _CreaDetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDTipoSalida As Integer, ByVal _IDDetalleSalida As Long, ByVal _LoteInterno As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleSalida)

        Dim IDCompania As Long
        Dim IDProducto As String
        Dim Surtido As String = "S"
        Dim PrecioUnitario As Double
        Dim EtiquetaMaestra As String
        Dim TipoBloqueo As String = "LoteInterno"
        ' This local shadows the page's TipoBackOrder enum; so the enum is named through the page class.
        Dim TipoBackOrder As Integer = ra_SurtidoSeleccion.TipoBackOrder.PedidosCompletos

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        EtiquetaMaestra = VarRF.ObtieneValor(IDUsuario, "EtiquetaMaestra")
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))
        PrecioUnitario = CDbl(VarRF.ObtieneValor(IDUsuario, "Cantidad"))

        ' The trailing empty arguments leave those optional parameters of CreaDetalleSalida at
        ' their defaults. EtiquetaMaestra is passed by position after them.
        Salida.CreaDetalleSalida(_IDDocumentoSalida, _IDTipoSalida, _IDDetalleSalida, IDCompania, IDProducto, Surtido, PrecioUnitario, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _LoteInterno, TipoBloqueo, TipoBackOrder, , , , EtiquetaMaestra)

        If Not Salida.Err Then
            Retval = True
            VarRF.Escribe(IDUsuario, "IDDetalleSalida", CStr(_IDDetalleSalida))
        Else
            lblErrorMsg.Text = "Hola: " & Salida.ErrorStr
        End If

        Salida = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Counts the detail lines already on the stored document for this product, using the
    ''' transaction's command, then computes the next line number from the stored counter. If the
    ''' count query fails, it returns False and leaves _IDDetalleSalida untouched, so _SurteProducto
    ''' rolls back.
    ''' </summary>
    Private Function _RevisaDetalleSalida(ByRef _TransaccionDB As Object, ByRef _IDDetalleSalida As Long) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim DetalleSalida As New DetalleSalida_Class
        Dim IDDocumentoSalida As String
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim CantidadPartidas As Long

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        'Validar si hay partidas pendientes por surtir

        IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))

        DetalleSalida.Comando = _TransaccionDB.cmd
        DetalleSalida.IDDocumentoSalida = IDDocumentoSalida
        DetalleSalida.IDCompania = IDCompania
        DetalleSalida.IDProducto = IDProducto
        CantidadPartidas = DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorDocumentoProducto)


        If Not DetalleSalida.Err Then
            ' Both branches produce the same number, the stored "IDDetalleSalida" plus 1 (stored
            ' "4" gives 5). A non-zero count does not change the numbering.
            If CantidadPartidas = 0 Then
                'No existe partida a surtir
                Retval = True
                _IDDetalleSalida = CLng(VarRF.ObtieneValor(IDUsuario, "IDDetalleSalida"))
                _IDDetalleSalida += 1
            Else
                'Definir partida a surtir
                Retval = True
                _IDDetalleSalida = CLng(VarRF.ObtieneValor(IDUsuario, "IDDetalleSalida"))
                _IDDetalleSalida += 1
            End If
        Else
            lblErrorMsg.Text = DetalleSalida.ErrorStr
        End If

        DetalleSalida = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Creates the document header from the stored warehouse, company, destination and exit type,
    ''' stores the new document id in "IDDocumentoSalida", then adds the first detail line. The
    ''' header and line go through the same transaction object, so a failure in either is undone by
    ''' _SurteProducto's rollback.
    ''' </summary>
    Private Function _CreaDocumentoSalida(ByVal _IDDetalleSalida As Long, ByVal _LoteInterno As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
        Dim IDBodega, IDCompania As Long
        Dim IDTipoSalida As Integer
        Dim TipoBackOrder As Integer = ra_SurtidoSeleccion.TipoBackOrder.PedidosCompletos
        Dim IDDestino As String
        Dim IDDocumentoSalida As String

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False


        IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDDestino = Trim(VarRF.ObtieneValor(IDUsuario, "IDDestino"))
        IDTipoSalida = CInt(VarRF.ObtieneValor(IDUsuario, "IDTipoSalida"))

        ' IDDocumentoSalida is handed in empty. The value it holds afterwards is what gets stored
        ' and used as the document id for the first detail line.
        Salida.CreaDocumentoSalida(IDBodega, IDCompania, IDTipoSalida, IDDestino, TipoBackOrder,
                                        IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB,
                                        , , , )

        If Not Salida.Err Then
            VarRF.Escribe(IDUsuario, "IDDocumentoSalida", IDDocumentoSalida)

            If _CreaDetalleSalida(IDDocumentoSalida, IDTipoSalida, _IDDetalleSalida, _LoteInterno, _InicioTransaccion, _FinTransaccion, _TransaccionDB) Then
                Retval = True
            End If
        Else
            lblErrorMsg.Text = Salida.ErrorStr
        End If

        Salida = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Looks up the picking configuration for the stored warehouse, company and exit type. It
    ''' allows a new document only when CreaDocumentoAutomatico is exactly "SI". _SurteProducto
    ''' checks this only when no document is open yet.
    ''' </summary>
    Private Function _DatosConfiguracionSurtido() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim ConfigBodegaCia As New ConfiguracionSurtido_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False
        Dim IDBodega As Long
        Dim IDCompania As Long
        Dim IDTipoSalida As Integer

        IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDTipoSalida = CInt(VarRF.ObtieneValor(IDUsuario, "IDTipoSalida"))

        ConfigBodegaCia.IDBodega = IDBodega
        ConfigBodegaCia.IDCompania = IDCompania
        ConfigBodegaCia.IDTipoSalida = IDTipoSalida

        ConfigBodegaCia.SeleccionaProceso()

        If Not ConfigBodegaCia.Err Then

            ' The comparison is exact and case-sensitive, so "si" or "SI " refuse document
            ' creation with the message below.
            If ConfigBodegaCia.CreaDocumentoAutomatico = "SI" Then
                Retval = True
            Else
                lblErrorMsg.Text = "El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor"
            End If
        Else
            lblErrorMsg.Text = ConfigBodegaCia.ErrorStr
        End If

        ConfigBodegaCia = Nothing

        Return Retval
    End Function
 
    ''' <summary>
    ''' Runs the stock selection for the stored location, product, quantity, equipment and exit
    ''' type, and for the pallet when one was chosen. The session "Rol" is passed as the acting
    ''' role. The transaction object and the lot are passed by reference, and the later steps of
    ''' _SurteProducto use what comes back.
    ''' </summary>
    Private Function _SeleccionaProducto(ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _LoteInterno As String, ByRef _TransaccionDB As Object) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Surtido As New SalidaSeleccion_Class
        Dim IDBodega, IDUbicacion, IDCompania As Long
        Dim IDProducto As String
        Dim Cantidad As Double

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDUsuarioActual As Integer = CInt(Me.Session.Item("Rol"))
        Dim IDEquipo As Integer
        Dim IDTipoSalida As Integer
        Dim TipoBloqueo As String = "LoteInterno"
        Dim Retval As Boolean = False
        Dim IDConjunto As String

        IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))
        Cantidad = CDbl(VarRF.ObtieneValor(IDUsuario, "Cantidad"))
        IDEquipo = CInt(VarRF.ObtieneValor(IDUsuario, "IDEquipo"))
        IDTipoSalida = CInt(VarRF.ObtieneValor(IDUsuario, "IDTipoSalida"))
        IDConjunto = VarRF.ObtieneValor(IDUsuario, "IDConjunto")

        ' With "SI" as the start flag from _SurteProducto, this is the first step of the pick.
        ' Every later step is called with "NO" for both flags so that they run inside the same
        ' open transaction.
        Surtido.SeleccionProducto(IDBodega, IDUbicacion, IDCompania, IDProducto, Cantidad, IDUsuario, IDEquipo, IDUsuarioActual, IDTipoSalida, _InicioTransaccion, _FinTransaccion, _LoteInterno, _TransaccionDB, TipoBloqueo, , , , IDConjunto)
        If Not Surtido.Err Then
            Retval = True
        Else
            lblErrorMsg.Text = Surtido.ErrorStr
        End If
        Surtido = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Makes sure "IDTipoSalida" is set before a pick. When it is 0, the value is taken from the
    ''' warehouse-company configuration's IDSurtidoSeleccion and stored, so the lookup runs once per
    ''' workflow. A configured value of 0 is reported as missing configuration.
    ''' </summary>
    Private Function _DatosConfiguracionBodegaCompania() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim ConfigBodegaCia As New ConfiguracionBodegaCompania_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False
        Dim IDBodega As Long
        Dim IDCompania As Long
        Dim IDTipoSalida As Integer

        IDTipoSalida = CInt(VarRF.ObtieneValor(IDUsuario, "IDTipoSalida"))

        ' A non-zero stored exit type is accepted as is, without checking the configuration again.
        If IDTipoSalida = 0 Then

            IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
            IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))

            ConfigBodegaCia.IDBodega = IDBodega
            ConfigBodegaCia.IDCompania = IDCompania

            ConfigBodegaCia.SeleccionaProceso()

            If Not ConfigBodegaCia.Err Then
                IDTipoSalida = ConfigBodegaCia.IDSurtidoSeleccion
                If IDTipoSalida <> 0 Then
                    Retval = True
                    'Asigna el valor del tipo salida
                    VarRF.Escribe(IDUsuario, "IDTipoSalida", CStr(IDTipoSalida))
                Else
                    lblErrorMsg.Text = "Falta el valor de surtido seleccion en configuracion bodega compania"
                End If

            Else
                lblErrorMsg.Text = ConfigBodegaCia.ErrorStr
            End If

        Else
            Retval = True
        End If

        VarRF = Nothing

        Return Retval
    End Function
    Private Function _SurteProducto() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDDocumentoSalida As String
        Dim IDDetalleSalida As Long
        Dim IDTipoSalida As Integer
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        ' Only the selection step gets "SI" as the start flag. The flags are reset to "NO" below
        ' before the document steps, and none of them passes an end flag of "SI", so committing is
        ' left to _Procesa.
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim LoteInterno As String
        Dim Retval As Boolean = False

        Try
            If _DatosConfiguracionBodegaCompania() Then
                If _SeleccionaProducto(InicioTransaccion, FinTransaccion, LoteInterno, TransaccionDB) Then
                    ' An empty stored document id (VB treats "" and Nothing as equal here) means
                    ' no document is open. Worked trace: the first pick creates the document with
                    ' detail 1 and stores IDDetalleSalida 1, and the second pick finds the id and
                    ' gets detail 2 from _RevisaDetalleSalida.
                    IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
                    'revisar si existe un documento activo 
                    If IDDocumentoSalida = Nothing Then
                        InicioTransaccion = "NO"
                        FinTransaccion = "NO"
                        IDDetalleSalida = 1
                        If _DatosConfiguracionSurtido() Then
                            If _CreaDocumentoSalida(IDDetalleSalida, LoteInterno, InicioTransaccion, FinTransaccion, TransaccionDB) Then
                                If CBool(_EquipoDocumentoSalida(TransaccionDB)) Then
                                    Retval = True
                                End If
                            End If
                        End If
                    Else
                        If _RevisaDetalleSalida(TransaccionDB, IDDetalleSalida) Then
                            InicioTransaccion = "NO"
                            FinTransaccion = "NO"
                            IDTipoSalida = CInt(VarRF.ObtieneValor(IDUsuario, "IDTipoSalida"))
                            If _CreaDetalleSalida(IDDocumentoSalida, IDTipoSalida, IDDetalleSalida, LoteInterno, InicioTransaccion, FinTransaccion, TransaccionDB) Then
                                Retval = True
                            End If
                        End If
                    End If
                End If
                ' Retval is True here only if every step of the chosen branch succeeded. Otherwise
                ' nothing is committed and the selection made inside the transaction is rolled
                ' back. When _DatosConfiguracionBodegaCompania fails, no transaction was started
                ' and this block is skipped.
                If Retval Then
                    If _Procesa(TransaccionDB) Then
                        If CBool(_ObtienePeso()) Then
                            Retval = True
                        End If
                    Else
                        Retval = False
                    End If
                Else
                    _Rollback(TransaccionDB)
                End If
            End If
        Catch ex As Exception
            ' Any exception in the chain rolls back whatever the transaction object holds.
            ' _Rollback tolerates an object that was never set.
            _Rollback(TransaccionDB)
        End Try
        VarRF = Nothing

        Return Retval
    End Function

#Region "General"
#Region "Propiedades"
    'Nombre: CoordenadasUbicacion
    'Proposito: Muestra un mensje con los datos de la ubicacion

    Private Function _CoordenadasUbicacion() As String
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDBodega As Long
        Dim ResStr As String

        ' Both operands of this And are evaluated. The warehouse must be stored and non-empty
        ' before the location can be looked up.
        VarRF.SeleccionaProceso(IDUsuario, "IDBodega")
        If Not VarRF.Err And VarRF.Valor <> Nothing Then
            IDBodega = CLng(VarRF.Valor)
            Ubicacion.IDBodega = CInt(IDBodega)
            Ubicacion.IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))
            Ubicacion.SeleccionaProceso()

            If Not Ubicacion.Err Then
                ' Builds a one-line description such as "1050: S=2,P=A,L=1,X=3,Y=4" from location
                ' id, sector, aisle, side and X/Y position. On any failure the result stays
                ' Nothing and lblErrorMsg is set, which _ActivafrmSeleccionProducto checks right
                ' after calling this.
                ResStr = Ubicacion.IDUbicacion.ToString _
                & ": S=" & Ubicacion.IDSector.ToString _
                & ",P="
                ResStr = ResStr & Ubicacion.IDPasillo & ",L=" _
                & Ubicacion.IDLado.ToString _
                & ",X="

                ResStr = ResStr & Ubicacion.PosX.ToString _
                 & ",Y=" & Ubicacion.PosY.ToString
            Else
                lblErrorMsg.Text = Ubicacion.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Ubicacion = Nothing
        VarRF = Nothing

        Return ResStr
    End Function

    ''' <summary>
    ''' Lists the pallets available at the stored location IDUbicacion, for the company in Session
    ''' "Cia". An empty result is reported as no stock at the location. The DataSet is disposed only
    ''' after DataBind has built the list items.
    ''' </summary>
    Private Function _CargaConjuntos() As Boolean
        Dim olConjunto As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionConjuntoVista.Content.FindControl("olConjuntosVista"), System.Web.UI.MobileControls.ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim dsConjunto As DataSet
        Dim IDBodega As Long
        Dim Retval As Boolean = False


        VarRF.SeleccionaProceso(IDUsuario, "IDBodega")
        If Not VarRF.Err And VarRF.Valor <> Nothing Then
            IDBodega = CLng(VarRF.Valor)
            Conjunto.IDBodega = CInt(IDBodega)
            Conjunto.IDCompania = CInt(Me.Session.Item("Cia"))
            Conjunto.IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))
            Try
                dsConjunto = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadConjuntoParaSurtir)
                If Not Conjunto.Err Then
                    If dsConjunto.Tables(0).Rows.Count > 0 Then
                        olConjunto.DataSource = dsConjunto
                        olConjunto.DataBind()
                        Retval = True

                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = Conjunto.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Conjunto = Nothing
        VarRF = Nothing
        If dsConjunto IsNot Nothing Then
            dsConjunto.Dispose()
            dsConjunto = Nothing
        End If
        Return Retval
    End Function

    ''' <summary>
    ''' Works like _CargaConjuntos but uses the product query. The bound rows feed olProductosVista,
    ''' whose command handler reads column 1 of the chosen row as the product code. The DataSet is
    ''' disposed only after DataBind has copied the data into list items.
    ''' </summary>
    Private Function _CargaProductos() As Boolean
        Dim olProducto As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), System.Web.UI.MobileControls.ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Producto As New Conjunto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim dsProducto As DataSet
        Dim IDBodega As Long
        Dim Retval As Boolean = False


        VarRF.SeleccionaProceso(IDUsuario, "IDBodega")
        If Not VarRF.Err And VarRF.Valor <> Nothing Then
            IDBodega = CLng(VarRF.Valor)
            Producto.IDBodega = CInt(IDBodega)
            Producto.IDCompania = CInt(Me.Session.Item("Cia"))
            Producto.IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))
            Try
                dsProducto = Producto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadProductoParaSurtir)
                If Not Producto.Err Then
                    If dsProducto.Tables(0).Rows.Count > 0 Then
                        olProducto.DataSource = dsProducto
                        olProducto.DataBind()
                        Retval = True

                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = Producto.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        Producto = Nothing
        VarRF = Nothing
        If dsProducto IsNot Nothing Then
            dsProducto.Dispose()
            dsProducto = Nothing
        End If
        Return Retval
    End Function

    ''' <summary>
    ''' Searches destinations by the trimmed text typed on frmBuscaDestino and binds the hits to
    ''' olDestinosVista. An empty result is reported as no matching destination, and
    ''' _ActivafrmSeleccionDestinoVista then shows the error form instead of the list.
    ''' </summary>
    Private Function _CargaDestinos() As Boolean
        Dim txtNombreDestino As TextBox = CType(PanelBuscaDestino.Content.FindControl("txtNombreDestino"), TextBox)
        Dim olDestinos As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionDestinoVista.Content.FindControl("olDestinosVista"), System.Web.UI.MobileControls.ObjectList)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Destino As New Destino_Class
        Dim dsDestinos As DataSet
        Dim Retval As Boolean = False

        Destino.ValorBusca = Trim(txtNombreDestino.Text)

        Try
            dsDestinos = Destino.SeleccionaBuscaRF

            If Not Destino.Err Then
                If dsDestinos.Tables(0).Rows.Count > 0 Then
                    olDestinos.DataSource = dsDestinos
                    olDestinos.DataBind()
                    Retval = True

                Else
                    lblErrorMsg.Text = "No existen destinos con el nombre indicado"
                End If
            Else
                lblErrorMsg.Text = Destino.ErrorStr
            End If

        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
        End Try

        Destino = Nothing

        If dsDestinos IsNot Nothing Then
            dsDestinos.Dispose()
            dsDestinos = Nothing
        End If

        Return Retval
    End Function
#End Region
#Region "Validaciones"
    ''' <summary>
    ''' Rejects a quantity larger than the chosen pallet's quantity. Equal is allowed: with a pallet
    ''' of 40 units, 40 passes and 48 fails. The quantity arrives already multiplied by the
    ''' conversion factor in _ValidaCantidad.
    ''' </summary>
    Private Function _ValidaCantidadXConjunto(ByVal _IDConjunto As String, ByVal _Cantidad As Double) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim CantidadConjunto As Double
        Dim Retval As Boolean = False

        Conjunto.IDConjunto = _IDConjunto
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If Not Conjunto.Err Then
            CantidadConjunto = Conjunto.Cantidad
            If _Cantidad <= CantidadConjunto Then
                Retval = True
            Else
                lblErrorMsg.Text = "La cantidad es mayor a la del pallet seleccionado"
            End If
        Else
            lblErrorMsg.Text = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
        Return Retval

    End Function
    ''' <summary>
    ''' With no pallet chosen, the limit is the product's total quantity at the stored location,
    ''' counted across pallets. The company used is the one stored by _ValidaProducto.
    ''' </summary>
    Private Function _ValidaCantidadXProducto(ByVal _Cantidad As Double) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDBodega As Long
        Dim IDUbicacion As Long
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim CantidadTotal As Double
        Dim Retval As Boolean = False

        IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))
        IDCompania = CLng(VarRF.ObtieneValor(IDUsuario, "IDCompania"))
        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))

        Conjunto.IDBodega = CInt(IDBodega)
        Conjunto.IDUbicacion = IDUbicacion
        Conjunto.IDCompania = CInt(IDCompania)
        Conjunto.IDProducto = IDProducto

        CantidadTotal = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdCantidad, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not Conjunto.Err Then
            If _Cantidad <= CantidadTotal Then
                Retval = True
            Else
                lblErrorMsg.Text = "La cantidad es mayor a la del total del producto seleccionado"
            End If
        Else
            lblErrorMsg.Text = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
        Return Retval

    End Function
    ''' <summary>
    ''' Chooses the stock limit for the quantity. The stored "IDConjunto" is set only by
    ''' _ValidaConjunto and is cleared each time product selection is shown, so an empty value means
    ''' the product was chosen directly and the per-location total applies.
    ''' </summary>
    Private Function _ValidaCantidadProducto(ByVal _Cantidad As Double) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDConjunto As String
        Dim Retval As Boolean = False
        IDConjunto = Trim(VarRF.ObtieneValor(IDUsuario, "IDConjunto"))
        If IDConjunto = Nothing Then
            Retval = _ValidaCantidadXProducto(_Cantidad)

        Else
            Retval = _ValidaCantidadXConjunto(IDConjunto, _Cantidad)
        End If
        Return Retval
    End Function
    ''' <summary>
    ''' Checks the typed quantity in order: present, numeric, free of commas, greater than zero. It
    ''' then converts it to units with the stored factor, checks it against stock and stores the
    ''' converted value in "Cantidad". Each failure leaves its own message and returns False.
    ''' </summary>
    Private Function _ValidaCantidad() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCantidad As TextBox
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        Dim Cantidad As Double
        Dim Retval As Boolean = False


        txtCantidad = CType(PanelSurtidoSeleccion.Content.FindControl("txtCantidad"), TextBox)

        If Trim(txtCantidad.Text) <> Nothing Then
            If IsNumeric(Trim(txtCantidad.Text)) Then
                ' Text with a comma is refused even when IsNumeric accepts it, so only digits and
                ' a decimal point get through to CDbl.
                If Trim(txtCantidad.Text).IndexOf(",") = -1 Then
                    'Convierte el valor del número a double
                    Cantidad = CDbl(Trim(txtCantidad.Text))

                    If Cantidad > 0 Then
                        Dim FactorConversion As Double
                        ' Worked example: picking in boxes with a stored factor of 12, an entry of
                        ' 3 becomes 36 units. The stock checks and the stored "Cantidad" use 36,
                        ' not 3. Without boxes the factor stored by _ObtieneFactorConversion is
                        ' "1".
                        FactorConversion = CDbl(VarRF.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"))
                        Cantidad = Cantidad * FactorConversion
                        If _ValidaCantidadProducto(Cantidad) Then
                            VarRF.Escribe(IDUsuario, "Cantidad", CStr(Cantidad))
                            Retval = True
                        End If
                    Else
                        lblErrorMsg.Text = "La cantidad del producto debe ser mayor a cero"
                    End If

                Else
                    lblErrorMsg.Text = "La cantidad solo acepta numeros y punto"
                End If
            Else
                lblErrorMsg.Text = "La cantidad debe ser un valor numerico"
            End If

        Else
            lblErrorMsg.Text = "Falta la cantidad"
        End If
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Validates a pallet chosen from the list. It loads the pallet by key, copies its product into
    ''' txtProductoID and runs the normal product validation on it. "IDConjunto" is stored only
    ''' after that passes, so a failed pallet never switches the quantity check to per-pallet mode.
    ''' </summary>
    Private Function _ValidaConjunto(ByVal _IDConjunto As String) As Boolean
        Dim txtProductoID As TextBox
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        txtProductoID = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        If Trim(_IDConjunto) <> Nothing Then
            Conjunto.IDConjunto = Trim(_IDConjunto)
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Not Conjunto.Err Then
                ' _ValidaProducto reads the product code only from this textbox, so it has to be
                ' filled before the call.
                txtProductoID.Text = Conjunto.IDProducto
                If _ValidaProducto() Then
                    Retval = True
                    VarRF.Escribe(IDUsuario, "IDConjunto", Conjunto.IDConjunto)
                End If
            Else
                lblErrorMsg.Text = Conjunto.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta el conjunto"
        End If
        Conjunto = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Accepts a product at the stored location only if two counts are positive. The first counts
    ''' pallets of the product at the location (zero means it is not there). The second uses
    ''' CuentaXUbicProdConjuntos (zero gives the pending-movements message). The company comes from
    ''' session "Cia".
    ''' </summary>
    Private Function _ValidaProductoUbicacion(ByVal _IDProducto As String) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDBodega As Long
        Dim IDUbicacion As Long
        Dim IDCompania As Long
        Dim Cantidad As Long
        Dim Retval As Boolean = False

        IDCompania = CLng(Me.Session.Item("Cia"))
        IDBodega = CLng(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDUbicacion = CLng(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"))

        Conjunto.IDBodega = CInt(IDBodega)
        Conjunto.IDUbicacion = IDUbicacion
        Conjunto.IDCompania = CInt(IDCompania)
        Conjunto.IDProducto = _IDProducto

        Cantidad = CLng(Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionProducto, Conjunto_Class.TipoCuenta.CuentaPallet))

        If Not Conjunto.Err Then
            If Cantidad > 0 Then
                ' This second count is made only after the first found stock. Its own error is
                ' checked separately so that a query failure is not mistaken for a zero.
                Cantidad = CLng(Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaXUbicProdConjuntos, Conjunto_Class.TipoCuenta.CuentaPallet))
                If Not Conjunto.Err Then
                    If Cantidad > 0 Then
                        Retval = True
                    Else
                        lblErrorMsg.Text = "El producto indicado tiene movimientos pendientes"
                    End If
                Else
                    lblErrorMsg.Text = Conjunto.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "El producto indicado no se encuentra en la ubicacion"
            End If
        Else
            lblErrorMsg.Text = Conjunto.ErrorStr
        End If

        Conjunto = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Passes the typed code to Producto.ValidaProducto for the session company. _IDProducto is
    ''' passed on by reference, and _ValidaProducto uses what it holds afterwards as the product id.
    ''' A False result always shows the undefined-product message.
    ''' </summary>
    Private Function _ValidaCodigoProducto(ByRef _IDProducto As String) As Boolean

        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim Producto As New Producto_Class
        Dim IDCompania As Long
        Dim RetVal As Boolean = False

        IDCompania = CLng(Me.Session.Item("Cia"))

        If Producto.ValidaProducto(IDCompania, Trim(txtProductoID.Text), _IDProducto, Nothing) Then
            RetVal = True
        Else
            lblErrorMsg.Text = "El producto indicado no esta definido en el sistema"
        End If

        Return RetVal
    End Function
    ''' <summary>
    ''' Works out and stores "FactorConversionCantidad", the number of units per entered quantity.
    ''' It also stores "UnidadProducto" and "SurtidoConCajas", which the quantity form displays. It
    ''' returns False only when the product's picking criterion cannot be loaded; every other path
    ''' stores some factor.
    ''' </summary>
    Private Function _ObtieneFactorConversion(ByVal Producto As Producto_Class) As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim RetVal As Boolean = False
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim Armado As New Armado_Class
        Dim VarRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class


        Dim dt As DataTable
        Dim dr As DataRow
        Dim Registros As Integer

        RetVal = False

        'Obtiene la forma de surtido que tiene el producto
        CriterioSurtido.IDProducto = Producto.IDProducto
        CriterioSurtido.IDCompania = Producto.IDCompania
        CriterioSurtido.SeleccionaProceso()

        If Not CriterioSurtido.Err Then

            'Se obtiene la unidad de medida del producto
            UnidadProducto.IDUnidadProducto = CInt(Producto.IDUnidadProducto)
            UnidadProducto.SeleccionaProceso()
            If Not UnidadProducto.Err Then
                VarRF.Escribe(Me.User.Identity.Name, "UnidadProducto", UnidadProducto.IDUnidadMedidaSalida)
            End If

            VarRF.Escribe(Me.User.Identity.Name, "SurtidoConCajas", CriterioSurtido.SurtidoConCajas)

            ' Picking by boxes first tries the product's largest presentation from Armado. When
            ' that succeeds, its UnidadXCaja is the factor, for example 24 units per box.
            If CriterioSurtido.SurtidoConCajas = "SI" Then
                Armado.IDProducto = Producto.IDProducto
                Armado.IDCompania = CInt(Producto.IDCompania)
                Armado.MaximaPresentacion()

                If Not Armado.Err Then
                    VarRF.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", Armado.UnidadXCaja.ToString)
                    RetVal = True
                Else
                    ' Fallback when no largest presentation is found: it queries presentations
                    ' with stock at the stored location in quality state "A". Exactly one row
                    ' supplies its UnidadXCaja. Zero or several rows fall back to the unit's
                    ' FactorSalidaAlmacen.
                    Conjunto.IDProducto = Producto.IDProducto
                    Conjunto.IDCompania = CInt(Producto.IDCompania)
                    Conjunto.IDBodega = CInt(VarRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                    Conjunto.IDUbicacion = CLng(VarRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
                    Conjunto.IDEstadoCalidad = "A"

                    Registros = Conjunto.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.PresentacionProductoExistencia, dt, dr)

                    If Registros = 1 Then
                        VarRF.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", dr("UnidadXCaja"))
                        RetVal = True
                    Else
                        VarRF.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", UnidadProducto.FactorSalidaAlmacen)
                        RetVal = True
                    End If
                End If
            Else
                ' Without box picking, each entered unit counts as one unit.
                RetVal = True
                VarRF.Escribe(Me.User.Identity.Name, "FactorConversionCantidad", "1")
            End If
        Else
            lblErrorMsg.Text = CriterioSurtido.ErrorStr
        End If

        dt = Nothing
        dr = Nothing

        Conjunto = Nothing
        VarRF = Nothing
        CriterioSurtido = Nothing
        UnidadProducto = Nothing
        Armado = Nothing
        Return RetVal

    End Function

    ''' <summary>
    ''' Validates the product code in a fixed order: non-empty, defined for the session company,
    ''' present at the location, loadable, and with a conversion factor. IDCompania, IDProducto and
    ''' NombreProducto are stored only after all five pass. Later steps such as _SeleccionaProducto
    ''' and _ObtienePeso read these stored values.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim VarRF As New VariablesRF_Class
        Dim Producto As New Producto_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim Retval As Boolean = False

        If txtProductoID.Text.Trim <> Nothing Then

            IDCompania = CLng(Me.Session.Item("Cia"))

            If _ValidaCodigoProducto(IDProducto) Then
                If _ValidaProductoUbicacion(IDProducto) Then
                    Producto.IDCompania = IDCompania
                    Producto.IDProducto = IDProducto

                    Producto.SeleccionaProceso()
                    If Not Producto.Err Then
                        If _ObtieneFactorConversion(Producto) Then
                            Retval = True
                            ' The company stored here comes from session "Cia". The document,
                            ' detail and weight steps read this stored value rather than the
                            ' session.
                            VarRF.Escribe(IDUsuario, "IDCompania", CStr(IDCompania))
                            VarRF.Escribe(IDUsuario, "IDProducto", IDProducto)
                            VarRF.Escribe(IDUsuario, "NombreProducto", Producto.Nombre)
                        End If

                    Else
                        lblErrorMsg.Text = Producto.ErrorStr
                    End If
                End If
            End If
        Else
            lblErrorMsg.Text = "Falta el producto"
        End If
        Producto = Nothing
        VarRF = Nothing
        Return Retval

    End Function
    ''' <summary>
    ''' Refuses a location that has any equipment assignment (count above zero), keeping such
    ''' locations out of this manual selection. It converts the textbox with CLng again, which
    ''' relies on _ValidaUbicacion having checked IsNumeric first.
    ''' </summary>
    Private Function _ValidaEquipoUbicacion() As Boolean
        Dim txtUbicacionID As TextBox
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim EquipoUbicacion As New EquipoUbicacion_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        Dim IDBodega As Integer
        Dim IDUbicacion As Long
        Dim Cantidad As Long
        Dim Retval As Boolean = False

        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)

        IDBodega = CInt(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
        IDUbicacion = CLng(Trim(txtUbicacionID.Text))

        EquipoUbicacion.IDBodega = IDBodega
        EquipoUbicacion.IDUbicacion = IDUbicacion

        Cantidad = CLng(EquipoUbicacion.CuentaPorCondicion(EquipoUbicacion_Class.OpcionCuenta.CuentaPorUbicacion))

        If Not EquipoUbicacion.Err Then
            If Cantidad = 0 Then
                Retval = True
            Else
                lblErrorMsg.Text = "En esta ubicacion no se permite seleccionar producto porque pertenece para la seleccion de un equipo"
            End If
        Else
            lblErrorMsg.Text = EquipoUbicacion.ErrorStr
        End If

        EquipoUbicacion = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Validates the scanned location in order: present, numeric, existing in the stored warehouse,
    ''' not blocked and not assigned to equipment. Only then is it stored in "IDUbicacion", which
    ''' the product, pallet and stock lookups all read.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtUbicacionID As TextBox
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        txtUbicacionID = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)

        If Trim(txtUbicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(txtUbicacionID.Text)) Then

                Ubicacion.IDBodega = CInt(VarRF.ObtieneValor(IDUsuario, "IDBodega"))
                Ubicacion.IDUbicacion = CLng(Trim(txtUbicacionID.Text))
                Ubicacion.SeleccionaProceso()
                If Not Ubicacion.Err Then

                    If Ubicacion.IDBloqueo = Bloqueo.SinBloqueo Then
                        If _ValidaEquipoUbicacion() Then
                            Retval = True
                            ' The stored id is the CLng form of the text, so "0042" is stored as
                            ' "42".
                            VarRF.Escribe(IDUsuario, "IDUbicacion", CStr(CLng(txtUbicacionID.Text.Trim)))
                        End If
                    Else
                        lblErrorMsg.Text = "La ubicacion se encuentra bloqueada"
                    End If
                Else
                    lblErrorMsg.Text = Ubicacion.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
            End If

        Else
            lblErrorMsg.Text = "Falta la ubicación"
        End If
        Ubicacion = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Loads the destination by the typed or listed id. On success it stores the loaded id and
    ''' name, which _CreaDocumentoSalida and the location form then read.
    ''' </summary>
    Private Function _ValidaDestino() As Boolean
        Dim txtDestinoID As TextBox
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Destino As New Destino_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        txtDestinoID = CType(PanelSeleccionDestino.Content.FindControl("txtDestinoID"), TextBox)

        If Trim(txtDestinoID.Text) <> Nothing Then
            Destino.IDDestino = Trim(txtDestinoID.Text)
            Destino.SeleccionaProceso()
            If Not Destino.Err Then
                Retval = True
                VarRF.Escribe(IDUsuario, "IDDestino", Destino.IDDestino)
                VarRF.Escribe(IDUsuario, "NombreDestino", Destino.Nombre)
            Else
                lblErrorMsg.Text = Destino.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta el destino"
        End If
        Destino = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Validates the master label through ColaTarea and then refuses it while another variable
    ''' record with the same name and value exists. The label is written for this user before the
    ''' count and again after a zero count. The stored "EtiquetaMaestra" is later attached to each
    ''' detail line.
    ''' </summary>
    Private Function _ValidaEtiqueta() As Boolean

        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtEtiquetaM As TextBox = CType(PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)
        Dim Retval As Boolean = False
        Dim VarRF As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class
        Dim EtiquetaMaestra As New EtiquetaMaestra_Class

        If Trim(txtEtiquetaM.Text) <> Nothing Then
            If ColaTarea.ValidaEtiquetaMaestra(Trim(txtEtiquetaM.Text)) Then

                VarRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                VarRF.NombreVariable = "EtiquetaMaestra"
                VarRF.Valor = Trim(txtEtiquetaM.Text)
                VarRF.IDUsuario = Me.User.Identity.Name
                ' The count runs with NombreVariable, Valor and IDUsuario set on the object. Only
                ' a result of exactly zero accepts the label.
                If VarRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then
                    VarRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtEtiquetaM.Text))
                    Retval = True
                Else
                    lblErrorMsg.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                End If
            Else
                lblErrorMsg.Text = ColaTarea.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta maestra"
        End If
        VarRF = Nothing
        ColaTarea = Nothing
        EtiquetaMaestra = Nothing
        Return Retval
    End Function

    ''' <summary>
    ''' Reserves the typed equipment for this user with Aparta and stores its id in "IDEquipo".
    ''' _LiberaEquipo later releases it, and _EquipoDocumentoSalida links it to the new document.
    ''' </summary>
    Private Function _ValidaEquipo() As Boolean

        Dim txtEquipoID As TextBox = CType(PanelSeleccionEquipo.Content.FindControl("txtEquipoID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Equipo As New Equipo_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim Retval As Boolean = False

        If Trim(txtEquipoID.Text) <> Nothing Then
            Equipo.Aparta(Trim(txtEquipoID.Text), IDUsuario)
            If Not Equipo.Err Then
                Retval = True
                VarRF.Escribe(IDUsuario, "IDEquipo", Equipo.IDEquipo.ToString)
            Else
                lblErrorMsg.Text = Equipo.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta el equipo"
        End If
        Equipo = Nothing
        VarRF = Nothing
        Return Retval
    End Function
    ''' <summary>
    ''' Guards against browser navigation. A handler runs its action only when the stored "URL" is
    ''' this page's path and the stored "FormaActual" equals the form the handler belongs to. For
    ''' example, after advancing to frmSurtidoSeleccion, an old frmSeleccionProducto screen posting
    ''' Aceptar fails here, and the error form's button then resumes at frmSurtidoSeleccion.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Retval As Boolean = False

        If VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = VariablesRF.Valor Then
                Retval = True
            Else
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If
        VariablesRF = Nothing
        Return Retval
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Runs when the error form is acknowledged. It shows the step stored in "FormaActual", or
    ''' redirects to the stored URL when another page owns the workflow. Handlers that fail often
    ''' write the step to return to before showing frmError, and this is where that value is used.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim VariablesRF As New VariablesRF_Class
        Dim URL As String = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If URL = "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(VariablesRF.Valor)
        Else
            Me.RedirectToMobilePage(URL)
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Deletes all of the user's stored variables, including "URL" and "FormaActual", before
    ''' redirecting to the menu. The next visit to this page therefore starts from the warehouse
    ''' check and equipment selection.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim VarRF As New VariablesRF_Class
        VarRF.IDUsuario = Me.User.Identity.Name
        VarRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")

    End Sub
#Region "Formas"
#Region "AvisoCierre"
    ''' <summary>
    ''' Shows the close prompt with the open document id and its running weight and volume. Like
    ''' most activators it does not write "FormaActual"; the caller does that before calling it.
    ''' </summary>
    Private Sub _ActivafrmAvisoCierre()
        Dim lblDocumentoSalida As Label = CType(PanelAvisoCierre.Content.FindControl("lblDocumentoSalidaC"), Label)
        Dim lblPeso As Label = CType(PanelAvisoCierre.Content.FindControl("lblPesoC"), Label)
        Dim lblVolumen As Label = CType(PanelAvisoCierre.Content.FindControl("lblVolumenC"), Label)
        Dim lblAviso As Label = CType(PanelAvisoCierre.Content.FindControl("lblAvisoC"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDDocumentoSalida As String
        Dim Peso As Double
        Dim Volumen As Double

        lblErrorMsg.Text = Nothing

        IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
        Peso = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Peso"), Nothing, VarRF.ObtieneValor(IDUsuario, "Peso")))
        Volumen = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Volumen"), Nothing, VarRF.ObtieneValor(IDUsuario, "Volumen")))

        lblDocumentoSalida.Text = "Documento: " & IDDocumentoSalida
        lblPeso.Text = "Peso: " & Peso.ToString
        lblVolumen.Text = "Volumen: " & Volumen.ToString
        lblAviso.Text = "¿Desea cerrar el documento de salida?"

        ActiveForm = frmAvisoCierre

        VarRF = Nothing
    End Sub

#End Region
#Region "AvisoUbicacion"
    ''' <summary>
    ''' Same display as the close prompt, reached when leaving location selection with a document
    ''' still open. Only the question text differs.
    ''' </summary>
    Private Sub _ActivafrmAvisoUbicacion()
        Dim lblDocumentoSalida As Label = CType(PanelAvisoUbicacion.Content.FindControl("lblDocumentoSalidaAU"), Label)
        Dim lblPeso As Label = CType(PanelAvisoUbicacion.Content.FindControl("lblPesoAU"), Label)
        Dim lblVolumen As Label = CType(PanelAvisoUbicacion.Content.FindControl("lblVolumenAU"), Label)
        Dim lblAviso As Label = CType(PanelAvisoUbicacion.Content.FindControl("lblAvisoAU"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class

        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDDocumentoSalida As String
        Dim Peso As Double
        Dim Volumen As Double

        lblErrorMsg.Text = Nothing
        IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
        Peso = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Peso"), Nothing, VarRF.ObtieneValor(IDUsuario, "Peso")))
        Volumen = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Volumen"), Nothing, VarRF.ObtieneValor(IDUsuario, "Volumen")))

        lblDocumentoSalida.Text = "Documento: " & IDDocumentoSalida
        lblPeso.Text = "Peso: " & Peso.ToString
        lblVolumen.Text = "Volumen: " & Volumen.ToString
        lblAviso.Text = "Existe un documento de salida creado. ¿Desea cerrar el documento de salida?"

        ActiveForm = frmAvisoUbicacion

        VarRF = Nothing
    End Sub

#End Region

#Region "Surtido Seleccion Confirmación"
    ''' <summary>
    ''' Prepares quantity entry. It clears the previous quantity and shows the product code and name
    ''' stored by _ValidaProducto, plus the unit text.
    ''' </summary>
    Private Sub _ActivafrmSurtidoSeleccion()
        Dim lblProductoID As Label = CType(PanelSurtidoSeleccion.Content.FindControl("lblProductoID"), Label)
        Dim lblNombreProducto As Label = CType(PanelSurtidoSeleccion.Content.FindControl("lblNombreProducto"), Label)
        Dim txtCantidad As TextBox = CType(PanelSurtidoSeleccion.Content.FindControl("txtCantidad"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblUnidadMedida As Label = CType(PanelSurtidoSeleccion.Content.FindControl("lblUnidadMedida"), Label)
        Dim lblUnidadMedidaDesc As Label = CType(PanelSurtidoSeleccion.Content.FindControl("lblUnidadMedidaDesc"), Label)

        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDProducto As String
        Dim NombreProducto As String

        txtCantidad.Text = Nothing
        lblErrorMsg.Text = Nothing

        ' With box picking the unit line includes the factor, for example UnidadProducto "CJ" and
        ' factor 24 give "CJ de 24 unidades". This tells the user that each entered number counts
        ' as 24 units.
        If VarRF.ObtieneValor(Me.User.Identity.Name, "SurtidoConCajas") = "SI" Then
            lblUnidadMedidaDesc.Text = VarRF.ObtieneValor(Me.User.Identity.Name, "UnidadProducto")
            lblUnidadMedidaDesc.Text &= " de " & VarRF.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad") & " unidades"
        Else
            lblUnidadMedidaDesc.Text = VarRF.ObtieneValor(Me.User.Identity.Name, "UnidadProducto")
        End If

        IDProducto = Trim(VarRF.ObtieneValor(IDUsuario, "IDProducto"))

        NombreProducto = Trim(VarRF.ObtieneValor(IDUsuario, "NombreProducto"))
        lblProductoID.Text = "Producto: " & IDProducto
        lblNombreProducto.Text = NombreProducto

        If lblErrorMsg.Text = Nothing Then
            ActiveForm = frmSurtidoSeleccion
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub
#End Region
#Region "frmSeleccionConjuntoVista"
    ''' <summary>
    ''' Unlike most activators, this one and the product list activator write "FormaActual"
    ''' themselves. The list handlers' _ValidaForma checks and error resumes depend on that value.
    ''' </summary>
    Private Sub _ActivafrmSeleccionConjuntoVista()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class

        lblErrorMsg.Text = Nothing

        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjuntoVista")

        ActiveForm = frmSeleccionConjuntoVista

    End Sub
#End Region
#Region "frmSeleccionProductoVista"
    Private Sub _ActivafrmSeleccionProductoVista()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class

        lblErrorMsg.Text = Nothing

        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProductoVista")

        ActiveForm = frmSeleccionProductoVista

    End Sub
#End Region
#Region "Seleccion Producto"
    ''' <summary>
    ''' Product selection starts clean. Product, pallet and quantity variables are deleted, so the
    ''' next pick validates from scratch and the stock check defaults to the per-location total
    ''' until a pallet is chosen. The location, document and totals are kept, so several products
    ''' can be picked at one location.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblUbicacionID As Label = CType(PanelSeleccionProducto.Content.FindControl("lblUbicacionID"), Label)
        Dim lblUbicacionDesc As Label = CType(PanelSeleccionProducto.Content.FindControl("lblUbicacionDesc"), Label)
        Dim lblDocumentoSalida As Label = CType(PanelSeleccionProducto.Content.FindControl("lblDocumentoSalidaP"), Label)
        Dim lblPeso As Label = CType(PanelSeleccionProducto.Content.FindControl("lblPesoP"), Label)
        Dim lblVolumen As Label = CType(PanelSeleccionProducto.Content.FindControl("lblVolumenP"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDUbicacion As Integer

        Try
            txtProductoID.Text = Nothing
            lblErrorMsg.Text = Nothing
            VarRF.Elimina(IDUsuario, "IDConjunto")
            VarRF.Elimina(IDUsuario, "IDProducto")
            VarRF.Elimina(IDUsuario, "NombreProducto")
            VarRF.Elimina(IDUsuario, "Cantidad")
            IDUbicacion = CInt(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "IDUbicacion"), Nothing, VarRF.ObtieneValor(IDUsuario, "IDUbicacion")))
            ' With no stored location (0), the form is shown without the location, document and
            ' total labels being refreshed.
            If IDUbicacion = 0 Then
                ActiveForm = frmSeleccionProducto
            Else
                Dim IDDocumentoSalida As String
                Dim Peso As Double
                Dim Volumen As Double

                lblUbicacionID.Text = "Ubicacion: " & IDUbicacion.ToString
                lblUbicacionDesc.Text = _CoordenadasUbicacion

                If lblErrorMsg.Text = Nothing Then
                    IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
                    Peso = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Peso"), Nothing, VarRF.ObtieneValor(IDUsuario, "Peso")))
                    Volumen = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Volumen"), Nothing, VarRF.ObtieneValor(IDUsuario, "Volumen")))

                    lblDocumentoSalida.Text = "Documento: " & IDDocumentoSalida
                    lblPeso.Text = "Peso: " & Peso.ToString
                    lblVolumen.Text = "Volumen: " & Volumen.ToString

                    ActiveForm = frmSeleccionProducto
                Else
                    _ActivaForma("frmError")
                End If
            End If

        Catch e As Exception
            lblErrorMsg.Text = e.Message
            ActiveForm = frmError

        End Try
        VarRF = Nothing
    End Sub

#End Region
#Region "frmSeleccionUbicacion"
    ''' <summary>
    ''' Each visit deletes "IDUbicacion", which forces a new location scan. The destination, open
    ''' document and totals stay stored and are shown in the header.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim lblDestinoID As Label = CType(PanelSeleccionUbicacion.Content.FindControl("lblDestinoID"), Label)
        Dim lblDestinoDesc As Label = CType(PanelSeleccionUbicacion.Content.FindControl("lblNombreDestino"), Label)
        Dim lblDocumentoSalida As Label = CType(PanelSeleccionUbicacion.Content.FindControl("lblDocumentoSalidaU"), Label)
        Dim lblPeso As Label = CType(PanelSeleccionUbicacion.Content.FindControl("lblPesoU"), Label)
        Dim lblVolumen As Label = CType(PanelSeleccionUbicacion.Content.FindControl("lblVolumenU"), Label)
        Dim txtUbicacionID As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        Try
            txtUbicacionID.Text = Nothing
            lblErrorMsg.Text = Nothing
            VarRF.Elimina(IDUsuario, "IDUbicacion")

            Dim IDDestino As String
            Dim NombreDestino As String
            Dim IDDocumentoSalida As String
            Dim Peso As Double
            Dim Volumen As Double

            IDDestino = Trim(VarRF.ObtieneValor(IDUsuario, "IDDestino"))
            NombreDestino = Trim(VarRF.ObtieneValor(IDUsuario, "NombreDestino"))
            lblDestinoID.Text = "Destino: " & IDDestino
            lblDestinoDesc.Text = NombreDestino

            IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
            Peso = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Peso"), Nothing, VarRF.ObtieneValor(IDUsuario, "Peso")))
            Volumen = CDbl(General_Module.SSi(VarRF.ObtieneValor(IDUsuario, "Volumen"), Nothing, VarRF.ObtieneValor(IDUsuario, "Volumen")))

            lblDocumentoSalida.Text = "Documento: " & IDDocumentoSalida
            lblPeso.Text = "Peso: " & Peso.ToString
            lblVolumen.Text = "Volumen: " & Volumen.ToString

            ActiveForm = frmSeleccionUbicacion

        Catch e As Exception
            lblErrorMsg.Text = e.Message

        End Try
        VarRF = Nothing
    End Sub

#End Region
#Region "frmSeleccionDestinoVista"
    ''' <summary>
    ''' Binds the destination search results before switching forms. "FormaActual" is written only
    ''' when the load succeeds. On failure it stays "frmBuscaDestino", so acknowledging the error
    ''' returns to the search box.
    ''' </summary>
    Private Sub _ActivafrmSeleccionDestinoVista()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class

        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        lblErrorMsg.Text = Nothing
        If _CargaDestinos() Then

            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionDestinoVista")
            ActiveForm = frmSeleccionDestinoVista
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing

    End Sub
#End Region
#Region "BuscaDestino"
    Private Sub _ActivafrmBuscaDestino()
        Dim txtNombreDestino As TextBox = CType(PanelBuscaDestino.Content.FindControl("txtNombreDestino"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        txtNombreDestino.Text = Nothing
        lblErrorMsg.Text = Nothing

        ActiveForm = frmBuscaDestino
    End Sub

#End Region
#Region "Seleccion Destino"

    ''' <summary>
    ''' Entering destination selection discards the destination, the open document id, the detail
    ''' counter and the totals. The next pick after choosing a destination therefore creates a new
    ''' document. The close confirmations reach this step through _ErrorResume, so this deletion is
    ''' what ends the document in the handlers here.
    ''' </summary>
    Private Sub _ActivafrmSeleccionDestino()
        Dim txtDestinoID As TextBox = CType(PanelSeleccionDestino.Content.FindControl("txtDestinoID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        txtDestinoID.Text = Nothing
        lblErrorMsg.Text = Nothing
        VarRF.Elimina(IDUsuario, "IDDestino")
        VarRF.Elimina(IDUsuario, "NombreDestino")
        VarRF.Elimina(IDUsuario, "IDDocumentoSalida")
        VarRF.Elimina(IDUsuario, "IDDetalleSalida")
        VarRF.Elimina(IDUsuario, "Peso")
        VarRF.Elimina(IDUsuario, "Volumen")

        ActiveForm = frmSeleccionDestino
    End Sub
#End Region
#Region "Seleccion Equipo"
    ''' <summary>
    ''' Clears the stored equipment so the user must enter and reserve one again.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEquipo()
        Dim txtEquipoID As TextBox = CType(PanelSeleccionEquipo.Content.FindControl("txtEquipoID"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        VarRF.Elimina(IDUsuario, "IDEquipo")

        txtEquipoID.Text = Nothing
        lblErrorMsg.Text = Nothing

        ActiveForm = frmSeleccionEquipo
    End Sub
#End Region
#Region "Etiqueta Maestra"
    Private Sub _ActivafrmEtiquetaMaestra()
        Dim txtEtiquetaM As TextBox = CType(PanelEtiquetaMaestra.Content.FindControl("txtEtiquetaM"), TextBox)

        txtEtiquetaM.Text = Nothing

        ActiveForm = frmEtiquetaMaestra
    End Sub
#End Region


    ''' <summary>
    ''' Maps a stored step name to its activator. Page_Load and _ErrorResume pass the stored
    ''' "FormaActual" here, so any name written to that variable needs a case. An unknown or empty
    ''' name falls through to location selection.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSeleccionEquipo"
                _ActivafrmSeleccionEquipo()
            Case "frmSeleccionDestino"
                _ActivafrmSeleccionDestino()
            Case "frmBuscaDestino"
                _ActivafrmBuscaDestino()
            Case "frmSeleccionDestinoVista"
                _ActivafrmSeleccionDestinoVista()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmSeleccionConjuntoVista"
                _ActivafrmSeleccionConjuntoVista()
            Case "frmSurtidoSeleccion"
                _ActivafrmSurtidoSeleccion()
            Case "frmAvisoUbicacion"
                _ActivafrmAvisoUbicacion()
            Case "frmAvisoCierre"
                _ActivafrmAvisoCierre()
            Case "frmEtiquetaMaestra"
                _ActivafrmEtiquetaMaestra()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            ' The fallback relies on the destination and other earlier steps already being stored.
            ' Location selection only shows them and does not check that they exist.
            Case Else
                _ActivafrmSeleccionUbicacion()
        End Select

    End Sub
    ''' <summary>
    ''' Sets up the user's work warehouse on first entry. The user must have exactly one warehouse,
    ''' which is stored as "IDBodega". Zero or several rows both return False with the configuration
    ''' message. The user's role is also synchronised between the session and the stored "IDRol".
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean

        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim VarRF As New VariablesRF_Class
        Dim ds As DataSet
        Dim IDBodega As Long
        Dim Retval As Boolean = True

        lblErrorMsg.Text = Nothing
        UsuarioBodegaCompania.IDUsuario = Me.User.Identity.Name
        ds = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodegaCompania.Err Then
            If ds.Tables(0).Rows.Count = 1 Then

                'Asigna la bodega de trabajo al usuario
                IDBodega = CLng(ds.Tables(0).Rows(0).Item("IDBodega"))
                VarRF.Escribe(Me.User.Identity.Name, "IDBodega", CStr(IDBodega))
                ' An empty session role is restored from the stored "IDRol"; failing that, the
                ' session is treated as broken. A role already in the session is written back to
                ' "IDRol" for later requests.
                If Me.Session.Item("Rol") = Nothing Then
                    VarRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not VarRF.Err Then
                        'Se asigna el rol seleccionado para el acceso al login
                        Me.Session.Item("Rol") = CLng(VarRF.Valor)
                    Else
                        Retval = False
                    End If
                Else
                    VarRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session.Item("Rol").ToString)
                End If
                If Not Retval Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If

            Else
                Retval = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If

        Else
            Retval = False
            lblErrorMsg.Text = UsuarioBodegaCompania.ErrorStr
        End If
        UsuarioBodegaCompania = Nothing
        VarRF = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return Retval

    End Function
    ''' <summary>
    ''' Checks the session role's access to the outbound customer-picking process and stores the
    ''' result as "PermisoModulo" "SI" or "NO". Page_Load passes True, which keeps the denial text
    ''' short. The longer text, which adds the role and user, applies when False is passed.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Seguridad As New Seguridad_Class
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim Bandera As Boolean = False

        If Not Seguridad.Valida(Me.User.Identity.Name, CInt(Me.Session.Item("Rol")), Seguridad_Class.TipoForma.Menu, Seguridad_Class.Menu.Procesos, Seguridad_Class.Proceso.Surtido, Seguridad_Class.SubProceso.SurtidoACliente) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session.Item("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            VarRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            VarRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Bandera = True

        End If
        VarRF = Nothing

        Return Bandera

    End Function

    ''' <summary>
    ''' Public entry for showing a step by name; it only forwards to _ActivaForma.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Leaves for the menu without deleting the user's variables, unlike _MenuPrincipal. A stored
    ''' "FormaActual" and "URL" survive, and a later visit resumes that step.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")

    End Sub


    ''' <summary>
    ''' Every error exit converges here; see _ErrorResume for how the next step is chosen.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(sender As Object, e As EventArgs)

        _ErrorResume()

    End Sub

    ''' <summary>
    ''' Quantity acceptance: the step check, then the quantity and stock check, then the
    ''' transactional pick. After a successful pick the user returns to product selection at the
    ''' same location, which clears the product variables but keeps the document open for more
    ''' lines.
    ''' </summary>
    Public Sub cmdAceptaSurtidoSeleccion_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        If _ValidaForma("frmSurtidoSeleccion") Then
            If _ValidaCantidad() Then
                ' A failed pick leaves "FormaActual" at "frmSurtidoSeleccion", so acknowledging
                ' the error brings back quantity entry for the same product.
                If _SurteProducto() Then
                    VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmSeleccionProducto")
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Abandons the quantity without picking and returns to product selection, which also deletes
    ''' the product and pallet chosen for it.
    ''' </summary>
    Public Sub cmdCancelaSurtidoSeleccion_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        If _ValidaForma("frmSurtidoSeleccion") Then
            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If

        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Raised when the pallet list shows item commands. The shared command is added only if no
    ''' command with its name is present, so repeated events do not stack duplicates.
    ''' </summary>
    Public Sub addCommandConjuntosVista(sender As Object, e As ObjectListShowCommandsEventArgs)
        Dim olConjuntosVista As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionConjuntoVista.Content.FindControl("olConjuntosVista"), System.Web.UI.MobileControls.ObjectList)
        If olConjuntosVista.Commands.IndexOf(cmdSelConjuntosVista.Name) = -1 Then olConjuntosVista.Commands.Add(cmdSelConjuntosVista)
    End Sub
    ''' <summary>
    ''' Column 0 of the chosen row is the pallet id. This handler does not call _ValidaForma, and on
    ''' success it moves straight to quantity entry with the pallet's product already validated.
    ''' </summary>
    Public Sub olConjuntosVista_command(sender As Object, e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim VarRF As New VariablesRF_Class
        Dim IDConjunto As String

        If e.CommandName = "Seleccionar" Then
            IDConjunto = Trim(e.ListItem(0))
            If _ValidaConjunto(IDConjunto) Then

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSurtidoSeleccion")
                _ActivaForma("frmSurtidoSeleccion")

            Else
                ' On failure the stored step becomes product selection, so acknowledging the error
                ' returns to code entry rather than to the list.
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")

            End If
        End If
        VarRF = Nothing
    End Sub


    ''' <summary>
    ''' Returns from the pallet list to product code entry and stores that step.
    ''' </summary>
    Public Sub cmdCancelaConsultaConjunto_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivaForma("frmSeleccionProducto")
    End Sub

    Public Sub addCommandProductosVista(sender As Object, e As ObjectListShowCommandsEventArgs)
        Dim olProductosVista As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), System.Web.UI.MobileControls.ObjectList)
        If olProductosVista.Commands.IndexOf(cmdSelProductosVista.Name) = -1 Then olProductosVista.Commands.Add(cmdSelProductosVista)
    End Sub

    ''' <summary>
    ''' Column 1 of the chosen row is the product code. It is copied into txtProductoID so that
    ''' _ValidaProducto checks it exactly as if it had been typed.
    ''' </summary>
    Public Sub olProductosVista_command(sender As Object, e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim VarRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            txtProductoID.Text = Trim(e.ListItem(1))
            If _ValidaProducto() Then

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSurtidoSeleccion")
                _ActivaForma("frmSurtidoSeleccion")
            Else
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        VarRF = Nothing

    End Sub

    Public Sub cmdCancelaConsultaProducto_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivaForma("frmSeleccionProducto")
    End Sub

    ''' <summary>
    ''' Validates the typed product code and, when it passes, moves to quantity entry. A failed
    ''' validation leaves the step at product selection.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSurtidoSeleccion")
                _ActivaForma("frmSurtidoSeleccion")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If

        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Goes back to location selection, which deletes the stored location and forces a new scan.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then

            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            _ActivaForma("frmError")
        End If

        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' The location used for the list is the stored IDUbicacion, and success is judged by
    ''' lblErrorMsg, not by the return value.
    ''' </summary>
    Public Sub cmdVistaProducto_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        If _ValidaForma("frmSeleccionProducto") Then
            _CargaProductos()
            If lblErrorMsg.Text = Nothing Then
                _ActivaForma("frmSeleccionProductoVista")
            Else
                _ActivaForma("frmError")
            End If

        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the product list button, using the pallet query. Success is judged by
    ''' lblErrorMsg being empty after _CargaConjuntos.
    ''' </summary>
    Public Sub cmdVistaConjunto_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        If _ValidaForma("frmSeleccionProducto") Then
            _CargaConjuntos()
            If lblErrorMsg.Text = Nothing Then
                _ActivaForma("frmSeleccionConjuntoVista")
            Else
                _ActivaForma("frmError")
            End If

        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Confirming the close only shows a message on the error form and sets the next step to
    ''' destination selection. When the user acknowledges it, _ErrorResume opens destination
    ''' selection, which deletes the document id and totals. No call in this handler touches the
    ''' document itself.
    ''' </summary>
    Public Sub cmdAceptaAvisoCierre_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim


        If _ValidaForma("frmAvisoCierre") Then

            Dim IDDocumentoSalida As String

            IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))

            lblErrorMsg.Text = "Se cerro el documento de salida de surtido " & IDDocumentoSalida
            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionDestino")
            _ActivaForma("frmError")
        Else
            _ActivaForma("frmError")

        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Declining the close keeps the document open and returns to location selection for more
    ''' picks.
    ''' </summary>
    Public Sub cmdCancelaAvisoCierre_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        If _ValidaForma("frmAvisoCierre") Then
            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    
    End Sub

    ''' <summary>
    ''' Same outcome as confirming from the close prompt: message now, document variables cleared
    ''' when destination selection opens.
    ''' </summary>
    Public Sub cmdAceptaAvisoUbicacion_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim

        If _ValidaForma("frmAvisoUbicacion") Then

            Dim IDDocumentoSalida As String

            IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))

            lblErrorMsg.Text = "Se cerro el documento de salida de surtido " & IDDocumentoSalida
            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionDestino")
            _ActivaForma("frmError")
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    Public Sub cmdCancelaAvisoUbicacion_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        If _ValidaForma("frmAvisoUbicacion") Then
            VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' A valid location is stored and the user moves on to choose a product or pallet there.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim


        If _ValidaForma("frmSeleccionUbicacion") Then
            If _ValidaUbicacion() Then

                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmSeleccionProducto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Leaving location selection with no open document goes straight back to destination choice.
    ''' With a document open, the user is first asked whether to close it.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDDocumentoSalida As String

        If _ValidaForma("frmSeleccionUbicacion") Then
            IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
            'revisar si tiene un documento de salida activo    
            If IDDocumentoSalida = Nothing Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
                _ActivaForma("frmSeleccionDestino")
            Else
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmAvisoUbicacion")
                _ActivaForma("frmAvisoUbicacion")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing

    End Sub

    ''' <summary>
    ''' The close button on the location form needs an open document. Without one, the error message
    ''' is shown and the stored step stays at location selection, so acknowledging it returns there.
    ''' </summary>
    Public Sub cmdCierraDocumento_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim IDUsuario As String = Me.User.Identity.Name.Trim
        Dim IDDocumentoSalida As String

        If _ValidaForma("frmSeleccionUbicacion") Then
            IDDocumentoSalida = Trim(VarRF.ObtieneValor(IDUsuario, "IDDocumentoSalida"))
            'revisar si tiene un documento de salida activo
            If IDDocumentoSalida = Nothing Then
                lblErrorMsg.Text = "No existe un documento de salida de surtido para cerrar " & IDDocumentoSalida
                VarRF.Escribe(IDUsuario, "FormaActual", "frmSeleccionUbicacion")
                _ActivaForma("frmError")
            Else
                VarRF.Escribe(IDUsuario, "FormaActual", "frmAvisoCierre")
                _ActivaForma("frmAvisoCierre")
            End If

        Else
            _ActivaForma("frmError")

        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Same de-duplicated command registration as the pallet and product lists, here for the
    ''' destination results.
    ''' </summary>
    Public Sub addCommandDestinosVista(sender As Object, e As ObjectListShowCommandsEventArgs)
        Dim olDestinosVista As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionDestinoVista.Content.FindControl("olDestinosVista"), System.Web.UI.MobileControls.ObjectList)
        If olDestinosVista.Commands.IndexOf(cmdSelDestinosVista.Name) = -1 Then olDestinosVista.Commands.Add(cmdSelDestinosVista)

    End Sub

    ''' <summary>
    ''' Column 1 of the chosen row is the destination id. It is validated as if typed, and success
    ''' leads to master label entry. On failure the step is set back to destination entry.
    ''' </summary>
    Public Sub olDestinosVista_command(sender As Object, e As ObjectListCommandEventArgs)
        Dim txtDestinoID As TextBox = CType(PanelSeleccionDestino.Content.FindControl("txtDestinoID"), TextBox)
        Dim VarRF As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            txtDestinoID.Text = Trim(e.ListItem(1))
            If _ValidaDestino() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetaMaestra")
                _ActivaForma("frmEtiquetaMaestra")
            Else
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
                _ActivaForma("frmError")
            End If
        End If
        VarRF = Nothing

    End Sub

    Public Sub cmdCancelaDestinosVista_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionDestinoVista") Then
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
            _ActivaForma("frmSeleccionDestino")
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Does not write "FormaActual"; _ActivafrmSeleccionDestinoVista stores the list step only if
    ''' the search returns rows.
    ''' </summary>
    Public Sub cmdAceptaBuscaDestino_Click(sender As Object, e As EventArgs)

        If _ValidaForma("frmBuscaDestino") Then
            _ActivaForma("frmSeleccionDestinoVista")
        Else
            _ActivaForma("frmError")

        End If
    End Sub

    ''' <summary>
    ''' Abandons the search and returns to typing a destination id, which again clears any document
    ''' variables.
    ''' </summary>
    Public Sub cmdCancelaBuscaDestino_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmBuscaDestino") Then
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
            _ActivaForma("frmSeleccionDestino")
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Leaving from destination selection releases the reserved equipment and goes to the main
    ''' menu, which clears all of this user's variables.
    ''' </summary>
    Public Sub cmdSalir_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionDestino") Then
            _LiberaEquipo()
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If

    End Sub

    ''' <summary>
    ''' Shows frmError directly, which has the same effect as _ActivaForma("frmError"). The stored
    ''' step stays at master label entry, so acknowledging the error returns there.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaM_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmEtiquetaMaestra") Then
            If _ValidaEtiqueta() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivaForma("frmSeleccionUbicacion")
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Backing out of the label returns to destination selection. The label already stored for the
    ''' user is left as it is.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaM_Click(sender As Object, e As EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VarRF As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class

        If _ValidaForma("frmEtiquetaMaestra") Then
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
            _ActivaForma("frmSeleccionDestino")
        Else
            ActiveForm = frmError
        End If

        VarRF = Nothing
        ColaTarea = Nothing
    End Sub

    ''' <summary>
    ''' Opens the name search from destination selection and stores it as the current step, which
    ''' the search form's handlers check.
    ''' </summary>
    Public Sub cmdBuscaDestino_Click(sender As Object, e As EventArgs)
        Dim txtDestinoID As TextBox = CType(PanelSeleccionDestino.Content.FindControl("txtDestinoID"), TextBox)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionDestino") Then
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaDestino")
            _ActivaForma("frmBuscaDestino")
        Else
            _ActivaForma("frmError")

        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Destination entry leads to the master label step. The destination id and name are stored
    ''' only if the destination loads.
    ''' </summary>
    Public Sub cmdAceptaDestino_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionDestino") Then
            If _ValidaDestino() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEtiquetaMaestra")
                _ActivaForma("frmEtiquetaMaestra")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Going back from destinations releases the reserved equipment before returning to equipment
    ''' selection, where a new reservation is required.
    ''' </summary>
    Public Sub cmdCancelaDestino_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionDestino") Then
            _LiberaEquipo()
            VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
            _ActivaForma("frmSeleccionEquipo")
        Else
            _ActivaForma("frmError")
        End If

        VarRF = Nothing
    End Sub
    ''' <summary>
    ''' A successful reservation stores "IDEquipo" and moves to destination selection, which starts
    ''' with no open document.
    ''' </summary>
    Public Sub cmdAceptaEquipo_Click(sender As Object, e As EventArgs)
        Dim VarRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionEquipo") Then
            If _ValidaEquipo() Then
                VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionDestino")
                _ActivaForma("frmSeleccionDestino")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VarRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling at equipment selection goes to the menu, which deletes all stored variables. No
    ''' equipment is reserved at this point because the step deleted "IDEquipo" on entry.
    ''' </summary>
    Public Sub cmdCancelaEquipo_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionEquipo") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")

        End If
    End Sub

#End Region
    ''' <summary>
    ''' On the first request (not a postback), it checks permissions, redirects when another page
    ''' owns the workflow, claims the workflow for this page, and shows the stored step. With no
    ''' stored step, it sets up the warehouse and starts at equipment selection. Postbacks skip all
    ''' of this and rely on the button handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VarRF As New VariablesRF_Class
        ' The commands are created on every request, postbacks included, so the addCommand
        ' handlers always have objects to add.
        cmdSelDestinosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelConjuntosVista = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                'Recupera la url
                VarRF.SeleccionaProceso(Me.User.Identity.Name, "URL")

                ' Both conditions are evaluated. A non-empty stored URL that names another page
                ' sends the user back to that page's workflow.
                If Not VarRF.Err And VarRF.Valor <> Nothing Then
                    If VarRF.Valor <> "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx" Then
                        Me.RedirectToMobilePage(VarRF.Valor)
                    End If
                End If

                VarRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/SalidaManual/ra_SurtidoSeleccion.aspx")
                'Recupera a la forma que debe direccionar

                VarRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' A stored step means an unfinished workflow, which resumes where it stopped, even
                ' across sessions.
                If Not VarRF.Err Then
                    _ActivaForma(VarRF.Valor)
                Else
                    ' A failed warehouse setup shows the error and stores "frmMenu" as the step.
                    ' Acknowledging the error then runs _MenuPrincipal, which deletes all
                    ' variables and leaves for the menu.
                    If Not _UsuarioBodega() Then

                        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        VarRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                        _ActivaForma("frmSeleccionEquipo")
                    End If
                End If

            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        VarRF = Nothing
        ' Runs on every request. On a postback, Load comes before the event handlers, so this
        ' styles the form that was active when the request arrived.
        GeneralRF_Module.AsignaEstiloRF(Me.ActiveForm)

    End Sub

    ''' <summary>
    ''' When the page's view state has expired, the request is sent to the timeout page instead of
    ''' being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")

    End Sub
End Class
