' Receives one pallet of a goods-receipt line by weight: the net quantity is the gross pallet
' weight minus the pallet base weight and one tare per box, and it is split in whole boxes over
' the grid's pending destination rows, with any remainder received without a destination.
' Page_Load checks access on every request and, on the first load only, copies stored per-user
' values into the text boxes that every later method reads. The accept button runs
' DistribuyePallet, then RecibePartidaDI, then RecibePartidaSinDestino, each only if the previous
' one succeeded, and then rebinds the grid.
Option Explicit On

Imports System.Web.UI.WebControls
Imports LORSANIX.Common_Class
Imports LORSANIX.General_Module


''' <summary>
''' Web Forms page whose working state lives in its server controls (text boxes, DGDatos, lblSort)
''' and in ViewState. The private fields below start at their defaults on each request, so they only
''' carry values from one method to another within a single postback.
''' </summary>
Public Class ent_RecepcionPartidaPallet
    Inherits System.Web.UI.Page

#Region " Variables "

    ''' <summary>
    ''' Transaction type handed to label printing in EtiquetaDetalle. Only the destination helpers
    ''' (TipoIngresoDI and the three DI methods it calls) set it, so it holds the value chosen for
    ''' the last destination row received in this request, and stays 0 if no row was received.
    ''' </summary>
    Private IDTipoTransaccion As Integer

    ''' <summary>
    ''' Boxes per set, sent with every receipt call. DistribuyePallet sets it to the pallet's box
    ''' count, so it must run earlier in the same request or the receipt calls get 0.
    ''' </summary>
    Dim CajasPorConjunto As Integer
    ''' <summary>
    ''' Net units per box, rounded to nDECIMALES by DistribuyePallet and sent with every receipt
    ''' call. DistribuyePallet also declares a local with the same name that holds the unrounded
    ''' value, and its distribution loop divides by that local.
    ''' </summary>
    Dim UnidadesPorCaja As Double
#End Region

#Region " Esquemas "

    ''' <summary>
    ''' Label printing level. RecibePartidaDI prints labels only when the page's level, read from
    ''' txtIDNivelImpresionEtiqueta, differs from Ninguna (1).
    ''' </summary>
    Private Enum NivelImpresionEtiqueta
        Ninguna = 1
    End Enum

    ''' <summary>
    ''' Transaction types for label printing. The destination helpers assign them either by name or
    ''' as the literals 1, 2 and 3, which equal CreaConjunto, VerificaConjunto and AsignaUbicacion.
    ''' </summary>
    Private Enum TipoTransaccion
        CreaConjunto = 1
        VerificaConjunto = 2
        AsignaUbicacion = 3
        ConfirmaUbicacion = 4
    End Enum

#End Region

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Page_Load on every request. InitializeComponent is empty, so this adds no
    ''' behaviour of its own.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region " Procedimientos para la solución "

    ' Permite capturar la cantidad dentro de la capa de confirmación

    Private Sub CargaDetalleIngreso()
        ' Fallback used by RecorreGrid when the grid has no distribution rows. The pending
        ' quantity is taken from the receipt line itself as ordered minus received: 1000 ordered
        ' and 400 received shows 600 in txtTotalCantidad, and cmdAceptar_ServerClick tests that
        ' box to decide whether the line is finished.
        Dim DetalleIngreso As New DetalleIngreso_Class
        Dim Cantidad As Double

        DetalleIngreso.IDDocumentoIngreso = txtDocto.Text
        ' CInt throws if the hidden line ID is not an integer, so InicializaForma must have filled
        ' it first.
        DetalleIngreso.IDDetalleIngreso = CInt(txtIDDetalleIngreso.Text)
        ' SeleccionaProceso loads the line chosen by the two keys above. On failure its Err and
        ' ErrorStr are reported, and txtTotalCantidad keeps whatever it held before.
        DetalleIngreso.SeleccionaProceso()
        If Not DetalleIngreso.Err Then
            Cantidad = DetalleIngreso.CantidadPedida - DetalleIngreso.CantidadRecibida
            txtTotalCantidad.Text = Cantidad
        Else
            DisplayError(Me, DetalleIngreso.ErrorStr)
        End If
        DetalleIngreso = Nothing
    End Sub

    ' Manda los mensajes dependiendo de la configuración de verificación y ubicación automática y confirmación de ubicación

    Private Sub VerificaUbicaConfirma(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                      ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                      ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                      ByVal _IDUbicacion As Long, _
                                      ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                      ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                      ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                      ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, _
                                      ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' Reached from TipoIngresoSinDestino when verification and location are automatic and
        ' confirmation is not "NO". Both weighing settings are read again on each call, and the
        ' code written to _TipoMensaje is what RecibePartidaSinDestino later passes to Mensaje.
        ' Unlike the destination version, this method leaves IDTipoTransaccion untouched.
        Dim VariablesPC As New VariablesPC_Class
        Dim PesarProducto, Pesar As String

        ' Values are trimmed, so a stored value padded with spaces still matches "NO".
        PesarProducto = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.PesarProducto").Trim
        Pesar = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Pesar").Trim

        'crea detalle, verifica, ubica y confirma
        If PesarProducto = "NO" Then
            ' Either weighing setting equal to "NO" takes the full create, verify, locate and
            ' confirm path. Only when neither is "NO" does the receipt fall back to a plain
            ' create, reported as message 1. The destination argument is Nothing because this path has
            ' no destination.
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                                _IDBodega, _IDUsuario, _
                                                                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                                _IDUbicacion, _
                                                                _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                                _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                                _Observacion, "", "", _Cantidad, _
                                                                _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                                CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 4
        ElseIf Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                                _IDBodega, _IDUsuario, _
                                                                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                                _IDUbicacion, _
                                                                _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                                _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                                _Observacion, "", "", _Cantidad, _
                                                                _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                                CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 4
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
        End If
    End Sub

    Private Sub VerificaUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                      ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                      ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                      ByVal _IDUbicacion As Long, _
                                      ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                      ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                      ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                      ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, _
                                      ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' One step shorter than VerificaUbicaConfirma. If either weighing setting is "NO", the
        ' receipt is created, verified and located and reported as message 3; only when both
        ' settings differ from "NO" is it a plain create, reported as message 1. It runs when
        ' confirmation is set to "NO".
        Dim VariablesPC As New VariablesPC_Class
        Dim PesarProducto, Pesar As String

        PesarProducto = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.PesarProducto").Trim
        Pesar = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Pesar").Trim

        'crea detalle, verifica y ubica
        If PesarProducto = "NO" Then
            ' CreaIngresoDetalleConVerificaUbica takes one argument fewer than CreaIngresoDetalle,
            ' so the trailing Nothing passed to the plain create has no counterpart here.
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                        _IDBodega, _IDUsuario, _
                                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                        _IDUbicacion, _
                                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                        _Observacion, "", "", _Cantidad, _
                                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                        CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 3
        ElseIf Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                        _IDBodega, _IDUsuario, _
                                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                        _IDUbicacion, _
                                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                        _Observacion, "", "", _Cantidad, _
                                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                        CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 3
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
        End If
    End Sub

    Private Sub VerificaNoUbica(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                      ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                      ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                      ByVal _IDUbicacion As Long, _
                                      ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                      ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                      ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                      ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, _
                                      ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' Verification without location. Either weighing setting equal to "NO" gives create plus
        ' verify, reported as message 2; otherwise the result is a plain create, reported as
        ' message 1. The two weighing branches make identical calls, so editing one without the
        ' other would make the two settings behave differently.
        Dim VariablesPC As New VariablesPC_Class
        Dim PesarProducto, Pesar As String

        PesarProducto = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.PesarProducto").Trim
        Pesar = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Pesar").Trim

        'crea detalle y verifica
        If PesarProducto = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                   _IDBodega, _IDUsuario, _
                                                   _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                   _IDUbicacion, _
                                                   _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                   _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                   _Observacion, "", "", _Cantidad, _
                                                   _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                   CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 2
        ElseIf Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                  _IDBodega, _IDUsuario, _
                                                  _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                  _IDUbicacion, _
                                                  _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                  _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                  _Observacion, "", "", _Cantidad, _
                                                  _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                                  CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 2
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
        End If
    End Sub

    ' Permite ir al destino correspondiente depndiendo de si se verifica o ubica automatticamente el producto

    Private Sub TipoIngresoSinDestino(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                      ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                      ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                      ByVal _IDUbicacion As Long, _
                                      ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                      ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                      ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                      ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, _
                                      ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' Picks the chain for the remainder without destination from three per-user settings. The
        ' three checks are separate If blocks, not ElseIf, but their conditions exclude each
        ' other, so at most one path runs. Example: verification "SI", location "SI" and
        ' confirmation "NO" goes to VerificaUbica. A verification value that is neither "SI" nor
        ' "NO", or a location value that is neither when verification is "SI", runs no receipt at
        ' all and leaves _TipoMensaje at 0, which Mensaje ignores.
        Dim VariablesPC As New VariablesPC_Class
        Dim VerificacionAutomatica, UbicacionAutomatica, ConfirmacionAutomatica As String

        VerificacionAutomatica = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.VerificacionAutomatica").Trim
        UbicacionAutomatica = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.UbicacionAutomatica").Trim
        ConfirmacionAutomatica = VariablesPC.ObtieneValor(_IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.ConfirmacionAutomatica").Trim

        If VerificacionAutomatica = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, Nothing, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
        End If
        If VerificacionAutomatica = "SI" And UbicacionAutomatica = "NO" Then
            VerificaNoUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                            _IDBodega, _IDUsuario, _
                            _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                            _IDUbicacion, _
                            _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                            _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                            _Observacion, _Cantidad, _
                            _IDRol, _IDNivelImpresionEtiqueta, _
                            _Ingreso, _TipoMensaje)
        End If
        If VerificacionAutomatica = "SI" And UbicacionAutomatica = "SI" Then
            ' Any confirmation value other than "NO", including an empty one, takes the full
            ' confirm chain.
            If ConfirmacionAutomatica = "NO" Then
                VerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                              _IDBodega, _IDUsuario, _
                              _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                              _IDUbicacion, _
                              _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                              _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                              _Observacion, _Cantidad, _
                              _IDRol, _IDNivelImpresionEtiqueta, _
                              _Ingreso, _TipoMensaje)
            Else
                VerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _
                              _IDBodega, _IDUsuario, _
                              _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                              _IDUbicacion, _
                              _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                              _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                              _Observacion, _Cantidad, _
                              _IDRol, _IDNivelImpresionEtiqueta, _
                              _Ingreso, _TipoMensaje)
            End If
        End If
    End Sub

    ' Recibe una partida sin destino

    Private Function RecibePartidaSinDestino()
        ' Receives the part of the pallet that DistribuyePallet could not assign to any
        ' destination row, read from txtCantidadSinDestino. Every other receipt attribute
        ' (container type, quality state, location, lots, invoice, dates, observation, role) comes
        ' from the stored per-user variables. The function declares no return type, and
        ' cmdAceptar_ServerClick does not use its result.
        Dim Ingreso As New Ingreso_Class
        Dim IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim IDDetalleIngreso As Integer = CInt(txtIDDetalleIngreso.Text)
        Dim IDBodega As Long = CLng(txtIDBodega.Text)
        Dim IDUsuario As String = User.Identity.Name
        Dim IDTipoContenedor As Integer
        Dim IDEstadoCalidad As String
        Dim IDArmado As Integer
        Dim IDUbicacion As Long
        Dim LoteFabricante As String
        Dim LoteProveedor As String
        Dim FacturaOriginal As String
        Dim NumeroPartidaOriginal As Integer
        Dim FechaFactura As Date = Nothing
        Dim FechaCaducidad As Date = Nothing
        Dim Observacion As String
        Dim Cantidad As Double
        Dim IDRol As Integer
        Dim IDNivelImpresionEtiqueta As Integer = CInt(txtIDNivelImpresionEtiqueta.Text)
        Dim TipoMensaje As Integer
        Dim VariablesPC As New VariablesPC_Class

        ' In Visual Basic an empty string compares equal to Nothing, so an empty box skips the
        ' whole receipt. DistribuyePallet empties this box when the destination rows absorb the
        ' full net quantity. When the box is filled, CDbl requires a number such as "37.5".
        If Not (txtCantidadSinDestino.Text = Nothing) Then

            Cantidad = CDbl(txtCantidadSinDestino.Text)

            IDTipoContenedor = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDTipoContenedor")
            ' The quality state is trimmed and upper-cased before it is sent.
            IDEstadoCalidad = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDEstadoCalidad").Trim.ToUpper
            IDUbicacion = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDUbicacion")
            LoteFabricante = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteFabricante").Trim
            LoteProveedor = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteProveedor").Trim
            FacturaOriginal = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FacturaOriginal").Trim
            NumeroPartidaOriginal = SSi(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"), Nothing, VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"))
            ' Mid keeps at most the first 200 characters of the trimmed observation.
            Observacion = Mid(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Observacion").Trim, 1, 200)
            IDRol = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDRol")

            ' Every receipt this page makes passes -1 as the assembly ID; ControlaRecibePartidaDI
            ' uses the same value.
            IDArmado = -1

            ' FechaFactura starts as Nothing, which for a Date is the default value
            ' (DateTime.MinValue). The stored text goes through ConvierteFecha only when CDate
            ' reads it as a different date, so a stored default stays the default. CDate throws if
            ' the stored text is not a date.
            If CDate(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura")) <> FechaFactura Then
                FechaFactura = General_Module.ConvierteFecha(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura"))
            End If
            If CDate(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad")) <> FechaCaducidad Then
                FechaCaducidad = General_Module.ConvierteFecha(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad"))
            End If

            ' _TipoMensaje is passed ByRef, so whichever helper runs writes its message code back
            ' into TipoMensaje here.
            TipoIngresoSinDestino(IDDocumentoIngreso, IDDetalleIngreso, _
                        IDBodega, IDUsuario, _
                        IDTipoContenedor, IDEstadoCalidad, IDArmado, _
                        IDUbicacion, _
                        LoteFabricante, LoteProveedor, FacturaOriginal, _
                        NumeroPartidaOriginal, FechaFactura, FechaCaducidad, _
                        Observacion, Cantidad, IDRol, IDNivelImpresionEtiqueta, _
                        Ingreso, TipoMensaje)
            ' The same Ingreso instance went through every helper, so an error from whichever
            ' receipt call ran is seen in this single check.
            If Not Ingreso.Err Then
                Mensaje(TipoMensaje)
            Else
                DisplayError(Me, Ingreso.ErrorStr)
            End If
        End If
        Ingreso = Nothing
    End Function


    Private Function DistribuyePallet() As Boolean

        ' Splits the pallet's net quantity over the grid's destination rows in whole boxes and
        ' writes each row's share into the last grid column, which RecibePartidaDI reads in the
        ' same request. The column before it must already hold each row's pending quantity, as
        ' RecorreGrid wrote it when the grid was bound. Returns False only when the net quantity
        ' is not positive.
        Dim NoRegistros As Long = DGDatos.Items.Count

        ' The weight boxes are turned into Double by implicit conversion, so an empty or
        ' non-numeric entry throws here.
        Dim PesoPallet As Double = txtPesoPallet.Text
        Dim CantidadALiberar As Double
        Dim Indice As Long

        Dim PesoTarima As Double = txtPesoTarima.Text
        Dim PesoTara As Double = txtPesoTara.Text

        Dim CajasPorPallet As Integer
        Dim ConjuntosPorLiberar As Integer
        Dim ConjuntosCreados As Double
        Dim CantidadTotal As Double
        Dim ConjuntoAMeter As Integer
        Dim UnidadesPorCaja As Double

        Dim EstatusRegresar As Boolean = False

        CajasPorPallet = CInt(txtCajasPorPallet.Text)
        ' Net quantity is the gross weight minus the base weight minus one tare per box. Worked
        ' case: gross 1000, base 20, tare 2 and 40 boxes give 1000 − 20 − 80 = 900, which is 22.5
        ' per box.
        CantidadTotal = PesoPallet - PesoTarima - (PesoTara * CajasPorPallet)
        UnidadesPorCaja = CantidadTotal / CajasPorPallet
        CantidadALiberar = 0

        ' Each box is one unit of distribution. CajasPorConjunto and the countdown of boxes still
        ' free both start at the box count, 40 in the example.
        CajasPorConjunto = CajasPorPallet
        ConjuntosPorLiberar = CajasPorPallet
        ' The field receives the rounded per-box quantity for the receipt calls, while the loop
        ' below keeps dividing by the unrounded local.
        Me.UnidadesPorCaja = Math.Round(UnidadesPorCaja, nDECIMALES)

        ' A zero or negative net, such as tares heavier than the gross weight, shows an error and
        ' returns False, so cmdAceptar_ServerClick runs no receipt.
        If CantidadTotal > 0 Then
            If NoRegistros > 0 Then

                ' Rows are taken in grid order, which by default is highest priority first as
                ' sorted by refreshGrid. The loop ends when the assigned quantity reaches the net
                ' or the rows run out, and rows after that point are not written.
                Do While CantidadALiberar < CantidadTotal And Indice < NoRegistros
                    ' A row's boxes are its pending quantity divided by the per-box quantity,
                    ' rounded with Math.Round's default round-half-to-even rule. In the example
                    ' 225 pending gives 10 boxes and 90 gives 4. A row asking for less than half a
                    ' box still gets one box.
                    ConjuntoAMeter = Math.Round(CDbl(DGDatos.Items(CInt(Indice)).Cells(DGDatos.Columns.Count - 2).Text) / UnidadesPorCaja)
                    If ConjuntoAMeter = 0 Then
                        ConjuntoAMeter = 1
                    End If
                    ' A row is capped at the boxes still free. Continuing the example, a row
                    ' asking for 1000 (44 boxes) after 14 boxes were given out gets the remaining
                    ' 26, which is 585, so the total is exactly 900.
                    If ConjuntosPorLiberar < ConjuntoAMeter Then
                        ConjuntoAMeter = ConjuntosPorLiberar
                    End If
                    ConjuntosPorLiberar = ConjuntosPorLiberar - ConjuntoAMeter
                    ConjuntosCreados = ConjuntoAMeter * UnidadesPorCaja
                    ' The row's quantity is whole boxes times the unrounded per-box quantity, so a
                    ' row can be given more or less than its pending amount.
                    DGDatos.Items(CInt(Indice)).Cells(DGDatos.Columns.Count - 1).Text = ConjuntosCreados.ToString
                    CantidadALiberar = CantidadALiberar + ConjuntosCreados
                    Indice = Indice + 1
                Loop
                ' Whatever the rows did not absorb goes to txtCantidadSinDestino for
                ' RecibePartidaSinDestino. For example, 900 net with rows asking only 225 and 90
                ' leaves 585. When the rows take everything, the box is emptied so that step does
                ' nothing.
                If CantidadALiberar < CantidadTotal And CantidadALiberar > 0 Then
                    txtCantidadSinDestino.Text = CStr(CantidadTotal - CantidadALiberar)
                Else
                    txtCantidadSinDestino.Text = Nothing
                End If
                EstatusRegresar = True
            Else
                ' With no destination rows, the whole net quantity is received without a
                ' destination.
                EstatusRegresar = True
                txtCantidadSinDestino.Text = CStr(CantidadTotal)
            End If
        Else
            DisplayError(Me, "La cantidad neta del pallet no es valida (" & CantidadTotal.ToString & ")")
        End If

        Return EstatusRegresar

    End Function

    ' Restra lo que ya se ha aduanalizado del detalle de ingreso (CantidadPedida - CantidadRecibida - CantidadAduana)

    Private Sub RecorreGrid()
        ' Runs after every bind. For each row it writes cell 4 minus cell 5 into the
        ' second-to-last column as the quantity still to receive, where an empty "&nbsp;" cell 5
        ' counts as 0; for example 500 and 120 give 380. The sum of all rows goes into
        ' txtTotalCantidad. Cell 4 is converted with no blank check, so it must hold a number.
        ' With no rows, CargaDetalleIngreso supplies the total instead.
        Dim NoRegistros As Long = DGDatos.Items.Count
        Dim Indice As Long
        Dim CantidadAduanaS, CantidadAduana, Cantidad As Double
        Dim CantidadRecibida As Double
        Dim Total As Double

        If NoRegistros > 0 Then
            For Indice = 0 To NoRegistros - 1
                CantidadAduanaS = CDbl(DGDatos.Items(CInt(Indice)).Cells(4).Text)
                If DGDatos.Items(CInt(Indice)).Cells(5).Text = "&nbsp;" Then
                    CantidadAduana = 0
                Else
                    CantidadAduana = CDbl(DGDatos.Items(CInt(Indice)).Cells(5).Text)
                End If
                If DGDatos.Items(CInt(Indice)).Cells(6).Text = "&nbsp;" Then
                    CantidadRecibida = Nothing
                Else
                    CantidadRecibida = CDbl(DGDatos.Items(CInt(Indice)).Cells(6).Text)
                End If
                Cantidad = CantidadAduanaS - CantidadAduana
                DGDatos.Items(CInt(Indice)).Cells(DGDatos.Columns.Count - 2).Text = Cantidad
                Total = Total + Cantidad
            Next
            ' This overwrites the 0 set by the header in DGDatos_ItemDataBound, and it is the
            ' value cmdAceptar_ServerClick tests to decide whether the line is complete.
            txtTotalCantidad.Text = Total
        Else
            CargaDetalleIngreso()
        End If
    End Sub

    ' Selecciona los destinos y sus cantidades y las pone dentro del grid

    Private Sub Grid(ByVal _DistribucionIngreso As DistribucionIngreso_Class)
        ' Shared by both refreshGrid overloads, which set only the sort. This method adds the
        ' filters taken from the page's text boxes and asks only for rows still pending
        ' (SeleccionaPorRecibir).
        Dim DS As System.Data.DataSet

        ' asigna filtros
        _DistribucionIngreso.IDDocumentoIngreso = txtDocto.Text.Trim
        _DistribucionIngreso.IDDetalleIngreso = CLng(txtIDDetalleIngreso.Text)
        _DistribucionIngreso.IDBodega = CLng(txtIDBodega.Text)

        DS = _DistribucionIngreso.Selecciona(DistribucionIngreso_Class.OpcionConsulta.SeleccionaPorRecibir)
        If Not _DistribucionIngreso.Err Then
            DGDatos.DataSource = DS
            ' DataBind raises DGDatos_ItemDataBound for the header, each row and the footer, which
            ' reset and add up the column totals. RecorreGrid has to come after it because the
            ' grid items exist only once the grid is bound.
            DGDatos.DataBind()
            RecorreGrid()
        Else
            DisplayError(Me, _DistribucionIngreso.ErrorStr)
        End If

        ' The DataSet is released whether or not the query reported an error, as long as one was
        ' returned.
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
    End Sub

    ' Ordena el grid por prioridad descendente

    Private Sub refreshGrid()
        ' Default view is highest priority first. lblSort is primed with the default field only
        ' while no sort is saved in ViewState; once refreshGrid(String) has saved a field and
        ' direction, this overload reuses them, so rebinding after a receipt keeps the user's
        ' chosen order.
        Dim DistribucionIngreso As New DistribucionIngreso_Class

        DistribucionIngreso.CampoOrdena = "D.IDPrioridad"
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = DistribucionIngreso.CampoOrdena
        DistribucionIngreso.TipoOrdena = "DESC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            DistribucionIngreso.CampoOrdena = CStr(ViewState("CampoOrdena"))
            DistribucionIngreso.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        Grid(DistribucionIngreso)
        DistribucionIngreso = Nothing
    End Sub

    ' Ordena el grid según el campo de ordenamiento

    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        ' Maps grid sort expressions to qualified query columns. Any other name is passed to
        ' CampoOrdena unchanged.
        Dim DistribucionIngreso As New DistribucionIngreso_Class

        Select Case _CampoOrdena
            Case "IDDestino"
                DistribucionIngreso.CampoOrdena = "DIn.IDDestino"
            Case "CantidadPedida"
                DistribucionIngreso.CampoOrdena = "DIn.CantidadPedida"
            Case "CantidadRecibida"
                DistribucionIngreso.CampoOrdena = "DIn.CantidadRecibida"
            Case "CantidadAduana"
                DistribucionIngreso.CampoOrdena = "DIn.CantidadAduana"
            Case Else
                DistribucionIngreso.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort holds the last raw field sorted ascending. The first click on CantidadPedida
        ' sorts ASC and stores it; a second click sorts DESC and clears the label, so a third
        ' click is ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            DistribucionIngreso.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            DistribucionIngreso.TipoOrdena = "ASC"
        End If
        ' The qualified field and the direction go to ViewState so the parameterless overload can
        ' reuse them on later postbacks.
        ViewState("CampoOrdena") = DistribucionIngreso.CampoOrdena
        ViewState("TipoOrdena") = DistribucionIngreso.TipoOrdena
        Grid(DistribucionIngreso)
        DistribucionIngreso = Nothing
    End Sub

    ' Suma la cantidad pedida + las cantidades recibidas en el grid

    Private Sub CeldaGrid(ByVal e As DataGridItemEventArgs)

        ' Called for each data row from DGDatos_ItemDataBound after the header reset the three
        ' boxes to 0. Cells 4, 5 and 6 add into txtCantidadPedida, txtCantidadRecibida and
        ' txtCantidadAduana, which the footer then shows. Each box must still hold a number,
        ' because its text is converted back on every row.
        If e.Item.Cells(4).Text <> "&nbsp;" Then
            ' Totals are kept in the text boxes and rounded to nDECIMALES at every addition.
            ' "&nbsp;" marks an empty cell, which is skipped.
            Me.txtCantidadPedida.Text = Math.Round(CDbl(Me.txtCantidadPedida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(4).Text), nDECIMALES)
        End If
        If e.Item.Cells(5).Text <> "&nbsp;" Then
            Me.txtCantidadRecibida.Text = Math.Round(CDbl(Me.txtCantidadRecibida.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(5).Text), nDECIMALES)
        End If
        If e.Item.Cells(6).Text <> "&nbsp;" Then
            Me.txtCantidadAduana.Text = Math.Round(CDbl(Me.txtCantidadAduana.Text), nDECIMALES) + Math.Round(CDbl(e.Item.Cells(6).Text), nDECIMALES)
        End If

    End Sub

    ' Permite etiquetar los conjuntos de un detalle de ingreso

    Private Sub EtiquetaDetalle()
        ' Prints labels for the receipt line once, after all destination rows were received. It
        ' uses IDTipoTransaccion as set by the last destination helper that ran. Only
        ' RecibePartidaDI calls it, and only when the label level is not Ninguna.
        Dim VariablesPC As New VariablesPC_Class
        Dim Etiqueta As New GeneraEtiqueta_Class
        Dim IDBodega As Long = CLng(txtIDBodega.Text)
        Dim IDCompania As Long = CLng(txtIDCompania.Text)
        Dim IDTipoIngreso As Integer = CInt(txtIDTipoIngreso.Text)
        Dim IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim IDDetalleIngreso As Integer = CInt(txtIDDetalleIngreso.Text)
        Dim IDUsuario As String = User.Identity.Name
        Dim IDNivelImpresionEtiqueta As Integer = CInt(txtIDNivelImpresionEtiqueta.Text)

        Etiqueta.DetalleIngreso(IDBodega, IDCompania, IDTipoIngreso, IDDocumentoIngreso, IDDetalleIngreso, IDUsuario, Me.IDTipoTransaccion, IDNivelImpresionEtiqueta, Nothing)
        ' A label failure is shown but does not stop or undo the receipt, and RecibePartidaDI
        ' still returns True.
        If Etiqueta.Err Then
            DisplayError(Me, Etiqueta.ErrorStr)
        End If

        Etiqueta = Nothing

    End Sub

    ' Permite mandar los mensajes segun el recibo de la partida

    Private Sub Mensaje(ByVal _TipoMensaje As Integer)
        ' Codes come from the receipt helpers: 1 for create only, 2 with verification, 3 with
        ' location, and 4 for the full confirm chain. Any other code, such as 0 when no helper
        ' ran, shows nothing.
        Select Case _TipoMensaje
            Case 1
                DisplayMsg(Me, "Recibo de producto", "Ingreso de producto terminado con exito")
            Case 2
                DisplayMsg(Me, "Recibo de producto", "Ingreso y verificacion de producto terminado con exito")
            Case 3
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y ubicacion de producto terminado con exito")
            Case 4
                DisplayMsg(Me, "Recibo de producto", "Ingreso, verificacion y arrastre de producto terminado con exito")
        End Select

    End Sub

    ' Verifica el recibo de partidas con distribucion por ubicaciones

    Private Sub VerificaUbicaConfirmaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                        ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                        ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                        ByVal _IDUbicacion As Long, _
                                        ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                        ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                        ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                        ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, _
                                        ByVal _PesarProducto As String, ByVal _Pesar As String, _
                                        ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' crea detalle, verifica, ubica y confirma
        If _PesarProducto = "NO" Then
            ' Destination version of VerificaUbicaConfirma. The weighing settings arrive as
            ' arguments, read once per row by ControlaRecibePartidaDI, and the row's destination
            ' is passed where the no-destination path passes Nothing. Besides the message code, it
            ' records the transaction type for labels: ConfirmaUbicacion for the full chain and
            ' CreaConjunto for a plain create.
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                                _IDBodega, _IDUsuario, _
                                                                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                                _IDUbicacion, _
                                                                _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                                _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                                _Observacion, "", "", _Cantidad, _
                                                                _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                                CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 4
            IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
        ElseIf _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbicaConfirma(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                                _IDBodega, _IDUsuario, _
                                                                _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                                _IDUbicacion, _
                                                                _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                                _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                                _Observacion, "", "", _Cantidad, _
                                                                _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                                CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 4
            IDTipoTransaccion = TipoTransaccion.ConfirmaUbicacion
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
            IDTipoTransaccion = TipoTransaccion.CreaConjunto
        End If
    End Sub

    ' Crea detalle, verifica y ubica

    Private Sub VerificaUbicaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                ByVal _IDUbicacion As Long, _
                                ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, _
                                ByVal _PesarProducto As String, ByVal _Pesar As String, _
                                ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' Create, verify and locate for one destination row. Either weighing setting equal to "NO"
        ' gives message 3 and transaction type 3 (AsignaUbicacion); otherwise the result is a
        ' plain create with message 1 and type 1 (CreaConjunto).
        If _PesarProducto = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                        _IDBodega, _IDUsuario, _
                                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                        _IDUbicacion, _
                                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                        _Observacion, "", "", _Cantidad, _
                                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                        CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 3
            IDTipoTransaccion = 3
        ElseIf _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerificaUbica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                        _IDBodega, _IDUsuario, _
                                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                        _IDUbicacion, _
                                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                        _Observacion, "", "", _Cantidad, _
                                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                        CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 3
            IDTipoTransaccion = 3
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
            IDTipoTransaccion = 1
        End If
    End Sub

    ' Verifca un recibo de partida con distribuciones

    Private Sub VerificaNoUbicaDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                  ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                  ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                  ByVal _IDUbicacion As Long, _
                                  ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                  ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                  ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                  ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, _
                                  ByVal _PesarProducto As String, ByVal _Pesar As String, _
                                  ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)
        ' crea detalle y verifica
        If _PesarProducto = "NO" Then
            ' Create and verify for one destination row. Either weighing setting equal to "NO"
            ' gives message 2 and transaction type 2 (VerificaConjunto); otherwise the result is a
            ' plain create with message 1 and type 1 (CreaConjunto).
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                   _IDBodega, _IDUsuario, _
                                                   _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                   _IDUbicacion, _
                                                   _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                   _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                   _Observacion, "", "", _Cantidad, _
                                                   _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                   CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 2
            IDTipoTransaccion = 2
        ElseIf _Pesar = "NO" Then
            _Ingreso.CreaIngresoDetalleConVerifica(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                                  _IDBodega, _IDUsuario, _
                                                  _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                                  _IDUbicacion, _
                                                  _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                                  _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                                  _Observacion, "", "", _Cantidad, _
                                                  _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                                  CajasPorConjunto, UnidadesPorCaja)
            _TipoMensaje = 2
            IDTipoTransaccion = 2
        Else
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
            IDTipoTransaccion = 1
        End If
    End Sub

    ' Permite ir a los métodos de verificar y ubicar por distribución dependiendo de la configuración del sistema

    Private Sub TipoIngresoDI(ByVal _IDDocumentoIngreso As String, ByVal _IDDetalleIngreso As Integer, _
                                ByVal _IDBodega As Long, ByVal _IDUsuario As String, _
                                ByVal _IDTipoContenedor As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDArmado As Integer, _
                                ByVal _IDUbicacion As Long, _
                                ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, ByVal _FacturaOriginal As String, _
                                ByVal _NumeroPartidaOriginal As Integer, ByVal _FechaFactura As Date, ByVal _FechaCaducidad As Date, _
                                ByVal _Observacion As String, ByVal _Cantidad As Double, _
                                ByVal _IDRol As Integer, ByVal _IDNivelImpresionEtiqueta As Integer, ByVal _IDDestino As String, _
                                ByVal _PesarProducto As String, ByVal _Pesar As String, _
                                ByVal _VerificacionAutomatica As String, ByVal _UbicacionAutomatica As String, ByVal _ConfirmacionAutomatica As String, _
                                ByVal _Ingreso As Ingreso_Class, ByRef _TipoMensaje As Integer)

        ' Same three-way choice as TipoIngresoSinDestino, but with the settings passed in. Only
        ' the "NO" verification branch sets IDTipoTransaccion here; the other branches leave that
        ' to the helper they call. When no branch matches, nothing is received for the row,
        ' _TipoMensaje stays 0 and IDTipoTransaccion keeps its earlier value.
        If _VerificacionAutomatica = "NO" Then
            _Ingreso.CreaIngresoDetalle(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, "", "", _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, Nothing, _IDDestino, _
                                        CajasPorConjunto, UnidadesPorCaja, Nothing)
            _TipoMensaje = 1
            IDTipoTransaccion = 1
        End If
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "NO" Then
            VerificaNoUbicaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _
                              _IDBodega, _IDUsuario, _
                              _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                              _IDUbicacion, _
                              _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                              _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                              _Observacion, _Cantidad, _
                              _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _PesarProducto, _Pesar, _
                              _Ingreso, _TipoMensaje)
        End If
        If _VerificacionAutomatica = "SI" And _UbicacionAutomatica = "SI" Then
            ' Any confirmation value other than "NO" selects the confirm chain.
            If _ConfirmacionAutomatica = "NO" Then
                VerificaUbicaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                  _IDBodega, _IDUsuario, _
                                  _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                  _IDUbicacion, _
                                  _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                  _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                  _Observacion, _Cantidad, _
                                  _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _PesarProducto, _Pesar, _
                                  _Ingreso, _TipoMensaje)
            Else
                VerificaUbicaConfirmaDI(_IDDocumentoIngreso, _IDDetalleIngreso, _
                                        _IDBodega, _IDUsuario, _
                                        _IDTipoContenedor, _IDEstadoCalidad, _IDArmado, _
                                        _IDUbicacion, _
                                        _LoteFabricante, _LoteProveedor, _FacturaOriginal, _
                                        _NumeroPartidaOriginal, _FechaFactura, _FechaCaducidad, _
                                        _Observacion, _Cantidad, _
                                        _IDRol, _IDNivelImpresionEtiqueta, _IDDestino, _PesarProducto, _Pesar, _
                                        _Ingreso, _TipoMensaje)
            End If
        End If
    End Sub

    ' Recibe una partida con distribuciones

    Private Function ControlaRecibePartidaDI( _
                         ByVal _IDDestino As String, _
                         ByVal _LoteFabricante As String, ByVal _LoteProveedor As String, _
                         ByVal _Cantidad As Double) As Boolean
        ' Receives one destination row. It gathers receipt attributes from the stored per-user
        ' variables, replaces the lots with the row's own when present, routes through
        ' TipoIngresoDI, and returns True only if Ingreso reported no error. Each row gets a fresh
        ' Ingreso, so an error on one row does not carry into the next.
        Dim VariablesPC As New VariablesPC_Class
        Dim Ingreso As New Ingreso_Class
        Dim IDDocumentoIngreso As String = txtDocto.Text.Trim
        Dim IDDetalleIngreso As Integer = CInt(txtIDDetalleIngreso.Text)
        Dim IDBodega As Long = CLng(txtIDBodega.Text)
        Dim IDUsuario As String = User.Identity.Name
        Dim IDTipoContenedor As Integer
        Dim IDEstadoCalidad As String
        Dim IDArmado As Integer
        Dim IDUbicacion As Long
        Dim FacturaOriginal As String
        Dim NumeroPartidaOriginal As Integer
        Dim FechaFactura As Date = Nothing
        Dim FechaCaducidad As Date = Nothing
        Dim Observacion As String
        Dim IDRol As Integer
        Dim IDNivelImpresionEtiqueta As Integer = CInt(txtIDNivelImpresionEtiqueta.Text)
        Dim TipoMensaje As Integer

        'Permisos del Usuario
        Dim PesarProducto, Pesar, VerificacionAutomatica, UbicacionAutomatica, ConfirmacionAutomatica As String
        Dim RecibePartida As Boolean = False


        ' The logged-in name serves only as the key for this lookup. IDUsuario is replaced by the
        ' stored user ID, and every later lookup and the receipt itself use that stored ID, so
        ' this line must stay ahead of the others.
        IDUsuario = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDUsuario").Trim

        'permisos
        IDTipoContenedor = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDTipoContenedor")
        IDEstadoCalidad = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDEstadoCalidad").Trim.ToUpper
        IDArmado = -1
        IDUbicacion = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDUbicacion")

        ' A lot that is Nothing or empty (Visual Basic treats both as equal to Nothing) falls back
        ' to the stored lot. RecibePartidaDI passes Nothing for a blank grid cell.
        If _LoteFabricante = Nothing Then
            _LoteFabricante = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteFabricante").Trim
        End If
        If _LoteProveedor = Nothing Then
            _LoteProveedor = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.LoteProveedor").Trim
        End If

        FacturaOriginal = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FacturaOriginal").Trim
        NumeroPartidaOriginal = SSi(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"), Nothing, VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.NumeroPartidaOriginal"))

        ' Same date handling as RecibePartidaSinDestino: the stored text is converted only when
        ' CDate reads it as something other than the default Date.
        If CDate(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura")) <> FechaFactura Then
            FechaFactura = General_Module.ConvierteFecha(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaFactura"))
        End If
        If CDate(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad")) <> FechaCaducidad Then
            FechaCaducidad = General_Module.ConvierteFecha(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.FechaCaducidad"))
        End If

        Observacion = Mid(VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Observacion").Trim, 1, 200)
        IDRol = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDRol")

        ' All five routing settings are read here for every row and handed down, so the
        ' destination helpers do not read them again.
        PesarProducto = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.PesarProducto").Trim
        Pesar = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Pesar").Trim
        VerificacionAutomatica = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.VerificacionAutomatica").Trim
        UbicacionAutomatica = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.UbicacionAutomatica").Trim
        ConfirmacionAutomatica = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.ConfirmacionAutomatica").Trim

        TipoIngresoDI(IDDocumentoIngreso, IDDetalleIngreso, _
                    IDBodega, IDUsuario, _
                    IDTipoContenedor, IDEstadoCalidad, IDArmado, _
                    IDUbicacion, _
                    _LoteFabricante, _LoteProveedor, FacturaOriginal, _
                    NumeroPartidaOriginal, FechaFactura, FechaCaducidad, _
                    Observacion, _Cantidad, IDRol, IDNivelImpresionEtiqueta, CStr(_IDDestino), _
                    PesarProducto, Pesar, VerificacionAutomatica, UbicacionAutomatica, ConfirmacionAutomatica, _
                    Ingreso, _
                    TipoMensaje)
        ' On success Mensaje is called for this row, so a pallet spread over several rows calls it
        ' once per received row.
        If Not Ingreso.Err Then
            RecibePartida = True
            Mensaje(TipoMensaje)
        Else
            DisplayError(Me, Ingreso.ErrorStr)
        End If

        Ingreso = Nothing
        VariablesPC = Nothing

        Return RecibePartida
    End Function

    ' Recorre los destinos y la cantidad del grid de distribución

    Private Function RecibePartidaDI() As Boolean

        ' Walks the grid rows in order and receives the quantity DistribuyePallet wrote into the
        ' last column. The first failed row ends the loop and makes the function return False;
        ' rows already received stay received, and cmdAceptar_ServerClick then skips the remainder
        ' without destination. An empty grid returns True, so the whole pallet goes to
        ' RecibePartidaSinDestino.
        Dim NoRegistros As Long = DGDatos.Items.Count
        Dim Indice As Long
        Dim IDDestino, LoteFabricante, LoteProveedor As String
        Dim CantidadRecibir As Double
        Dim IDNivelImpresionEtiqueta As Integer
        Dim RecibePartida As Boolean

        IDNivelImpresionEtiqueta = txtIDNivelImpresionEtiqueta.Text

        RecibePartida = False

        If NoRegistros > 0 Then
            For Indice = 0 To NoRegistros - 1
                ' Cell 0 is the destination ID, which is later converted with CInt and must be an
                ' integer. Cells 2 and 3 are the manufacturer and supplier lots, where "&nbsp;"
                ' marks an empty bound cell. An empty lot becomes Nothing, so the stored default
                ' lot is used.
                IDDestino = DGDatos.Items(CInt(Indice)).Cells(0).Text
                If Not (DGDatos.Items(CInt(Indice)).Cells(2).Text = "&nbsp;") Then
                    LoteFabricante = DGDatos.Items(CInt(Indice)).Cells(2).Text
                Else
                    LoteFabricante = Nothing
                End If
                If DGDatos.Items(CInt(Indice)).Cells(3).Text <> "&nbsp;" Then
                    LoteProveedor = DGDatos.Items(CInt(Indice)).Cells(3).Text
                Else
                    LoteProveedor = Nothing
                End If
                ' A blank last cell compares equal to Nothing and means there is nothing to
                ' receive for the row.
                If Not DGDatos.Items(CInt(Indice)).Cells(DGDatos.Columns.Count - 1).Text = Nothing Then
                    CantidadRecibir = CDbl(DGDatos.Items(CInt(Indice)).Cells(DGDatos.Columns.Count - 1).Text)
                Else
                    CantidadRecibir = 0
                End If
                ' Rows with zero to receive count as success and do not call
                ' ControlaRecibePartidaDI.
                If CantidadRecibir > 0 Then
                    RecibePartida = ControlaRecibePartidaDI( _
                                    IDDestino, _
                                    LoteFabricante, LoteProveedor, _
                                    CantidadRecibir)
                Else
                    RecibePartida = True
                End If
                If Not RecibePartida Then
                    Exit For
                End If
            Next
            ' Labels are printed once for the whole line, after the loop, and only when every
            ' attempted row succeeded.
            If RecibePartida Then
                If Not IDNivelImpresionEtiqueta = NivelImpresionEtiqueta.Ninguna Then
                    EtiquetaDetalle()
                End If

            End If
        Else
            RecibePartida = True
        End If

        Return RecibePartida

    End Function

#End Region

#Region " Código generado "

    ' Inicializa los valores de la forma

    Private Sub InicializaForma()

        ' First-load setup. It copies the stored per-user values for warehouse, document, receipt
        ' type, line, company, product, quantity and label level into the page's text boxes; from
        ' then on every method reads these boxes rather than the stored values. The warehouse and
        ' product descriptions are looked up by ID, so those IDs must convert with CLng.
        ' refreshGrid then loads the pending distribution rows.
        Dim VariablesPC As New VariablesPC_Class
        Dim IDUsuario As String = User.Identity.Name

        txtIDBodega.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtDocto.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDDocumentoIngreso")
        txtIDTipoIngreso.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDTipoIngreso")
        txtIDDetalleIngreso.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDDetalleIngreso")
        txtIDCompania.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDCompania")
        txtProductoID.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDProducto").Trim
        txtProductoDesc.Text = Producto_Class.readIndex(CLng(txtIDCompania.Text), txtProductoID.Text.Trim)
        txtCantidad.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.Cantidad")
        txtIDNivelImpresionEtiqueta.Text = VariablesPC.ObtieneValor(IDUsuario, "/LORSANIX/Entradas/ent_RecepcionPartida.aspx.IDNivelImpresionEtiqueta")

        refreshGrid()

        VariablesPC = Nothing

    End Sub

    ' Valida los permisos del usurio

    Private Sub ValidaPermisos()
        ' Runs on every request before anything else in Page_Load. On a postback the page's
        ' security cookie is removed first, then Seguridad.Valida checks the user name and the
        ' session role against this page's fixed arguments.
        Dim Seguridad As New Seguridad_Class

        ' Obtener una llave para ésta página. Ésta llave debe mandarse en las formas siguientes.
        If Page.IsPostBack Then
            Seguridad.EliminaCookie(Page)
        Else
        End If

        If Not Seguridad.Valida(User.Identity.Name, _
                          CInt(Me.Session("Rol")), _
                          1, 2, 15, 5) Then
            ' Response.Redirect with only a URL ends the current response, so a denied user never
            ' reaches InicializaForma or any button handler.
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If

        Seguridad = Nothing
    End Sub

    ' Llamada a la inicialización y validación de permisos de la forma

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Access is checked on every request. The form is filled only on the first load, because
        ' on postbacks the text boxes and grid keep their state and cmdAceptar_ServerClick depends
        ' on it.
        ValidaPermisos()
        If Not Page.IsPostBack Then
            InicializaForma()
        Else
        End If
    End Sub

    ' Realiza las sumatorias de la cantidad pedida + las cantidades recibidas de las distribuciones

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        ' The header resets the four totals to 0 so that a rebind does not add onto earlier sums.
        ' Each data or alternating row adds its values through CeldaGrid. The footer shows the row
        ' count and the three sums rounded to nDECIMALES.
        Select Case e.Item.ItemType
            Case ListItemType.Header
                txtCantidadPedida.Text = 0
                txtCantidadRecibida.Text = 0
                txtCantidadAduana.Text = 0
                txtTotalCantidad.Text = 0
            Case ListItemType.Item
                CeldaGrid(e)
            Case ListItemType.AlternatingItem
                CeldaGrid(e)
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
                e.Item.Cells(4).Text = CStr(Math.Round(CDbl(txtCantidadPedida.Text), nDECIMALES))
                e.Item.Cells(5).Text = CStr(Math.Round(CDbl(txtCantidadRecibida.Text), nDECIMALES))
                e.Item.Cells(6).Text = CStr(Math.Round(CDbl(txtCantidadAduana.Text), nDECIMALES))
        End Select
    End Sub

    ' Recibe una partida por distribución sin destino

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        ' Each step runs only if the previous one returned True: split the net weight over the
        ' destination rows, receive those rows and print labels, then receive any remainder
        ' without a destination.
        If DistribuyePallet() = True Then
            If RecibePartidaDI() = True Then
                RecibePartidaSinDestino()
            End If
        End If
        ' The grid is rebound whatever happened above, which recomputes the pending total and
        ' overwrites the quantities DistribuyePallet wrote, so those quantities exist only for
        ' this request.
        refreshGrid()
        Dim TotalCantidad As Double

        ' An empty total compares equal to Nothing and leaves TotalCantidad at 0, which counts as
        ' finished.
        If txtTotalCantidad.Text <> Nothing Then
            TotalCantidad = CDbl(txtTotalCantidad.Text)
        End If
        ' When nothing is left to receive the receipt ends with a message; if nDECIMALES were 2, a
        ' leftover of 0.004 would round to 0 and count as finished. Otherwise the pallet weight is
        ' cleared so the next pallet can be weighed.
        If Math.Round(TotalCantidad, nDECIMALES) <= 0 Then
            DisplayMsg(Me, "Recibo de producto por pesos", "Recibo de partida terminado", True)
        Else
            txtPesoPallet.Text = Nothing
        End If


    End Sub

#End Region


End Class
