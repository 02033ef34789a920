' Runs the handheld flow that moves picked product from a staging location to a dock, entirely as
' forms on this one mobile page. The user enters a staging location, then a product, confirms the
' quantity to reserve, then chooses a delivery group and confirms the dock by typing its sequence
' label. Which form is showing is kept in the per-user variable FormaActual, and FormaAnterior for
' the exit screen, through VariablesRF_Class, so Page_Load, _errorResume and the cancel handlers
' can show the same screen on a later request. Each button handler first checks ValidaFormaRF for
' its own form, and on any failure shows frmError with the text the helper routines put in
' lblErrorMsg. DatosSurtir is rebuilt on every request, so each routine reloads its ids from the
' per-user variables before calling SurtidoConsolidado_Class. _goBack deletes all of the user's
' variables, so anything needed later must be written before it is called.
Option Strict Off

Imports System.Web.UI.MobileControls


Public Class ra_UbicaEnAnden
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Compared with the user's stored "URL" variable in Page_Load and _errorResume to decide
    ''' whether the saved screen state belongs to this page, and passed to ValidaPermisosRF and
    ''' ValidaFormaRF. It must match the path the page is served from, or saved state would send the
    ''' user away on every first load.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/TareaAutomatica/ra_UbicaEnAnden.aspx"
    ''' <summary>
    ''' A new instance on every request, because page fields are not carried between postbacks.
    ''' Routines therefore fill the ids they need from VariablesRF_Class, or from earlier steps of
    ''' the same request, before passing it to SurtidoConsolidado_Class.
    ''' </summary>
    Private DatosSurtir As New DatosSurtir_Class
    ''' <summary>
    ''' Never created here. It is handed to ObtieneDatosProductoPorProcesar together with
    ''' DatosSurtir, and _MuestraDatosSurtido reads it only after that call returns True.
    ''' </summary>
    Private DatosSurtido As DatosSurtido_Class
    ''' <summary>
    ''' Row count of the dock query, set by _CargaDestinos. _UbicaPaquetesEnAnden branches on it: 0
    ''' returns to the menu, 1 takes the single-dock path, and more than 1 creates subpackages and
    ''' shows the product list.
    ''' </summary>
    Private _nDestinos As Integer    'Cantidad de Andenes por ubicar
    ''' <summary>
    ''' Row count from _CargaProductos. It is reset to 0 first, so a failed query leaves 0 and
    ''' _ActivafrmSelProductoAUbicar treats it like an empty list.
    ''' </summary>
    Private _nProductos As Integer   'Cantidad de productos por ubicar

    ''' <summary>
    ''' Both list commands are rebuilt in Page_Load on every request, before any list event runs.
    ''' The name "Seleccionar" is what olProductos_command and olDestinos_command test for, so the
    ''' constructor arguments and those checks must stay in step.
    ''' </summary>
    Public cmdSelDestinos As ObjectListCommand
    Public cmdSelProductos As ObjectListCommand


#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents Devicespecific6 As DeviceSpecific
    Protected WithEvents PanelSeleccionEquipo As Panel
    Protected WithEvents frmSeleccionEquipo As Form
    Protected WithEvents Devicespecific9 As DeviceSpecific
    Protected WithEvents PanelSeleccionEstacion As Panel
    Protected WithEvents frmSeleccionEstacion As Form
    Protected WithEvents Devicespecific7 As DeviceSpecific
    Protected WithEvents PanelEtiquetaMaestra As Panel
    Protected WithEvents frmEtiquetaMaestra As Form
    Protected WithEvents Devicespecific2 As DeviceSpecific
    Protected WithEvents PanelLocalidadInicial As Panel
    Protected WithEvents frmLocalidadInicial As Form
    Protected WithEvents Devicespecific15 As DeviceSpecific
    Protected WithEvents PanelConfirmaSalirSurtido As Panel
    Protected WithEvents frmConfirmaSalirSurtido As Form
    Protected WithEvents Devicespecific10 As DeviceSpecific
    Protected WithEvents PanelValidaProducto As Panel
    Protected WithEvents frmValidaProducto As Form
    Protected WithEvents Devicespecific1 As DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As Panel
    Protected WithEvents frmSeleccionProducto As Form
    Protected WithEvents Devicespecific3 As DeviceSpecific
    Protected WithEvents PanelUbicacionFinal As Panel
    Protected WithEvents frmUbicacionFinal As Form
    Protected WithEvents Devicespecific4 As DeviceSpecific
    Protected WithEvents PanelError As Panel
    Protected WithEvents frmError As Form
    Protected WithEvents Devicespecific17 As DeviceSpecific
    Protected WithEvents PanelNoAcceso As Panel
    Protected WithEvents frmNoAcceso As Form
    Protected WithEvents StyleSheet1 As StyleSheet
    Protected WithEvents PanelUbicacionEtiqueta As Panel
    Protected WithEvents frmSeleccionUbicacionEtiqueta As Form
    Protected WithEvents PanelSolicitaProducto As Panel
    Protected WithEvents frmSolicitaProducto As Form
    Protected WithEvents PanelConfirmaSalirProceso As Panel
    Protected WithEvents frmConfirmaSalirProceso As Form
    Protected WithEvents Devicespecific12 As DeviceSpecific
    Protected WithEvents PanelSeleccionaDestino As Panel
    Protected WithEvents frmSeleccionaDestino As Form
    Protected WithEvents Devicespecific14 As DeviceSpecific
    Protected WithEvents PanelSelProductoAUbicar As Panel
    Protected WithEvents frmSelProductoAUbicar As Form
    Protected WithEvents PanelConfirmacionAnden As Panel
    Protected WithEvents frmConfirmacionAnden As Form
    Protected WithEvents Form1 As Form
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the product list every time the screen is shown, including when _ActivaForma
    ''' restores it after an error, so the rows always come from a fresh query. With no rows, or
    ''' after a query error, the user's variables are deleted and the browser goes to the menu.
    ''' </summary>
    Private Sub _ActivafrmSelProductoAUbicar()
        _CargaProductos()
        If _nProductos > 0 Then
            Me.ActiveForm = Me.frmSelProductoAUbicar
        Else
            _goBack()
        End If
    End Sub

    ''' <summary>
    ''' Shows the dock, its location and the sequence label the user must scan. Values already set
    ''' in this request by olProductos_command or _CargaDestinos are used as they are. Any that are
    ''' still zero or empty, as when the screen is restored through _ActivaForma, are reloaded from
    ''' the per-user variables.
    ''' </summary>
    Private Sub _ActivafrmConfirmacionAnden()
        Dim lblmsgConfAnden As Label = Me.PanelConfirmacionAnden.Content.FindControl("lblmsgConfAnden")
        Dim lblAnden As Label = Me.PanelConfirmacionAnden.Content.FindControl("lblAnden")
        Dim lblUbicacionAnden As Label = Me.PanelConfirmacionAnden.Content.FindControl("lblUbicacionAnden")
        Dim lblEtiquetaSecuencia As Label = Me.PanelConfirmacionAnden.Content.FindControl("lblEtiquetaSecuencia")
        Dim txtEtiquetaSecuencia As TextBox = Me.PanelConfirmacionAnden.Content.FindControl("txtEtiquetaSecuencia")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsAnden As New Anden_Class

        ' The dock name is not kept as a variable, so it is looked up only on the reload path. If
        ' the Anden_Class lookup reports Err, the label shows the id followed by an empty name.
        If Me.DatosSurtir.IDAnden = 0 Then
            Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            Me.DatosSurtir.IDAnden = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDAnden")
            With clsAnden
                .IDBodega = Me.DatosSurtir.IDBodega
                .IDAnden = Me.DatosSurtir.IDAnden
                .SeleccionaProceso()

                If Not .Err Then
                    Me.DatosSurtir.NombreAnden = .Nombre
                End If
            End With
        End If
        If Me.DatosSurtir.IDUbicacionDestino = 0 Then
            Me.DatosSurtir.IDUbicacionDestino = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionDestino")
        End If
        ' For a String, VB's "= Nothing" is also true for an empty string, so a label that is ""
        ' is reloaded the same way as one that was never set.
        If Me.DatosSurtir.EtiquetaSecuencia = Nothing Then
            Me.DatosSurtir.EtiquetaSecuencia = VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaSecuencia")
        End If

        lblmsgConfAnden.Text = "Debe llevar el producto al anden y confirmar su ubicacion en la etiqueta"
        lblAnden.Text = Me.DatosSurtir.IDAnden.ToString & " " & Me.DatosSurtir.NombreAnden
        lblUbicacionAnden.Text = Me.DatosSurtir.IDUbicacionDestino.ToString
        lblEtiquetaSecuencia.Text = Me.DatosSurtir.EtiquetaSecuencia
        ' Clears any label typed on an earlier visit, so the user has to scan again before
        ' cmdAceptaEtiquetaSec_Click compares it.
        txtEtiquetaSecuencia.Text = Nothing
        VariablesRF = Nothing
        clsAnden = Nothing

        Me.ActiveForm = frmConfirmacionAnden

    End Sub
    ''' <summary>
    ''' Reloads the warehouse, staging location, company and product ids, then asks
    ''' ObtieneDatosProductoPorProcesar for the next record of that product to work on. When there
    ''' is one, its details are shown with an empty quantity box. Otherwise FormaActual moves to the
    ''' product prompt and that prompt is shown, so the user can enter another product.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim VerificaSurtido As Object

        Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
        Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me.DatosSurtir.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")
        Me.DatosSurtir.IDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Me.DatosSurtir.IDProducto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        VerificaSurtido = clsSurtidoCons.ObtieneDatosProductoPorProcesar(Me.DatosSurtir, Me.DatosSurtido)
        ' NumeroPaquete is stored because the accept postback rebuilds DatosSurtir, and
        ' _ApartaRegistrosParaUbicar reads the package number back from this variable.
        If VerificaSurtido = True Then
            VariablesRF.Escribe(Me.User.Identity.Name, "NumeroPaquete", Me.DatosSurtir.NumeroPaquete)
        End If

        If VerificaSurtido = True Then
            _MuestraDatosSurtido("SI")
            Me.ActiveForm = Me.frmSeleccionProducto
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            _ActivafrmSolicitaProducto()
        End If

        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Fills the product screen from DatosSurtido. Each caption and value pair is hidden when its
    ''' source is zero or Nothing and shown otherwise. An sVerificaSurtido of "SI" leaves the
    ''' quantity box empty so the user must type the amount; any other value pre-fills the box with
    ''' CantidadTotal. The only caller here passes "SI".
    ''' </summary>
    Private Sub _MuestraDatosSurtido(ByVal sVerificaSurtido As String)
        Dim lblProducto As Label
        Dim lblProductoID As Label
        Dim lblProductoDesc As Label
        Dim lblLote As Label
        Dim lblLoteDesc As Label
        Dim lblCalidad As Label
        Dim lblCalidadDesc As Label
        Dim lblCajaXConjunto As Label
        Dim lblCajaXConjuntoDesc As Label
        Dim lblUnidadXCaja As Label
        Dim lblUnidadXCajaDesc As Label
        Dim lblContenedor As Label
        Dim lblContenedorDesc As Label
        Dim lblCantidad As Label
        Dim lblCantidadDesc As Label
        Dim lblCantidadCajas As Label
        Dim lblCantidadCajasDesc As Label
        Dim lblUnidades As Label
        Dim lblUnidadesDesc As Label
        Dim lblCantidadConf As Label
        Dim txtCantidadConf As TextBox
        Dim cmdAceptaCantidad As Command
        Dim cmdCancelaCantidad As Command
        Dim lblDestino As Label
        Dim lblDestinoID As Label
        Dim lblDestinoDesc As Label
        Dim lblIDDocumentoSalida As Label
        Dim VariablesRF As New VariablesRF_Class


        lblProducto = Me.PanelSeleccionProducto.Content.FindControl("lblProducto")
        lblProductoID = Me.PanelSeleccionProducto.Content.FindControl("lblProductoID")
        lblProductoDesc = Me.PanelSeleccionProducto.Content.FindControl("lblProductoDesc")
        lblLote = Me.PanelSeleccionProducto.Content.FindControl("lblLote")
        lblLoteDesc = Me.PanelSeleccionProducto.Content.FindControl("lblLoteDesc")
        lblCalidad = Me.PanelSeleccionProducto.Content.FindControl("lblCalidad")
        lblCalidadDesc = Me.PanelSeleccionProducto.Content.FindControl("lblCalidadDesc")
        lblCajaXConjunto = Me.PanelSeleccionProducto.Content.FindControl("lblCajaXConjunto")
        lblCajaXConjuntoDesc = Me.PanelSeleccionProducto.Content.FindControl("lblCajaXConjuntoDesc")
        lblUnidadXCaja = Me.PanelSeleccionProducto.Content.FindControl("lblUnidadXCaja")
        lblUnidadXCajaDesc = Me.PanelSeleccionProducto.Content.FindControl("lblUnidadXCajaDesc")
        lblContenedor = Me.PanelSeleccionProducto.Content.FindControl("lblContenedor")
        lblContenedorDesc = Me.PanelSeleccionProducto.Content.FindControl("lblContenedorDesc")
        lblCantidad = Me.PanelSeleccionProducto.Content.FindControl("lblCantidad")
        lblCantidadDesc = Me.PanelSeleccionProducto.Content.FindControl("lblCantidadDesc")
        lblCantidadCajas = Me.PanelSeleccionProducto.Content.FindControl("lblCantidadCajas")
        lblCantidadCajasDesc = Me.PanelSeleccionProducto.Content.FindControl("lblCantidadCajasDesc")
        lblUnidades = Me.PanelSeleccionProducto.Content.FindControl("lblUnidades")
        lblUnidadesDesc = Me.PanelSeleccionProducto.Content.FindControl("lblUnidadesDesc")
        lblCantidadConf = Me.PanelSeleccionProducto.Content.FindControl("lblCantidadConf")
        txtCantidadConf = Me.PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        cmdAceptaCantidad = Me.PanelSeleccionProducto.Content.FindControl("cmdAceptaCantidad")
        cmdCancelaCantidad = Me.PanelSeleccionProducto.Content.FindControl("cmdCancelaCantidad")
        lblDestino = Me.PanelSeleccionProducto.Content.FindControl("lblDestino")
        lblDestinoID = Me.PanelSeleccionProducto.Content.FindControl("lblDestinoID")
        lblDestinoDesc = Me.PanelSeleccionProducto.Content.FindControl("lblDestinoDesc")
        lblIDDocumentoSalida = Me.PanelSeleccionProducto.Content.FindControl("lblIDDocumentoSalida")

        ' For numeric types, Nothing compares equal to zero, and for strings to the empty string,
        ' so either kind of missing id hides the product rows.
        If Me.DatosSurtido.IDProducto = Nothing Then
            lblProducto.Visible = False
            lblProductoID.Visible = False
            lblProductoDesc.Visible = False
            lblProductoID.Text = Nothing
            lblProductoDesc.Text = Nothing
        Else
            lblProducto.Visible = True
            lblProductoID.Visible = True
            lblProductoDesc.Visible = True
            lblProductoID.Text = Me.DatosSurtido.IDProducto
            lblProductoDesc.Text = Me.DatosSurtido.NombreProducto
        End If

        If Me.DatosSurtido.Lote = Nothing Then
            lblLote.Visible = False
            lblLoteDesc.Visible = False
            lblLoteDesc.Text = Nothing
        Else
            lblLote.Visible = True
            lblLoteDesc.Visible = True
            ' The caption label itself takes IDTipoLote, so the lot row reads as the lot type
            ' followed by the lot value rather than a fixed caption.
            lblLote.Text = Me.DatosSurtido.IDTipoLote
            lblLoteDesc.Text = Me.DatosSurtido.Lote
        End If

        If Me.DatosSurtido.IDEstadoCalidad = Nothing Then
            lblCalidad.Visible = False
            lblCalidadDesc.Visible = False
            lblCalidadDesc.Text = Nothing
        Else
            lblCalidad.Visible = True
            lblCalidadDesc.Visible = True
            lblCalidadDesc.Text = Me.DatosSurtido.NombreEstadoCalidad
        End If

        If Me.DatosSurtido.CajaXConjunto = 0 Then
            lblCajaXConjunto.Visible = False
            lblCajaXConjuntoDesc.Visible = False
            lblCajaXConjuntoDesc.Text = Nothing
        Else
            lblCajaXConjunto.Visible = True
            lblCajaXConjuntoDesc.Visible = True
            lblCajaXConjuntoDesc.Text = Me.DatosSurtido.CajaXConjunto
        End If

        If Me.DatosSurtido.UnidadXCaja = 0 Then
            lblUnidadXCaja.Visible = False
            lblUnidadXCajaDesc.Visible = False
            lblUnidadXCajaDesc.Text = Nothing
        Else
            lblUnidadXCaja.Visible = True
            lblUnidadXCajaDesc.Visible = True
            lblUnidadXCajaDesc.Text = Me.DatosSurtido.UnidadXCaja
        End If

        If Me.DatosSurtido.IDTipoContenedor = 0 Then
            lblContenedor.Visible = False
            lblContenedorDesc.Visible = False
            lblContenedorDesc.Text = Nothing
        Else
            lblContenedor.Visible = True
            lblContenedorDesc.Visible = True
            lblContenedorDesc.Text = Me.DatosSurtido.NombreTipoContenedor
        End If

        ' When there is no total, the confirmation box is hidden as well. _ValidaCantidad would
        ' then see empty text and reject the accept with "No ha indicado la cantidad a tomar".
        If Me.DatosSurtido.CantidadTotal = 0 Then
            lblCantidad.Visible = False
            lblCantidadDesc.Visible = False
            lblCantidadConf.Visible = False
            txtCantidadConf.Visible = False
            lblCantidadDesc.Text = Nothing
            txtCantidadConf.Text = Nothing
        Else
            lblCantidad.Visible = True
            lblCantidadDesc.Visible = True
            lblCantidadConf.Visible = True
            txtCantidadConf.Visible = True
            lblCantidadDesc.Text = Me.DatosSurtido.CantidadTotal
            If sVerificaSurtido = "SI" Then
                txtCantidadConf.Text = Nothing
            Else
                txtCantidadConf.Text = Me.DatosSurtido.CantidadTotal
            End If
            ' CantidadTotal is stored because DatosSurtido is gone by the accept postback.
            ' _ValidaCantidad reads this variable as the upper limit for the amount typed.
            VariablesRF.Escribe(Me.User.Identity.Name, "CantidadTotal", Me.DatosSurtido.CantidadTotal.ToString)
        End If


        ' Str puts a leading space before non-negative numbers. For example, CantidadCajas 3 and
        ' UnidadesXCaja 12 give " 3 ( 12 unidades por caja)", and CantidadPiezas 36 shows as "
        ' 36".
        If Me.DatosSurtido.CantidadCajas = 0 Then
            lblCantidadCajas.Visible = False
            lblCantidadCajasDesc.Visible = False
            lblUnidades.Visible = False
            lblUnidadesDesc.Visible = False
        Else
            lblCantidadCajas.Visible = True
            lblCantidadCajasDesc.Visible = True
            lblUnidades.Visible = True
            lblUnidadesDesc.Visible = True
            lblCantidadCajasDesc.Text = Str(Me.DatosSurtido.CantidadCajas)
            lblCantidadCajasDesc.Text &= " (" & Str(Me.DatosSurtido.UnidadesXCaja)
            lblCantidadCajasDesc.Text &= " unidades por caja)"
            lblUnidadesDesc.Text = Str(Me.DatosSurtido.CantidadPiezas)
        End If

        If Me.DatosSurtido.IDDestino = Nothing Then
            lblDestino.Visible = False
            lblDestinoID.Visible = False
            lblDestinoDesc.Visible = False
        Else
            lblDestino.Visible = True
            lblDestinoID.Visible = True
            lblDestinoDesc.Visible = True
            lblDestinoID.Text = Me.DatosSurtido.IDDestino
            lblDestinoDesc.Text = Me.DatosSurtido.NombreDestino
        End If


        ' The label holds the document, and is cleared when there is none. _ApartaRegistrosParaUbicar reads this
        ' label on the accept postback and passes it with the reservation.
        If Me.DatosSurtido.IDDocumentoSalida <> Nothing Then
            lblIDDocumentoSalida.Text = Me.DatosSurtido.IDDocumentoSalida
        Else
            lblIDDocumentoSalida.Text = Nothing
        End If


        ' Both buttons are made visible on every call, whatever fields were hidden above.
        cmdAceptaCantidad.Visible = True
        cmdCancelaCantidad.Visible = True
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Builds the exit screen. Only in the ApartaProducto phase, after at least one product has
    ''' been fully reserved (YaApartoParaUbicar "SI"), does it offer three choices: leave, continue,
    ''' or go on to the docks. In every other case it is a plain accept/cancel question.
    ''' cmdAceptaSalirSurtido_Click and cmdCancelaSalirSurtido_Click both check against
    ''' frmConfirmaSalirProceso.
    ''' </summary>
    Private Sub _ActivafrmConfirmaSalirProceso()
        Dim lblPreguntaAccion As Label = Me.PanelConfirmaSalirProceso.Content.FindControl("lblPreguntaAccion")
        Dim cmdAceptaSalirProceso As Command = Me.PanelConfirmaSalirProceso.Content.FindControl("cmdAceptaSalirProceso")
        Dim cmdCancelaSalirProceso As Command = Me.PanelConfirmaSalirProceso.Content.FindControl("cmdCancelaSalirProceso")
        Dim cmdUbicarEnAnden As Command = Me.PanelConfirmaSalirProceso.Content.FindControl("cmdUbicarEnAnden")
        Dim VariablesRF As New VariablesRF_Class
        Dim sFaseProceso As String = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")
        Dim sYaApartoParaUbicar As String = VariablesRF.ObtieneValor(Me.User.Identity.Name, "YaApartoParaUbicar")

        If sFaseProceso = "ApartaProducto" Then
            If sYaApartoParaUbicar = "SI" Then
                lblPreguntaAccion.Text = "Elija la opción a realizar"
                cmdAceptaSalirProceso.Text = "Salir"
                cmdCancelaSalirProceso.Text = "Continuar"
                cmdUbicarEnAnden.Visible = True
            Else
                lblPreguntaAccion.Text = "¿Desea salir del proceso?"
                cmdAceptaSalirProceso.Text = "Aceptar"
                cmdCancelaSalirProceso.Text = "Cancelar"
                cmdUbicarEnAnden.Visible = False
            End If
        Else
            lblPreguntaAccion.Text = "¿Desea salir del proceso?"
            cmdAceptaSalirProceso.Text = "Aceptar"
            cmdCancelaSalirProceso.Text = "Cancelar"
            cmdUbicarEnAnden.Visible = False
        End If

        Me.ActiveForm = Me.frmConfirmaSalirProceso
    End Sub
    ''' <summary>
    ''' Clears the product code so the next entry starts empty. _ValidaProducto rejects a blank
    ''' code.
    ''' </summary>
    Private Sub _ActivafrmSolicitaProducto()
        Dim txtIDProducto As TextBox = Me.PanelSolicitaProducto.Content.FindControl("txtIDProducto")

        txtIDProducto.Text = Nothing

        Me.ActiveForm = Me.frmSolicitaProducto
    End Sub

    ''' <summary>
    ''' Only the staging-location box is offered. The master-label box, its caption and the joining
    ''' word are hidden and emptied, although _ValidaUbicacionEtiqueta still has a branch for a
    ''' label value.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacionEtiqueta()
        Dim txtIDEtiquetaM As TextBox = Me.PanelUbicacionEtiqueta.Content.FindControl("txtEtiquetaM")
        Dim txtIDUbicacion As TextBox = Me.PanelUbicacionEtiqueta.Content.FindControl("txtIDUbicacion")
        Dim lblEtiqueta As Label = Me.PanelUbicacionEtiqueta.Content.FindControl("lblEtiqueta")
        Dim lblConjuncion As Label = Me.PanelUbicacionEtiqueta.Content.FindControl("lblConjuncion")

        txtIDEtiquetaM.Visible = False
        lblEtiqueta.Visible = False
        lblConjuncion.Visible = False
        txtIDEtiquetaM.Text = Nothing
        txtIDUbicacion.Text = Nothing

        Me.ActiveForm = Me.frmSeleccionUbicacionEtiqueta

    End Sub


    ''' <summary>
    ''' Maps a stored FormaActual or FormaAnterior name to the routine that rebuilds that screen.
    ''' Each routine requeries its data rather than relying on view state. "Menu" clears the user's
    ''' variables and leaves the page. A name that matches no case leaves ActiveForm unchanged by
    ''' this call.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSeleccionUbicacionEtiqueta"
                _ActivafrmSeleccionUbicacionEtiqueta()
            Case "frmSolicitaProducto"
                _ActivafrmSolicitaProducto()
            Case "frmConfirmaSalirProceso"
                _ActivafrmConfirmaSalirProceso()
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmConfirmacionAnden"
                _ActivafrmConfirmacionAnden()
            Case "frmSelProductoAUbicar"
                _ActivafrmSelProductoAUbicar()
            Case "Menu"
                _goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Public entry to the same form dispatch, so callers outside this class can show a screen by
    ''' its stored name.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)

        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Commits the placement of the current subpackage at its dock. The subpackage number, sequence
    ''' label and role all come from the per-user variables written when the dock was chosen. On
    ''' failure the message goes to the error label and False is returned, leaving FormaActual on
    ''' the confirmation screen.
    ''' </summary>
    Private Function _UbicaRegistrosEnAnden() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim bRegresa As Boolean = False

        Me.DatosSurtir.NumeroSubPaquete = VariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroSubPaquete")
        Me.DatosSurtir.EtiquetaSecuencia = VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaSecuencia")
        Me.DatosSurtir.IDRol = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol")

        ' The parentheses around NumeroSubPaquete make VB pass the value of an expression. Even if
        ' UbicaEnAnden takes that argument ByRef, it cannot change DatosSurtir.NumeroSubPaquete.
        clsSurtidoCons.UbicaEnAnden(Me.User.Identity.Name, (Me.DatosSurtir.NumeroSubPaquete), Me.DatosSurtir.EtiquetaSecuencia, Me.DatosSurtir.IDRol)
        If Not clsSurtidoCons.Err Then
            bRegresa = True
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
        End If

        VariablesRF = Nothing
        clsSurtidoCons = Nothing

        Return bRegresa
    End Function
    ''' <summary>
    ''' Compares the trimmed scan with the EtiquetaSecuencia variable, not with the label on screen,
    ''' so what is checked is the value stored when the dock was selected. A blank scan and a
    ''' mismatch each set their own message and return False.
    ''' </summary>
    Private Function _ValidaEtiquetaSecuencia() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtEtiquetaSecuencia As TextBox = Me.PanelConfirmacionAnden.Content.FindControl("txtEtiquetaSecuencia")
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegresa As Boolean = False

        ' Trim plus "<> Nothing" treats both an empty box and one holding only spaces as missing.
        If Trim(txtEtiquetaSecuencia.Text) <> Nothing Then

            Me.DatosSurtir.EtiquetaSecuencia = VariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaSecuencia")

            If Trim(txtEtiquetaSecuencia.Text) = Me.DatosSurtir.EtiquetaSecuencia Then
                bRegresa = True
            Else
                lblErrorMsg.Text = "La etiqueta confimada no corresponde a la etiqueta de la secuencia indicada"
            End If

        Else
            lblErrorMsg.Text = "No ha indicado la etiqueta de la secuencia indicada"
        End If

        VariablesRF = Nothing

        Return bRegresa
    End Function
    ''' <summary>
    ''' Loads this user's subpackages grouped for delivery into olProductos. The field positions of
    ''' this result are what olProductos_command reads by index. The DataSet is disposed once
    ''' DataBind has run, and _nProductos tells the caller whether anything was found.
    ''' </summary>
    Private Sub _CargaProductos()
        Dim olProductos As ObjectList = Me.PanelSelProductoAUbicar.Content.FindControl("olProductos")
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim ds As DataSet
        Dim clsRegSurtido As New RegistroSurtido_Class
        Dim VariablesRF As New VariablesRF_Class

        _nProductos = 0

        clsRegSurtido.IDUsuario = Me.User.Identity.Name

        ' Only IDUsuario is set on the query object, so the rows are limited by user alone, not by
        ' warehouse or location.
        ds = clsRegSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.AgrupaSubPaquetesEntrega)

        If Not clsRegSurtido.Err Then

            _nProductos = ds.Tables(0).Rows.Count

            If _nProductos > 0 Then
                olProductos.DataSource = ds
                olProductos.DataBind()
            Else
                lblErrorMsg.Text = "Ya no hay productos por ubicar"
            End If
        Else
            lblErrorMsg.Text = clsRegSurtido.ErrorStr

        End If

        VariablesRF = Nothing
        clsRegSurtido = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Loads the docks that still have product for this user. When exactly one dock comes back, its
    ''' name, id, destination location and EtiquetaMaestra are stored. EtiquetaMaestra is saved as
    ''' the sequence label, so the confirmation screen can be shown with no selection step.
    ''' </summary>
    Private Sub _CargaDestinos()
        Dim olDestinos As ObjectList = Me.PanelSeleccionaDestino.Content.FindControl("olDestinos")
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim ds As DataSet
        Dim clsRegSurtido As New RegistroSurtido_Class
        Dim VariablesRF As New VariablesRF_Class

        _nDestinos = 0

        clsRegSurtido.IDUsuario = Me.User.Identity.Name

        ds = clsRegSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.AndenesEnDondeUbicar)

        If Not clsRegSurtido.Err Then

            _nDestinos = ds.Tables(0).Rows.Count

            If _nDestinos > 0 Then
                olDestinos.DataSource = ds
                olDestinos.DataBind()
                ' In the single-dock case the values go both into DatosSurtir, for the
                ' confirmation screen in this same request, and into the variables, for the accept
                ' postback and for any restore after an error.
                If _nDestinos = 1 Then
                    With ds.Tables(0)
                        Me.DatosSurtir.NombreAnden = .Rows(0).Item("NombreAnden")
                        Me.DatosSurtir.IDAnden = .Rows(0).Item("IDAnden")
                        Me.DatosSurtir.IDUbicacionDestino = .Rows(0).Item("IDUbicacionDestino")
                        Me.DatosSurtir.EtiquetaSecuencia = .Rows(0).Item("EtiquetaMaestra")
                    End With
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDAnden", Me.DatosSurtir.IDAnden.ToString)
                    VariablesRF.Escribe(Me.User.Identity.Name, "EtiquetaSecuencia", Me.DatosSurtir.EtiquetaSecuencia)
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", Me.DatosSurtir.IDUbicacionDestino.ToString)
                End If
            Else
                lblErrorMsg.Text = "Ya no hay Andenes en donde ubicar el producto"
            End If
        Else
            lblErrorMsg.Text = clsRegSurtido.ErrorStr

        End If

        VariablesRF = Nothing
        clsRegSurtido = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Moves from reserving to placing. It first releases records still reserved for processing,
    ''' then counts the docks and chooses a path. It runs both from the exit screen and after every
    ''' successful placement in cmdAceptaEtiquetaSec_Click, so the user keeps placing subpackages
    ''' until the dock query returns no rows and _goBack sends them to the menu.
    ''' </summary>
    Private Sub _UbicaPaquetesEnAnden()
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
        Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me.DatosSurtir.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")

        ' The release reads DatosSurtir's user, warehouse and staging location, which is why they
        ' are loaded just above.
        clsSurtidoCons.DesapartaRegistrosPorProcesar(Me.DatosSurtir)

        If Not clsSurtidoCons.Err Then
            _CargaDestinos()

            If _nDestinos = 0 Then
                _goBack()
            ElseIf _nDestinos = 1 Then
                Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
                clsSurtidoCons.AsignaSubPaqueteUnico(Me.User.Identity.Name)
                If Not clsSurtidoCons.Err Then
                    ' In the single-dock case the subpackage number is fixed at "1", and
                    ' _UbicaRegistrosEnAnden reads it back later. With several docks, the number
                    ' comes from the row picked in olProductos_command instead.
                    VariablesRF.Escribe(Me.User.Identity.Name, "NumeroSubPaquete", "1")

                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                    _ActivafrmConfirmacionAnden()
                Else
                    lblErrorMsg.Text = clsSurtidoCons.ErrorStr
                    Me.ActiveForm = frmError
                End If
            Else
                ' Each failure branch shows frmError without changing FormaActual. Accepting the
                ' error then reopens whatever screen FormaActual named before this call.
                clsSurtidoCons.CreaSubpaquetesParaEntregar(Me.User.Identity.Name)
                If Not clsSurtidoCons.Err Then
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelProductoAUbicar")

                    _ActivafrmSelProductoAUbicar()
                Else
                    lblErrorMsg.Text = clsSurtidoCons.ErrorStr
                    Me.ActiveForm = frmError
                End If
            End If
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
            Me.ActiveForm = frmError
        End If

        VariablesRF = Nothing
        clsSurtidoCons = Nothing

    End Sub

    ''' <summary>
    ''' Reserves the confirmed quantity of the shown record for placement. It runs after
    ''' _ValidaCantidad in the same request, so DatosSurtir already holds CantidadRequerida and
    ''' CantidadTomada. The ids are then refilled from the variables, and the package number comes
    ''' from the value _ActivafrmSeleccionProducto stored.
    ''' </summary>
    Private Function _ApartaRegistrosParaUbicar() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim lblIDDocumentoSalida As Label = Me.PanelSeleccionProducto.Content.FindControl("lblIDDocumentoSalida")
        Dim bRegresa As Boolean = False

        Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
        Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me.DatosSurtir.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")
        Me.DatosSurtir.IDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Me.DatosSurtir.IDProducto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")
        Me.DatosSurtir.NumeroPaquete = VariablesRF.ObtieneValor(Me.User.Identity.Name, "NumeroPaquete")
        ' The document id comes from the hidden label posted back with the form. When the label is
        ' empty, DatosSurtir.IDDocumentoSalida keeps the value of the new instance.
        If lblIDDocumentoSalida.Text <> Nothing Then
            Me.DatosSurtir.IDDocumentoSalida = lblIDDocumentoSalida.Text
        End If

        clsSurtidoCons.ApartaRegistrosParaUbicar(Me.DatosSurtir)

        If Not clsSurtidoCons.Err Then
            bRegresa = True
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
        End If


        clsSurtidoCons = Nothing
        VariablesRF = Nothing

        Return bRegresa
    End Function

    ''' <summary>
    ''' Checks the typed amount against the stored CantidadTotal. Both are rounded to nDECIMALES
    ''' places before they are compared. With a total of 10, typing 12 fails with "No puede tomar
    ''' mas cantidad de la indicada", while typing 7 sets CantidadTomada to 7 and returns True. Text
    ''' that is blank or not numeric gets its own message.
    ''' </summary>
    Private Function _ValidaCantidad()
        Dim txtCantidadConf As TextBox = Me.PanelSeleccionProducto.Content.FindControl("txtCantidadConf")
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegresa As Boolean = False

        If Trim(txtCantidadConf.Text) <> Nothing Then
            If IsNumeric(Trim(txtCantidadConf.Text)) Then
                Me.DatosSurtir.CantidadRequerida = Math.Round(CDbl(VariablesRF.ObtieneValor(Me.User.Identity.Name, "CantidadTotal")), nDECIMALES)
                If Math.Round(CDbl(Trim(txtCantidadConf.Text)), nDECIMALES) <= Me.DatosSurtir.CantidadRequerida Then
                    Me.DatosSurtir.CantidadTomada = Math.Round(CDbl(Trim(txtCantidadConf.Text)), nDECIMALES)
                    bRegresa = True
                Else
                    lblErrorMsg.Text = "No puede tomar mas cantidad de la indicada"
                End If
            Else
                lblErrorMsg.Text = "La cantidad indicada debe ser un valor numerico"
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la cantidad a tomar"
        End If

        VariablesRF = Nothing

        Return bRegresa
    End Function

    ''' <summary>
    ''' Releases this user's reserved records at the current staging location, using a different
    ''' release call from the one in _UbicaPaquetesEnAnden. It runs only when the user confirms
    ''' leaving the process.
    ''' </summary>
    Private Function _LiberaRegistros() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim bRegresa As Boolean = False

        Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
        Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me.DatosSurtir.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")

        clsSurtidoCons.DesapartaRegistrosPorProcesaroUbicar(Me.DatosSurtir)

        If Not clsSurtidoCons.Err Then
            bRegresa = True
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
        End If

        clsSurtidoCons = Nothing
        VariablesRF = Nothing

        Return bRegresa
    End Function

    ''' <summary>
    ''' Runs right after a reservation, while DatosSurtir still holds the ids loaded by the caller.
    ''' If another record of the same product is waiting, the product screen is rebuilt through
    ''' _ActivafrmSeleccionProducto, which queries again. If none is left and there was no error,
    ''' YaApartoParaUbicar becomes "SI", which enables the dock option on the exit screen, and the
    ''' product prompt is shown.
    ''' </summary>
    Private Sub _ProcesaProductoParaUbicar()
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim VariablesRF As New VariablesRF_Class

        ' ObtieneDatosProductoPorProcesar returning False can mean no more records or a failure,
        ' so Err is checked to tell the two apart.
        If clsSurtidoCons.ObtieneDatosProductoPorProcesar(Me.DatosSurtir, Me.DatosSurtido) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "NumeroPaquete", Me.DatosSurtir.NumeroPaquete)
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivafrmSeleccionProducto()

        ElseIf Not clsSurtidoCons.Err Then
            VariablesRF.Escribe(Me.User.Identity.Name, "YaApartoParaUbicar", "SI")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            _ActivafrmSolicitaProducto()
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
            ' FormaActual is set to the product prompt before the error screen is shown, so
            ' accepting the error resumes at frmSolicitaProducto through _errorResume.
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
            Me.ActiveForm = Me.frmError
        End If


        clsSurtidoCons = Nothing
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reserves the entered product at the staging location so it can be worked on. On success
    ''' YaAparto becomes "SI". From then on the cancel buttons on the product and quantity screens
    ''' open the exit screen instead of going straight to the menu, because reserved records must be
    ''' released there.
    ''' </summary>
    Private Function _ApartaProductoEnUbicacionParaProceso() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim bRegresa As Boolean = False


        Me.DatosSurtir.IDUsuario = Me.User.Identity.Name
        Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        Me.DatosSurtir.IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")
        Me.DatosSurtir.IDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
        Me.DatosSurtir.IDProducto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto")

        clsSurtidoCons.ApartaProductoEnUbicacionParaProceso(Me.DatosSurtir)

        If Not clsSurtidoCons.Err Then
            VariablesRF.Escribe(Me.User.Identity.Name, "YaAparto", "SI")
            bRegresa = True
        Else
            lblErrorMsg.Text = clsSurtidoCons.ErrorStr
        End If

        VariablesRF = Nothing
        clsSurtidoCons = Nothing

        Return bRegresa

    End Function

    ''' <summary>
    ''' Stores as IDCompania the first company row found for this user and warehouse.
    ''' _ValidaProducto and later calls need it. When the query fails or returns no rows, the
    ''' variable keeps whatever value it had before.
    ''' </summary>
    Private Sub _ObtieneCompania()
        Dim ds As DataSet
        Dim dt As DataTable
        Dim clsUsrBdgComp As New UsuarioBodegaCompania_Class
        Dim VariablesRF As New VariablesRF_Class

        clsUsrBdgComp.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        clsUsrBdgComp.IDUsuario = Me.User.Identity.Name

        ds = clsUsrBdgComp.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.CompaniasBodega)

        If Not clsUsrBdgComp.Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", dt.Rows(0).Item("IDCompania"))
            End If
        End If

        VariablesRF = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Checks the typed product code for the current company. It then requires the records query
    ''' for that product at the current staging location to return exactly 1. Only then is the
    ''' resolved IDProducto stored for the reservation that follows. Any other result from
    ''' ExistenRegistros is treated as nothing to place.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDProducto As TextBox = Me.PanelSolicitaProducto.Content.FindControl("txtIDProducto")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsProducto As New Producto_Class
        Dim IDProducto As String
        Dim clsRegSurtido As New RegistroSurtido_Class
        Dim lIDCompania As Long
        Dim bRegresa As Boolean = False


        If Trim(txtIDProducto.Text) <> Nothing Then
            lIDCompania = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania")
            ' ValidaProducto takes the trimmed text and gives back the resolved id through its
            ' third argument. IDProducto is not assigned anywhere else before it is used below.
            If clsProducto.ValidaProducto(lIDCompania, Trim(txtIDProducto.Text), IDProducto) Then
                With clsRegSurtido
                    .IDUsuario = Me.User.Identity.Name
                    .IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                    .IDUbicacionActual = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionActual")
                    .IDCompania = lIDCompania
                    .IDProducto = IDProducto

                    If .ExistenRegistros(RegistroSurtido_Class.TipoConsulta.EnUbicacionParaUbicarEnAnden) = 1 Then
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", IDProducto)
                        bRegresa = True
                    Else
                        lblErrorMsg.Text = "En la ubicación de staging no existe producto por ubicar para el codigo de producto indicado"
                    End If
                End With
            Else
                lblErrorMsg.Text = "El producto indicado no existe en el sistema. " & clsProducto.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No se ha indicado el producto"
        End If
        clsProducto = Nothing
        VariablesRF = Nothing
        clsRegSurtido = Nothing

        Return bRegresa
    End Function

    ''' <summary>
    ''' Accepts exactly one of two inputs. Examples: both empty fails, "12" plus a label fails, and
    ''' " 12 " alone is trimmed to 12 and checked as a staging location. "A12" alone fails as
    ''' non-numeric. A label alone must pass ValidaEtiquetaMtraParaUbicar and must not already be
    ''' stored as EtiquetaMaestra. On success TipoProceso records which input was used.
    ''' </summary>
    Private Function _ValidaUbicacionEtiqueta() As Boolean
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDEtiquetaM As TextBox = Me.PanelUbicacionEtiqueta.Content.FindControl("txtEtiquetaM")
        Dim txtIDUbicacion As TextBox = Me.PanelUbicacionEtiqueta.Content.FindControl("txtIDUbicacion")
        Dim clsSurtidoCons As New SurtidoConsolidado_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegresa As Boolean = False


        If Trim(txtIDEtiquetaM.Text) = Nothing And Trim(txtIDUbicacion.Text) = Nothing Then
            lblErrorMsg.Text = "No ha indicado la ubicación de staging o la etiqueta maestra a ubicar"
        ElseIf Trim(txtIDEtiquetaM.Text) <> Nothing And Trim(txtIDUbicacion.Text) <> Nothing Then
            lblErrorMsg.Text = "Debe indicar solo un dato, la ubicación o la etiqueta maestra"
        ElseIf Trim(txtIDUbicacion.Text) <> Nothing Then
            If IsNumeric(Trim(txtIDUbicacion.Text)) Then
                Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                Me.DatosSurtir.IDUbicacion = Trim(txtIDUbicacion.Text)
                If clsSurtidoCons.ValidaUbicacionStaging(Me.DatosSurtir.IDBodega, Me.DatosSurtir.IDUbicacion, Me.User.Identity.Name) Then
                    bRegresa = True
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionActual", Trim(txtIDUbicacion.Text))
                    VariablesRF.Escribe(Me.User.Identity.Name, "TipoProceso", "PorUbicacion")
                Else
                    lblErrorMsg.Text = clsSurtidoCons.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        ElseIf Trim(txtIDEtiquetaM.Text) <> Nothing Then
            Me.DatosSurtir.IDBodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
            Me.DatosSurtir.EtiquetaMaestra = Trim(txtIDEtiquetaM.Text)
            If clsSurtidoCons.ValidaEtiquetaMtraParaUbicar(Me.DatosSurtir.IDBodega, Me.DatosSurtir.EtiquetaMaestra, Me.User.Identity.Name) Then
                ' The count is by variable name and value only, with no user set on this instance.
                ' Any stored EtiquetaMaestra with the same value blocks the label.
                VariablesRF.NombreVariable = "EtiquetaMaestra"
                VariablesRF.Valor = Trim(txtIDEtiquetaM.Text)
                If VariablesRF.CuentaPorCondicion(VariablesRF_Class.OpcionCuenta.CuentaPorVariableyValor) = 0 Then
                    bRegresa = True
                    VariablesRF.Escribe(Me.User.Identity.Name, "EtiquetaMaestra", Trim(txtIDEtiquetaM.Text))
                    VariablesRF.Escribe(Me.User.Identity.Name, "TipoProceso", "PorEtiqueta")
                Else
                    lblErrorMsg.Text = "La etiqueta se encuentra en uso por otro usuario u otro proceso"
                End If

            Else
                lblErrorMsg.Text = clsSurtidoCons.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No ha indicado la ubicación de staging o la etiqueta maestra a ubicar"
        End If

        clsSurtidoCons = Nothing
        VariablesRF = Nothing

        Return bRegresa
    End Function

    ''' <summary>
    ''' Joins, in order, the request parameter keys that start with "_ctl". It stops after the key
    ''' "ASP.NET_SessionId" or at the last key. For example, keys "_ctl0:cmd", "__EVENTTARGET" and
    ''' "_ctl1" give "_ctl0:cmd_ctl1". InStr returning 1 means the text matches at the first
    ''' character.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim iContador As Double = 0
        Dim sCadenaDeFlujo As String = Nothing
        Dim sElemento As String = Nothing

        Do
            sElemento = Me.Page.Request.Params.Keys(iContador)
            If InStr(sElemento, "_ctl") = 1 Then
                sCadenaDeFlujo = sCadenaDeFlujo & sElemento
            End If
            iContador += 1
        Loop While iContador < Me.Page.Request.Params.Count And sElemento <> "ASP.NET_SessionId"

        Return sCadenaDeFlujo
    End Function

    ''' <summary>
    ''' Handler logic for leaving the error screen. If the user's stored URL is this page, it
    ''' reopens the screen named by FormaActual, and "Menu" clears the variables and leaves.
    ''' Otherwise it redirects to the stored URL. This is why handlers set FormaActual before
    ''' showing frmError.
    ''' </summary>
    Private Sub _errorResume()
        Dim VariablesRF As New VariablesRF_Class
        Dim sURL As String

        sURL = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")

        If sURL = _URLActual Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If VariablesRF.Valor = "Menu" Then
                _goBack()
            Else
                _ActivaForma(VariablesRF.Valor)
            End If
        Else
            RedirectToMobilePage(sURL)
        End If

        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every variable of this user, including URL and FormaActual, then opens the task
    ''' submenu. On the next visit Page_Load finds no saved screen and starts again from the
    ''' staging-location entry.
    ''' </summary>
    Private Sub _goBack()
        Dim VariablesRFElimina As New VariablesRF_Class

        VariablesRFElimina.IDUsuario = Me.User.Identity.Name
        VariablesRFElimina.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' FormaAnterior records this list so that cancelling on the exit screen returns to it through
    ''' _ActivaForma, which reloads the list.
    ''' </summary>
    Public Sub cmdCancelaSelProductoAUbicar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSelProductoAUbicar", _URLActual, lblErrorMsg.Text) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSelProductoAUbicar")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirProceso")
            _ActivafrmConfirmaSalirProceso()
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as the product-list cancel: remember the dock screen as the previous form, then
    ''' open the exit screen.
    ''' </summary>
    Public Sub cmdCancelarDestino_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionaDestino", _URLActual, lblErrorMsg.Text) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSeleccionaDestino")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirProceso")
            _ActivafrmConfirmaSalirProceso()
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Order matters here: form check, then the scanned label compared with the stored one, then
    ''' the placement committed, then _UbicaPaquetesEnAnden to go on with the next subpackage or
    ''' leave. If the commit fails, FormaActual still names frmConfirmacionAnden, so accepting the
    ''' error brings the confirmation screen back.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaSec_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmacionAnden", _URLActual, lblErrorMsg.Text) Then
            If _ValidaEtiquetaSecuencia() Then
                If _UbicaRegistrosEnAnden() Then
                    _UbicaPaquetesEnAnden()
                Else
                    Me.ActiveForm = Me.frmError
                End If
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Saves the confirmation screen as the previous form so that choosing to continue on the exit
    ''' screen shows it again, reloaded from the variables.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaSec_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmacionAnden", _URLActual, lblErrorMsg.Text) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmConfirmacionAnden")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirProceso")
            _ActivafrmConfirmaSalirProceso()
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Field positions follow the columns of the AgrupaSubPaquetesEntrega result bound in
    ''' _CargaProductos. Fields 5, 6 and 7 give the dock id, its name and the destination location,
    ''' and field 14 gives the subpackage number. Fields 16, 17 and 15 are passed to
    ''' ObtieneEtiquetaDeSecuenciaCargaEmbarque to get the label to scan. The variables are written
    ''' before Err is checked. On error FormaActual still names the list.
    ''' </summary>
    Public Sub olProductos_command(ByVal [sender] As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class

        If e.CommandName = "Seleccionar" Then
            Me.DatosSurtir.IDAnden = e.ListItem(5)
            Me.DatosSurtir.NombreAnden = e.ListItem(6)
            Me.DatosSurtir.IDUbicacionDestino = e.ListItem(7)
            Me.DatosSurtir.EtiquetaSecuencia = clsSurtidoCons.ObtieneEtiquetaDeSecuenciaCargaEmbarque(e.ListItem(16), e.ListItem(17), e.ListItem(15))
            VariablesRF.Escribe(Me.User.Identity.Name, "IDAnden", Me.DatosSurtir.IDAnden.ToString)
            VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionDestino", Me.DatosSurtir.IDUbicacionDestino.ToString)
            VariablesRF.Escribe(Me.User.Identity.Name, "NumeroSubPaquete", e.ListItem(14))
            VariablesRF.Escribe(Me.User.Identity.Name, "EtiquetaSecuencia", Me.DatosSurtir.EtiquetaSecuencia)
            If Not clsSurtidoCons.Err Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmacionAnden")
                _ActivafrmConfirmacionAnden()
            Else
                lblErrorMsg.Text = clsSurtidoCons.ErrorStr
                Me.ActiveForm = Me.frmError
            End If

        End If

        clsSurtidoCons = Nothing
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Only copies field 1 of the chosen dock row into DatosSurtir.IDAnden. That value lasts for
    ''' this request alone, and no form is changed here.
    ''' </summary>
    Public Sub olDestinos_command(ByVal [sender] As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim VariablesRF As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            Me.DatosSurtir.IDAnden = e.ListItem(1)
        End If

        VariablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Handles the list's show-commands event by adding the shared "Seleccionar" command, which
    ''' Page_Load created earlier in this same request.
    ''' </summary>
    Public Sub addCommandDestinos(ByVal [sender] As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)

        Dim olDestinos As ObjectList = Me.PanelSeleccionaDestino.Content.FindControl("olDestinos")

        olDestinos.Commands.Add(cmdSelDestinos)

    End Sub

    Public Sub addCommandProductos(ByVal [sender] As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)

        Dim olProductos As ObjectList = Me.PanelSelProductoAUbicar.Content.FindControl("olProductos")

        olProductos.Commands.Add(cmdSelProductos)

    End Sub


    ''' <summary>
    ''' _ValidaCantidad has to run before _ApartaRegistrosParaUbicar, because it puts CantidadTomada
    ''' and CantidadRequerida into DatosSurtir for the reservation. Each failing step leaves
    ''' FormaActual on frmSeleccionProducto, so accepting the error redisplays the product.
    ''' </summary>
    Public Sub cmdAceptaCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", _URLActual, lblErrorMsg.Text) Then

            If _ValidaCantidad() Then
                If _ApartaRegistrosParaUbicar() Then
                    _ProcesaProductoParaUbicar()
                Else
                    Me.ActiveForm = Me.frmError
                End If
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Before anything is reserved (YaAparto not "SI") cancelling leaves straight to the menu.
    ''' After a reservation the exit screen is shown, so the records can be released with
    ''' _LiberaRegistros.
    ''' </summary>
    Public Sub cmdCancelaCantidad_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionProducto", _URLActual, lblErrorMsg.Text) Then
            If VariablesRF.ObtieneValor(Me.User.Identity.Name, "YaAparto") = "SI" Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSeleccionProducto")
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirProceso")
                _ActivafrmConfirmaSalirProceso()
            Else
                _goBack()
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' After the release, FormaActual is set to "Menu" and the error form is used to show a
    ''' reminder that taken product must go back to staging. Accepting it runs _errorResume, which
    ''' sees "Menu" and calls _goBack. If the release fails, FormaActual stays on the exit screen.
    ''' </summary>
    Public Sub cmdAceptaSalirSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim clsSurtidoCons As New SurtidoConsolidado_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaSalirProceso", _URLActual, lblErrorMsg.Text) Then
            If _LiberaRegistros() Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                lblErrorMsg.Text = "El producto que haya tomado de la ubicacion de staging debera ser regresado a la ubicación"
                Me.ActiveForm = Me.frmError
            Else
                Me.ActiveForm = Me.frmError
            End If

        Else
            Me.ActiveForm = Me.frmError
        End If

        clsSurtidoCons = Nothing
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reopens the screen saved in FormaAnterior and makes it current again. _ActivaForma rebuilds
    ''' that screen from fresh queries, so a product screen shows the next pending record, not
    ''' necessarily the one shown before.
    ''' </summary>
    Public Sub cmdCancelaSalirSurtido_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim sFormaAnterior As String

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaSalirProceso", _URLActual, lblErrorMsg.Text) Then

            sFormaAnterior = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FormaAnterior")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", sFormaAnterior)
            _ActivaForma(sFormaAnterior)
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Switching FaseProceso to UbicarProducto means later exit screens show only the plain
    ''' accept/cancel choice. _UbicaPaquetesEnAnden then releases leftover processing reservations
    ''' and starts dock selection.
    ''' </summary>
    Public Sub cmdUbicarEnAnden_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaSalirProceso", _URLActual, lblErrorMsg.Text) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "UbicarProducto")
            _UbicaPaquetesEnAnden()
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Three steps in order: the code must resolve and have records waiting at the staging
    ''' location, the product is reserved there, and then the first record is shown for quantity
    ''' confirmation.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim txtIDProducto As TextBox = Me.PanelSolicitaProducto.Content.FindControl("txtIDProducto")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaProducto", _URLActual, lblErrorMsg.Text) Then

            If _ValidaProducto() Then
                If _ApartaProductoEnUbicacionParaProceso() Then
                    _ProcesaProductoParaUbicar()
                Else
                    Me.ActiveForm = Me.frmError
                End If
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same rule as the quantity screen: before any reservation, leave directly; after
    ''' one, go through the exit screen so records are released.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaProducto", _URLActual, lblErrorMsg.Text) Then
            If VariablesRF.ObtieneValor(Me.User.Identity.Name, "YaAparto") = "SI" Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaAnterior", "frmSolicitaProducto")
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaSalirProceso")
                _ActivafrmConfirmaSalirProceso()
            Else
                _goBack()
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Validation stores TipoProceso. _ObtieneCompania runs next so that IDCompania is set before
    ''' the product prompt needs it. Only the PorUbicacion path sets FaseProceso to ApartaProduct
    ''' and moves on to the product prompt; with PorEtiqueta no form is set by this handler.
    ''' </summary>
    Public Sub cmdAceptaUbicacionEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class


        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionUbicacionEtiqueta", _URLActual, lblErrorMsg.Text) Then

            If _ValidaUbicacionEtiqueta() Then
                _ObtieneCompania()
                If VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso") = "PorUbicacion" Then
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaProducto")
                    VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "ApartaProducto")
                    _ActivafrmSolicitaProducto()
                End If
            Else
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Nothing has been reserved at this point, so cancelling clears the variables and returns to
    ''' the menu without an exit screen.
    ''' </summary>
    Public Sub cmdCancelaUbicacionEtiqueta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionUbicacionEtiqueta", _URLActual, lblErrorMsg.Text) Then
            _goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If

        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' All error screens share this button, and _errorResume decides where the user goes from the
    ''' stored URL and FormaActual.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub


    ''' <summary>
    ''' Returns to the task submenu without deleting the user's variables, unlike _goBack.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub


    ''' <summary>
    ''' The list commands are rebuilt on every request because Load runs before postback events.
    ''' Only a first request, not a postback, checks permissions and restores state: it redirects if
    ''' the stored URL is another page, claims the URL for this page, then reopens FormaActual. If
    ''' reading FormaActual reports Err, the user's warehouse is checked and the flags are reset to
    ''' "NO" before the staging-location screen. AsignaEstiloRF styles whatever form ends up active.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblErrorMsg As Label = Me.PanelError.Content.FindControl("lblErrorMsg")
        Dim lblMsgAcceso As Label = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim VariablesRF As New VariablesRF_Class
        Dim sURL As String

        cmdSelDestinos = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelProductos = New ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If ValidaPermisosRF(Me.User.Identity.Name, CInt(Me.Session("Rol")), GeneralRF_Module.TareasaUnaBodegas.BODEGAS, GeneralRF_Module.MenusaDosBodegas.ACCIONES_DEL_PRODUCTO, GeneralRF_Module.MenusaTresBodegas.SURTIDO, GeneralRF_Module.MenusaCuatroBodegas.UBICAR_PRODUCTO_EN_ANDEN, _URLActual, lblMsgAcceso.Text) = True Then
                sURL = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
                ' An empty stored URL, or this page's own URL, lets the load go on. Any other URL
                ' means the user's saved work belongs to another page, so the browser is sent
                ' there.
                If sURL <> Nothing AndAlso sURL <> _URLActual Then
                    RedirectToMobilePage(VariablesRF.Valor)
                End If

                VariablesRF.Escribe(Me.User.Identity.Name, "URL", _URLActual)

                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")


                If Not VariablesRF.Err Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    ' If the user has no usable warehouse, FormaActual is set to "Menu" so that
                    ' accepting the error leaves through _goBack.
                    If usuarioBodegaRF(Me.User.Identity.Name, Me.Session("Rol"), lblErrorMsg.Text) = False Then
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    Else
                        VariablesRF.Escribe(Me.User.Identity.Name, "YaAparto", "NO")
                        VariablesRF.Escribe(Me.User.Identity.Name, "YaApartoParaUbicar", "NO")
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacionEtiqueta")
                        _ActivafrmSeleccionUbicacionEtiqueta()
                    End If
                End If
            Else
                Me.ActiveForm = frmNoAcceso
            End If
        End If

        VariablesRF = Nothing
        AsignaEstiloRF(Me.ActiveForm)
    End Sub


    ''' <summary>
    ''' Runs when the page cannot get back the view state of a postback. The user is sent to the
    ''' timeout page instead of continuing with missing form state.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
