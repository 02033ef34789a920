Option Explicit On

Imports System.Web.UI.MobileControls
Imports System.Web.UI.MobileControls.Adapters.XhtmlAdapters
Imports LORSANIX.GeneralRF_Module
Imports LORSANIX.VariablesRF_Class
Imports LORSANIX.AsociaContenedor_Class
Imports LORSANIX.DBNew_Class
Imports LORSANIX.VerificaIngreso_Class
Imports LORSANIX.Common_Class
Imports LORSANIX.Licence_Class
Imports LORSANIX.Conjunto_Class
Imports LORSANIX.ConjuntoTarea_Class
Imports LORSANIX.ConjuntoAduana_Class
Imports LORSANIX.DocumentoIngreso_Class
Imports LORSANIX.ConfiguracionIngreso_Class

Public Class ra_ChkAduanaBConContenedor
    Inherits System.Web.UI.MobileControls.MobilePage


    ''' <summary>
    ''' Path of this page. Page_Load and _errorResume compare it with the URL stored for the user to
    ''' decide whether the saved FormaActual belongs to this page, and every ValidaFormaRF call
    ''' receives it together with the expected form name.
    ''' </summary>
    Const _URLActual As String = "/LORSANIX/Radio/Aduana/ra_ChkAduanaBConContenedor.aspx"
    ''' <summary>
    ''' Row count from the last CargaEstadosCalidad call. ActivafrmSeleccionaEstadoCalidad reads it
    ''' right after loading: above zero shows the selection list, zero sends the operator to the
    ''' error form with the pallet marked for release.
    ''' </summary>
    Private nEstadosCalidad As Integer
    ''' <summary>
    ''' Working copy of the pallet data for the current request only. A new page instance starts
    ''' with an empty structure on every request, so each handler refills the fields it needs from
    ''' the VariablesRF store, the form controls or the pallet record before using them.
    ''' </summary>
    Private Structure EstructuraDatosVerificacion
        Public TipoProceso As String
        Public IDConjunto As String
        Public IDBodega As Long
        Public IDCompania As Long
        Public IDTipoIngreso As Integer
        Public IDProducto As String
        Public IDDocumentoIngreso As String

        Public IDRol As Integer
        Public IDEstadoCalidad As String
        Public Cantidad As Double
        Public LoteInterno As String
        Public LoteProveedor As String
        Public LoteFabricante As String
        Public FechaCaducidad As String
        Public UnidadesPorCaja As Double
        Public CajasPorConjunto As Integer
        ''' <summary>
        ''' SI or NO: whether quantity is still checked for this pallet. cmdAceptaConjunto_Click
        ''' sets it to SI, ValidaDatosConjunto clears it to NO once the typed quantity matches the
        ''' record, and between requests it travels in lblVerificaCantidad through
        ''' CargaParametrosEnEtiquetas and CargaParametrosDeEtiquetas.
        ''' </summary>
        Public VerificaCantidad As String
    End Structure

    Private DatosVerificacion As EstructuraDatosVerificacion
    ''' <summary>
    ''' Receiving rules for the current pallet, with flags such as SI, NO, OB and the armado modes.
    ''' It stays Nothing until ObtieneConfiguracion fills it, so any method reading it must run
    ''' after that call in the same request.
    ''' </summary>
    Private ConfiguracionIngreso As ConfiguracionIngreso_Class
    ''' <summary>
    ''' Pallet record loaded by ObtieneConfiguracion with SeleccionaLlave. The stored quantity,
    ''' lots, armado, dates, product and quality state that the operator's entries are compared
    ''' with, or that fill gaps in a pre-verification record, are read from here.
    ''' </summary>
    Private Conjunto As Conjunto_Class


#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region
    ''' <summary>
    ''' Sets the titles of the error and no-access panels on every request. The process type comes
    ''' from the query string when present and otherwise from the TipoProceso saved for the user;
    ''' PreVerificacion gives the pre-verification title and any other value, an empty one included,
    ''' gives the verification title.
    ''' </summary>
    Private Sub ColocaTitulosFormasgrales()
        Dim oLabel As Label
        Dim oTipoProceso As String

        oLabel = CType(PanelError.Content.FindControl("lblTituloError"), Label)
        Dim oLabel1 As Label = CType(PanelNoAcceso.Content.FindControl("lblTituloNoAcceso"), Label)
        Dim VariablesRF As New VariablesRF_Class

        ' The query string is read first because Page_Load stores TipoProceso only on the first
        ' visit, and it runs this method before that write.
        If Me.Page.Request.QueryString.Get("TipoProceso") <> Nothing Then
            oTipoProceso = Me.Page.Request.QueryString.Get("TipoProceso")
        Else
            oTipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        End If
        If oTipoProceso = "PreVerificacion" Then
            oLabel.Text = "Preverificación de Pallet"
            oLabel1.Text = "Preverificación de Pallet"
        Else
            oLabel.Text = "Verificación de Pallet"
            oLabel1.Text = "Verificación de Pallet"
        End If
    End Sub
    ''' <summary>
    ''' Accepts a pallet's pre-verification record as its verification. It reads the record through
    ''' ConjuntoAduana_Class, fills DatosVerificacion from it, registers it with VerificaIngreso,
    ''' then assigns and confirms a location when the configuration asks for it. Returns True when
    ''' VerificaIngreso succeeds and either automatic location is off or both assignment and
    ''' confirmation report no error; failure text goes to lblErrorMsg.
    ''' </summary>
    Private Function ConfirmaPreverificacion() As Boolean
        Dim oError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim ConfirmaProceso As New ConjuntoAduana_Class
        Dim VerificaIngreso As New VerificaIngreso_Class
        Dim Ubicacion As New Ubica_Class
        Dim ConfirmaUbicacion As New ConfirmaUbica_Class

        ' Starts as False so every early exit through an error branch reports failure to
        ' cmdAceptaCPV_Click.
        ConfirmaPreverificacion = False
        '-
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")

        ' Loads Conjunto, whose values fill any field the pre-verification record left empty, and
        ' ConfiguracionIngreso, read further down for the automatic location flags.
        ObtieneConfiguracion()

        ConfirmaProceso.IDConjunto = DatosVerificacion.IDConjunto
        ConfirmaProceso.SeleccionaProceso()
        '-
        If Not ConfirmaProceso.Err Then
            DatosVerificacion.Cantidad = ConfirmaProceso.Cantidad
            ' Each field prefers the pre-verification value and falls back to the pallet record.
            ' Visual Basic compares Nothing equal to an empty string, so a blank value in the
            ' record also falls back to the pallet's value.
            If ConfirmaProceso.IDEstadoCalidad <> Nothing Then
                DatosVerificacion.IDEstadoCalidad = ConfirmaProceso.IDEstadoCalidad
            Else
                DatosVerificacion.IDEstadoCalidad = Conjunto.IDEstadoCalidad
            End If
            If ConfirmaProceso.LoteFabricante <> Nothing Then
                DatosVerificacion.LoteFabricante = ConfirmaProceso.LoteFabricante
            Else
                DatosVerificacion.LoteFabricante = Conjunto.LoteFabricante
            End If
            If ConfirmaProceso.LoteProveedor <> Nothing Then
                DatosVerificacion.LoteProveedor = ConfirmaProceso.LoteProveedor
            Else
                DatosVerificacion.LoteProveedor = Conjunto.LoteProveedor
            End If
            If ConfirmaProceso.LoteInterno <> Nothing Then
                DatosVerificacion.LoteInterno = ConfirmaProceso.LoteInterno
            Else
                DatosVerificacion.LoteInterno = Conjunto.LoteInterno
            End If
            ' For numeric fields Nothing compares as zero, so a zero in the pre-verification
            ' record uses the pallet's value; e.g. UnidadXCaja 0 there and 12 on the pallet gives
            ' 12.
            If ConfirmaProceso.UnidadXCaja <> Nothing Then
                DatosVerificacion.UnidadesPorCaja = ConfirmaProceso.UnidadXCaja
            Else
                DatosVerificacion.UnidadesPorCaja = Conjunto.UnidadXCaja
            End If
            If ConfirmaProceso.CajaXConjunto <> Nothing Then
                DatosVerificacion.CajasPorConjunto = ConfirmaProceso.CajaXConjunto
            Else
                DatosVerificacion.CajasPorConjunto = Conjunto.CajaXConjunto
            End If
            ' Both branches turn the date into dd/MM/yyyy text, the same form ValidaDatos and
            ' ValidaDatosConjunto use for FechaCaducidad. A date equal to the type's default
            ' compares equal to Nothing and falls back to the pallet.
            If ConfirmaProceso.FechaCaducidad <> Nothing Then
                DatosVerificacion.FechaCaducidad = Format(ConfirmaProceso.FechaCaducidad, "dd/MM/yyyy")
            Else
                DatosVerificacion.FechaCaducidad = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
            End If
            ' The role is kept as text in the user variables, so CInt converts it; it is passed to
            ' VerificaIngreso and to both location steps.
            DatosVerificacion.IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
            ' The fifth argument is NO here, as in RegistraVerificacion, while
            ' RegistraPreVerificacion passes SI; the product comes from the pallet record, not
            ' from the pre-verification record.
            VerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.Cantidad, _
                                                    DatosVerificacion.IDRol, "NO", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, _
                                                    DatosVerificacion.LoteFabricante, DatosVerificacion.LoteProveedor, _
                                                    DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, DatosVerificacion.CajasPorConjunto, _
                                                    DatosVerificacion.UnidadesPorCaja)
            '-
            If Not VerificaIngreso.Err Then
                ' Location steps run only after the verification is registered, and
                ' ConfirmaUbicacion is reached only when AsignaUbicacion had no error and
                ' ConfirmacionAutomatica is SI.
                If Me.ConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                    Ubicacion.AsignaUbicacion(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.IDRol)
                    If Not Ubicacion.Err Then
                        If Me.ConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                            ConfirmaUbicacion.ConfirmaUbicacion(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.IDRol, 0)
                            If Not ConfirmaUbicacion.Err Then
                                'Termina proceso
                                ConfirmaPreverificacion = True
                            Else
                                oError.Text = Ubicacion.ErrorStr
                                ' Points FormaActual at the pallet form, so accepting the error
                                ' screen moves on to the next pallet instead of reopening this
                                ' confirmation for a pallet already registered.
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                            End If
                        End If
                    Else
                        oError.Text = Ubicacion.ErrorStr
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    End If
                Else
                    ' Without automatic location the registration alone completes the process.
                    ConfirmaPreverificacion = True
                End If
            Else
                oError.Text = VerificaIngreso.ErrorStr
            End If
        Else
            oError.Text = ConfirmaProceso.ErrorStr
        End If

        VariablesRF = Nothing
        ConfirmaProceso = Nothing
        VerificaIngreso = Nothing
        Ubicacion = Nothing
        ConfirmaUbicacion = Nothing
    End Function
    ''' <summary>
    ''' Second-pass check in a verification. It compares what the operator has just typed, already
    ''' copied into DatosVerificacion by ValidaDatos, with the values saved in VariablesRF on the
    ''' first pass. Checks run in the order quantity, supplier lot, manufacturer lot, expiry date
    ''' and stop at the first mismatch, which sets its message and returns False. A field whose flag
    ''' is not SI is not compared and takes the first-pass value instead.
    ''' </summary>
    Private Function ValidaConfirmacionDatos() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim sLoteProveedor As String
        Dim sLoteFabricante As String
        Dim sLoteInterno As String
        Dim sFechaCaducidad As String
        Dim sUnidadesxCaja As Double
        Dim sCajasXconjunto As Integer
        Dim sCantidad As Double

        ValidaConfirmacionDatos = True
        '-Obtiene valores indicados al iniciar los datos
        sLoteProveedor = VariablesRF.ObtieneValor(Me.User.Identity.Name, "LoteProveedor")
        sLoteFabricante = VariablesRF.ObtieneValor(Me.User.Identity.Name, "LoteFabricante")
        sLoteInterno = VariablesRF.ObtieneValor(Me.User.Identity.Name, "LoteInterno")
        sFechaCaducidad = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FechaCaducidad")
        ' Quantity and armado are stored as text; CDbl and CInt turn them back into numbers for
        ' the comparison and for registration.
        sUnidadesxCaja = CDbl(VariablesRF.ObtieneValor(Me.User.Identity.Name, "UnidadesXCaja"))
        sCajasXconjunto = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "CajasXconjunto"))
        sCantidad = CDbl(VariablesRF.ObtieneValor(Me.User.Identity.Name, "Cantidad"))
        '-
        ObtieneConfiguracion()
        If DatosVerificacion.VerificaCantidad = "SI" Then
            ' Both sides are rounded to nDECIMALES places before comparing; e.g. with 2 places,
            ' 48.001 and 48 both round to 48 and pass.
            If Math.Round(DatosVerificacion.Cantidad, nDECIMALES) <> Math.Round(sCantidad, nDECIMALES) Then
                'Si se van a validar los datos
                ValidaConfirmacionDatos = False
                ErrorMsg.Text = "La cantidad confirmada no coincide con la indicada inicialmente"
            End If
        Else
            'Si no validan los datos, guarda el valor indicado
            DatosVerificacion.Cantidad = sCantidad
        End If
        '-
        If ValidaConfirmacionDatos Then
            ' The supplier lot is compared only while its flag is still SI; a flag turned NO on
            ' the first pass means the first entry already matched the pallet and is reused as is.
            If Me.ConfiguracionIngreso.VerificaLoteProveedor = "SI" Then
                If DatosVerificacion.LoteProveedor <> sLoteProveedor Then
                    'Si se van a validar los datos
                    ValidaConfirmacionDatos = False
                    ErrorMsg.Text = "El lote proveedor confirmado no coincide con el indicado inicialmente"
                End If
            Else
                'Si no validan los datos, guarda el valor indicado
                DatosVerificacion.LoteProveedor = sLoteProveedor
            End If
        End If
        '-
        '-Si los valores o cantidades anteriormente son iguales, compara los nuevos datos
        If ValidaConfirmacionDatos Then
            If Me.ConfiguracionIngreso.VerificaLoteFabricante = "SI" Then
                If DatosVerificacion.LoteFabricante <> sLoteFabricante Then
                    'Si se van a validar los datos
                    ValidaConfirmacionDatos = False
                    ErrorMsg.Text = "El lote fabricante confirmado no coincide con el indicado inicialmente"
                End If
            Else
                'Si no validan los datos, guarda el valor indicado
                DatosVerificacion.LoteFabricante = sLoteFabricante
            End If
        End If
        '-
        If ValidaConfirmacionDatos Then
            If Me.ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
                If DatosVerificacion.FechaCaducidad <> sFechaCaducidad Then
                    'Si se van a validar los datos
                    ValidaConfirmacionDatos = False
                    ErrorMsg.Text = "La fecha de caducidad confirmada no coincide con la indicada inicialmente"
                End If
            Else
                'Si no validan los datos, guarda el valor indicado
                DatosVerificacion.FechaCaducidad = sFechaCaducidad
            End If
        End If
        '-
        DatosVerificacion.UnidadesPorCaja = sUnidadesxCaja
        DatosVerificacion.CajasPorConjunto = sCajasXconjunto
        DatosVerificacion.LoteInterno = sLoteInterno
    End Function
    ''' <summary>
    ''' Requires the armado (units per box and boxes per pallet) and the internal lot typed by the
    ''' operator to equal the pallet record, for each check whose flag is SI; unlike the other
    ''' fields they cannot be corrected in a confirmation pass. Both checks always run, so when both
    ''' fail the message of the later one is shown. A passed check turns its flag to NO, and the
    ''' flags are saved to the hidden labels at the end.
    ''' </summary>
    Private Function ValidaDatosNoModificables() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ValidaDatosNoModificables = True
        '-Verifica que los datos que no se modifican sean los mismos
        If Me.ConfiguracionIngreso.VerificaArmado = "SI" Then
            ' Either value differing fails; e.g. 12 units by 40 boxes typed against 12 by 45
            ' stored fails on boxes per pallet. Only the SI mode is compared here, not UNIDADXCAJA
            ' or CAJAXCONJUNTO.
            If DatosVerificacion.UnidadesPorCaja <> Conjunto.UnidadXCaja Or _
              DatosVerificacion.CajasPorConjunto <> Conjunto.CajaXConjunto Then
                'Si se van a validar los datos
                ValidaDatosNoModificables = False
                ErrorMsg.Text = "El armado no coincide el armado del pallet. Favor de verificar nuevamente los datos del Pallet"
            Else
                Me.ConfiguracionIngreso.VerificaArmado = "NO"
            End If
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
            If DatosVerificacion.LoteInterno <> Conjunto.LoteInterno Then
                'Si se van a validar los datos
                ValidaDatosNoModificables = False
                ErrorMsg.Text = "El lote interno no coincide el loteinterno del pallet. Favor de verificar nuevamente los datos del Pallet"
            Else
                Me.ConfiguracionIngreso.VerificaLoteInterno = "NO"
            End If
        End If
        '-
        CargaParametrosEnEtiquetas(DatosVerificacion.VerificaCantidad)
    End Function
    ''' <summary>
    ''' Registers the entered data as the pallet's pre-verification through VerificaIngreso with SI
    ''' as the fifth argument; no location or container step follows. Returns True only when
    ''' VerificaIngreso reports no error, otherwise shows its message.
    ''' </summary>
    Private Function RegistraPreVerificacion() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim VerificaIngreso As New VerificaIngreso_Class
        Dim Ubicacion As New Ubica_Class
        Dim ConfirmaUbicacion As New ConfirmaUbica_Class

        RegistraPreVerificacion = False
        '-
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        ' IDConjunto and the role are reread from the user variables because the structure is
        ' empty at the start of each request.
        DatosVerificacion.IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        ' The quality state is the one olEstadosCalidad_command saved under IDEstadoCalidad on an
        ' earlier request.
        DatosVerificacion.IDEstadoCalidad = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstadoCalidad")
        VerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.Cantidad, _
                                                DatosVerificacion.IDRol, "SI", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, _
                                                DatosVerificacion.LoteFabricante, DatosVerificacion.LoteProveedor, _
                                                DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, _
                                                DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)
        '-
        If Not VerificaIngreso.Err Then
            'Termina proceso
            RegistraPreVerificacion = True
        Else
            ErrorMsg.Text = VerificaIngreso.ErrorStr
        End If
        VariablesRF = Nothing
        VerificaIngreso = Nothing
    End Function
    ''' <summary>
    ''' Links the verified pallet to the container saved under IDContenedor by _ValidaContenedor,
    ''' using the role saved under IDRol. Returns True when AsociarConjunto reports no error,
    ''' otherwise shows its message.
    ''' </summary>
    Private Function _AsociaConjunto(ByVal _IDConjunto As String) As Boolean
        Dim oError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        ' This local shadows the Conjunto field, so the pallet record loaded by
        ' ObtieneConfiguracion is not touched here.
        Dim Conjunto As New AsociaContenedor_Class
        Dim _IDContenedor As String
        Dim _IDRol As Integer

        _AsociaConjunto = False
        '-
        _IDContenedor = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDContenedor")
        _IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        Conjunto.AsociarConjunto(_IDContenedor, _IDConjunto, Me.User.Identity.Name, _IDRol)
        '-
        If Not Conjunto.Err Then
            _AsociaConjunto = True
        Else
            oError.Text = Conjunto.ErrorStr
        End If
        Conjunto = Nothing
    End Function
    ''' <summary>
    ''' Registers the verification through VerificaIngreso, then, when configured, assigns a
    ''' location and confirms it, and finally links the pallet to the container. The result is True
    ''' as soon as VerificaIngreso succeeds; location outcomes do not change it, and an association
    ''' failure writes its message through _AsociaConjunto while the result stays True. Only a
    ''' VerificaIngreso error makes it False.
    ''' </summary>
    Private Function RegistraVerificacion() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim VerificaIngreso As New VerificaIngreso_Class
        Dim Ubicacion As New Ubica_Class
        Dim ConfirmaUbicacion As New ConfirmaUbica_Class

        RegistraVerificacion = False
        '-
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        DatosVerificacion.IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        ' The quality state comes from the user variable written when the operator chose it, since
        ' the structure does not keep it between requests.
        DatosVerificacion.IDEstadoCalidad = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstadoCalidad")
        VerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.Cantidad, _
                                                DatosVerificacion.IDRol, "NO", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, _
                                                DatosVerificacion.LoteFabricante, DatosVerificacion.LoteProveedor, _
                                                DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, _
                                                DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)
        '-
        If Not VerificaIngreso.Err Then
            RegistraVerificacion = True
            If Me.ConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                Ubicacion.AsignaUbicacion(DatosVerificacion.IDConjunto, Me.User.Identity.Name, DatosVerificacion.IDRol)
                If Not Ubicacion.Err Then
                    If Me.ConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                        ConfirmaUbicacion.ConfirmaUbicacion(DatosVerificacion.IDConjunto, Me.User.Identity.Name, _
                                                                                        DatosVerificacion.IDRol, 0)
                    End If
                End If
            End If
        Else
            ErrorMsg.Text = VerificaIngreso.ErrorStr
        End If
        '-
        If Not VerificaIngreso.Err And Not Ubicacion.Err Then
            Call _AsociaConjunto(DatosVerificacion.IDConjunto)
        End If
        VariablesRF = Nothing
        VerificaIngreso = Nothing
    End Function
    ''' <summary>
    ''' First-pass comparison of the typed data with the pallet record, used to decide whether a
    ''' confirmation pass is needed. Every check runs without stopping, and each match turns its
    ''' flag to NO so the confirmation form hides that field and ValidaConfirmacionDatos keeps the
    ''' first value. Returns False on any mismatch but sets no message; the caller then asks for the
    ''' data again.
    ''' </summary>
    Private Function ValidaDatosConjunto() As Boolean

        ValidaDatosConjunto = True
        ' Quantity is always compared, whatever VerificaCantidad says, and only the typed side is
        ' rounded; e.g. typed 48 against stored 48 passes and clears VerificaCantidad, typed 47
        ' keeps it SI for the second pass.
        If Math.Round(DatosVerificacion.Cantidad, nDECIMALES) <> (Conjunto.Cantidad) Then
            ValidaDatosConjunto = False
        Else
            DatosVerificacion.VerificaCantidad = "NO"
        End If

        ' Lots and expiry date are compared only while their configuration flag is SI; a matching
        ' value switches the flag off for the rest of this pallet.
        If Me.ConfiguracionIngreso.VerificaLoteProveedor = "SI" Then
            If DatosVerificacion.LoteProveedor <> Conjunto.LoteProveedor Then
                ValidaDatosConjunto = False
            Else
                Me.ConfiguracionIngreso.VerificaLoteProveedor = "NO"
            End If
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaLoteFabricante = "SI" Then
            If DatosVerificacion.LoteFabricante <> Conjunto.LoteFabricante Then
                ValidaDatosConjunto = False
            Else
                Me.ConfiguracionIngreso.VerificaLoteFabricante = "NO"
            End If
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
            ' The stored date is formatted as dd/MM/yyyy so it compares as text with the typed
            ' value; a day typed as 5 rather than 05 counts as a mismatch.
            If DatosVerificacion.FechaCaducidad <> Format(Conjunto.FechaCaducidad, "dd/MM/yyyy") Then
                ValidaDatosConjunto = False
            Else
                Me.ConfiguracionIngreso.VerificaFechaCaducidad = "NO"
            End If
        End If
        '-
        CargaParametrosEnEtiquetas(DatosVerificacion.VerificaCantidad)
    End Function
    ''' <summary>
    ''' Deletes the per-pallet values saved for the user (phase, quality state, quantity, lots,
    ''' expiry and armado) so the next pallet starts clean. IDConjunto, IDContenedor, TipoProceso
    ''' and FormaActual are kept; the container stays selected across pallets.
    ''' </summary>
    Private Sub LimpiaVariablesDeConjunto()
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Elimina(Me.User.Identity.Name, "FaseProceso")
        VariablesRF.Elimina(Me.User.Identity.Name, "IDEstadoCalidad")
        VariablesRF.Elimina(Me.User.Identity.Name, "Cantidad")
        VariablesRF.Elimina(Me.User.Identity.Name, "LoteInterno")
        VariablesRF.Elimina(Me.User.Identity.Name, "LoteProveedor")
        VariablesRF.Elimina(Me.User.Identity.Name, "LoteFabricante")
        VariablesRF.Elimina(Me.User.Identity.Name, "FechaCaducidad")
        VariablesRF.Elimina(Me.User.Identity.Name, "UnidadesXCaja")
        VariablesRF.Elimina(Me.User.Identity.Name, "CajasXConjunto")
    End Sub
    ''' <summary>
    ''' Copies ConfiguracionIngreso into the hidden labels of PanelConfiguracionIngreso and marks
    ''' lblConfiguracionIngreso SI, which tells ObtieneConfiguracion on later requests to read the
    ''' labels instead of the database. The quantity label receives the argument rather than
    ''' ConfiguracionIngreso.VerificaCantidad, so it tracks the per-pallet flag that
    ''' ValidaDatosConjunto can clear.
    ''' </summary>
    Private Sub CargaParametrosEnEtiquetas(ByVal sVerificaCantidad As String)
        Dim ConfiguracionIngresoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        Dim MostarDatosVerificacionLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblMostarDatosVerificacion"), Label)
        Dim VerificaProductoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaProducto"), Label)
        Dim VerificaEstadoCalidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaEstadoCalidad"), Label)
        Dim VerificaCantidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaCantidad"), Label)
        Dim VerificaLoteInternoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteInterno"), Label)
        Dim VerificaLoteProveedorLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteProveedor"), Label)
        Dim VerificaLoteFabricanteLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteFabricante"), Label)
        Dim VerificaArmadoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaArmado"), Label)
        Dim VerificaFechaCaducidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaCaducidad"), Label)
        Dim DiasCaducidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblDiasCaducidad"), Label)
        Dim UbicacionAutomaticaLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblUbicacionAutomatica"), Label)
        Dim ConfirmacionAutomaticaLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfirmacionAutomatica"), Label)
        Dim VerificacionConCajasLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificacionConCajas"), Label)
        Dim VerificaFechaFabricacionLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaFabricacion"), Label)

        '-
        '-Para especificar que se encontro la configuracion
        ConfiguracionIngresoLabel.Text = "SI"
        '-
        MostarDatosVerificacionLabel.Text = Me.ConfiguracionIngreso.MostrarDatosVerificacion
        VerificaProductoLabel.Text = Me.ConfiguracionIngreso.VerificaProducto
        VerificaEstadoCalidadLabel.Text = Me.ConfiguracionIngreso.VerificaEstadoCalidad
        VerificaCantidadLabel.Text = sVerificaCantidad
        VerificaLoteInternoLabel.Text = Me.ConfiguracionIngreso.VerificaLoteInterno
        VerificaLoteProveedorLabel.Text = Me.ConfiguracionIngreso.VerificaLoteProveedor
        VerificaLoteFabricanteLabel.Text = Me.ConfiguracionIngreso.VerificaLoteFabricante
        VerificaArmadoLabel.Text = Me.ConfiguracionIngreso.VerificaArmado
        VerificaFechaCaducidadLabel.Text = Me.ConfiguracionIngreso.VerificaFechaCaducidad
        ' DiasCaducidad is numeric but stored as label text; CargaParametrosDeEtiquetas converts
        ' it back with CInt.
        DiasCaducidadLabel.Text = Me.ConfiguracionIngreso.DiasCaducidad
        UbicacionAutomaticaLabel.Text = Me.ConfiguracionIngreso.UbicacionAutomatica
        ConfirmacionAutomaticaLabel.Text = Me.ConfiguracionIngreso.ConfirmacionAutomatica
        VerificacionConCajasLabel.Text = Me.ConfiguracionIngreso.VerificacionConCajas
        VerificaFechaFabricacionLabel.Text = Me.ConfiguracionIngreso.VerificaFechaFabricacion
    End Sub
    ''' <summary>
    ''' Inverse of CargaParametrosEnEtiquetas: rebuilds the configuration from the hidden labels and
    ''' returns the quantity flag through the ByRef argument. A field added to one method has to be
    ''' added to the other, or it will be lost after the first request.
    ''' </summary>
    Private Sub CargaParametrosDeEtiquetas(ByRef sVerificaCantidad As String)
        Dim ConfiguracionIngresoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        Dim MostarDatosVerificacionLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblMostarDatosVerificacion"), Label)
        Dim VerificaProductoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaProducto"), Label)
        Dim VerificaEstadoCalidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaEstadoCalidad"), Label)
        Dim VerificaCantidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaCantidad"), Label)
        Dim VerificaLoteInternoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteInterno"), Label)
        Dim VerificaLoteProveedorLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteProveedor"), Label)
        Dim VerificaLoteFabricanteLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteFabricante"), Label)
        Dim VerificaArmadoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaArmado"), Label)
        Dim VerificaFechaCaducidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaCaducidad"), Label)
        Dim DiasCaducidadLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblDiasCaducidad"), Label)
        Dim UbicacionAutomaticaLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblUbicacionAutomatica"), Label)
        Dim ConfirmacionAutomaticaLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfirmacionAutomatica"), Label)
        Dim VerificacionConCajasLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificacionConCajas"), Label)
        Dim VerificaFechaFabricacionLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaFabricacion"), Label)
        '-
        Me.ConfiguracionIngreso.MostrarDatosVerificacion = MostarDatosVerificacionLabel.Text
        Me.ConfiguracionIngreso.VerificaProducto = VerificaProductoLabel.Text
        Me.ConfiguracionIngreso.VerificaEstadoCalidad = VerificaEstadoCalidadLabel.Text
        ' ByRef, so the caller's DatosVerificacion.VerificaCantidad is overwritten with the
        ' label's value.
        sVerificaCantidad = VerificaCantidadLabel.Text
        Me.ConfiguracionIngreso.VerificaLoteInterno = VerificaLoteInternoLabel.Text
        Me.ConfiguracionIngreso.VerificaLoteProveedor = VerificaLoteProveedorLabel.Text
        Me.ConfiguracionIngreso.VerificaLoteFabricante = VerificaLoteFabricanteLabel.Text
        Me.ConfiguracionIngreso.VerificaArmado = VerificaArmadoLabel.Text
        Me.ConfiguracionIngreso.VerificaFechaCaducidad = VerificaFechaCaducidadLabel.Text
        ' CInt needs the label to hold a number, which it does once CargaParametrosEnEtiquetas has
        ' written DiasCaducidad there.
        Me.ConfiguracionIngreso.DiasCaducidad = CInt(DiasCaducidadLabel.Text)
        Me.ConfiguracionIngreso.UbicacionAutomatica = UbicacionAutomaticaLabel.Text
        Me.ConfiguracionIngreso.ConfirmacionAutomatica = ConfirmacionAutomaticaLabel.Text
        Me.ConfiguracionIngreso.VerificacionConCajas = VerificacionConCajasLabel.Text
        Me.ConfiguracionIngreso.VerificaFechaFabricacion = VerificaFechaFabricacionLabel.Text
    End Sub
    ''' <summary>
    ''' Checks the scanned product code through ValidaProductoRF after saving the pallet's company
    ''' and product under the user. Returns True only when that check passes; the error label text
    ''' is handed in as its last argument, as with ValidaFormaRF.
    ''' </summary>
    Private Function ValidaProducto() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDProducto As TextBox = CType(PanelValidacionProducto.Content.FindControl("txtIDProducto"), TextBox)
        Dim VariablesRF As New VariablesRF_Class

        ValidaProducto = False
        '-
        ObtieneConfiguracion()
        VariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", Conjunto.IDCompania.ToString)
        VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", Conjunto.IDProducto)
        If ValidaProductoRF(Me.User.Identity.Name, Trim(txtIDProducto.Text), ErrorMsg.Text) Then
            ValidaProducto = True
        End If
    End Function
    ''' <summary>
    ''' Binds the quality states, ordered by IDEstadoCalidad, to the olEstadosCalidad list and
    ''' records the row count in nEstadosCalidad. Zero rows or a query error leave the count at zero
    ''' and put a message in lblErrorMsg, which makes ActivafrmSeleccionaEstadoCalidad show the
    ''' error form.
    ''' </summary>
    Private Sub CargaEstadosCalidad()
        Dim olEstados As ObjectList = CType(PanelSeleccionaEstadoCalidad.Content.FindControl("olEstadosCalidad"), ObjectList)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim dsEstados As DataSet
        Dim EstadoCalidad As New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)

        ' Reset first so a failed query is read as having no states.
        nEstadosCalidad = 0
        '-
        EstadoCalidad.CampoOrdena = "IDEstadoCalidad"
        dsEstados = EstadoCalidad.Selecciona(EntidadABCStr_Class.TipoConsulta.SeleccionRF)
        '-
        If Not EstadoCalidad.Err Then
            nEstadosCalidad = dsEstados.Tables(0).Rows.Count
            If nEstadosCalidad > 0 Then
                olEstados.DataSource = dsEstados
                olEstados.DataBind()
            Else
                ErrorMsg.Text = "No existen estados de calidad"
            End If
        Else
            ErrorMsg.Text = EstadoCalidad.ErrorStr
        End If

        EstadoCalidad = Nothing
        ' The data set is disposed only after DataBind has built the list items from it.
        If Not dsEstados Is Nothing Then
            dsEstados.Dispose()
            dsEstados = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Records a cancellation for the pallet by calling VerificaIngreso with zero quantity, empty
    ''' lots and dates, zero armado and NO, once the configuration is found. Returns True when
    ''' VerificaIngreso reports no error, otherwise shows its message.
    ''' </summary>
    Private Function AplicaCancelaPallet() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim VerificaIngreso As New VerificaIngreso_Class
        Dim ExisteConfiguracionIngreso As Boolean
        Dim sVerificaCantidad As String


        AplicaCancelaPallet = False
        '-
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        DatosVerificacion.IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        ' The same NO is passed as the fifth argument of VerificaIngreso.
        sVerificaCantidad = "NO"
        ExisteConfiguracionIngreso = ObtieneConfiguracion()

        If ExisteConfiguracionIngreso Then
            VerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, Me.User.Identity.Name, 0, _
                                                    DatosVerificacion.IDRol, sVerificaCantidad, Nothing, Nothing, _
                                                    Nothing, Nothing, Nothing, Nothing, 0, 0)
            '-
            If Not VerificaIngreso.Err Then
                AplicaCancelaPallet = True
            Else
                ErrorMsg.Text = VerificaIngreso.ErrorStr
            End If
        End If

        '-
        If Not VerificaIngreso.Err Then
            AplicaCancelaPallet = True
        Else
            ErrorMsg.Text = VerificaIngreso.ErrorStr
        End If
        '-
        VariablesRF = Nothing
        VerificaIngreso = Nothing
    End Function
    ''' <summary>
    ''' Compares the trimmed code typed by the operator with the one GeneraClaveSeguridad stored
    ''' under IDSeguridad. A blank entry and a wrong entry each get their own message, and only an
    ''' exact match returns True; e.g. stored 23456 and typed " 23456 " passes after trimming.
    ''' </summary>
    Private Function ValidaClaveSeguridad(ByVal sClaveSeguridad As String) As Boolean
        Dim oError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim sClaveOriginal As String


        ValidaClaveSeguridad = False
        '-
        sClaveOriginal = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDSeguridad")
        '-
        If Trim(sClaveSeguridad) <> Nothing Then
            If Trim(sClaveSeguridad) = sClaveOriginal Then
                ValidaClaveSeguridad = True
            Else
                oError.Text = "La clave digitada no corresponde a la indicada. Intente nuevamente"
            End If
        Else
            oError.Text = "Debe digitar la clave de seguridad indicada"
        End If
    End Function
    ''' <summary>
    ''' Releases the pallet reserved by ValidaConjunto through RechazaConjuntoParaVerifica so it can
    ''' be processed later. With obtienePreverifica False the release is always made with NO; with
    ''' True it uses SI only when the stored TipoProceso is PreVerificacion. The cancel buttons pass
    ''' False, the error-screen and activation paths pass True.
    ''' </summary>
    Private Function RechazaConjunto(ByVal obtienePreverifica As Boolean) As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim VerificaIngreso As New VerificaIngreso_Class
        Dim EsPreverificacion As String

        RechazaConjunto = False
        '-
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        If Not obtienePreverifica Then
            EsPreverificacion = "NO"
        Else
            ' Matches the marker ValidaConjunto passed to ApartaConjuntoParaVerifica when
            ' reserving, as both derive it from the same stored TipoProceso.
            If VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso") = "PreVerificacion" Then
                EsPreverificacion = "SI"
            Else
                EsPreverificacion = "NO"
            End If
        End If
        VerificaIngreso.RechazaConjuntoParaVerifica(DatosVerificacion.IDConjunto, Me.User.Identity.Name, EsPreverificacion)
        '-
        If Not VerificaIngreso.Err Then
            RechazaConjunto = True
        Else
            ErrorMsg.Text = VerificaIngreso.ErrorStr
        End If
        '-
        VariablesRF = Nothing
        VerificaIngreso = Nothing
    End Function
    ''' <summary>
    ''' Reads the verification form into DatosVerificacion in the order quantity, manufacturer lot,
    ''' supplier lot, internal lot, armado and expiry date, stopping at the first field that fails
    ''' and leaving its message in lblErrorMsg. Each field is read only when its flag asks for it.
    ''' While FaseProceso is SolicitaVerificacion the accepted values are also written to
    ''' VariablesRF for the confirmation pass; in other phases they are not saved, so the first
    ''' entry is kept.
    ''' </summary>
    Private Function ValidaDatos() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCantidad As TextBox = CType(PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim txtLoteFabricante As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim txtLoteProveedor As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim txtLoteInterno As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim txtUnidadesPorCaja As TextBox = CType(PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim txtCajasPorConjunto As TextBox = CType(PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim txtFechaCaducidad As TextBox = CType(PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim VariablesRF As New VariablesRF_Class
        Dim FaseProceso As String


        ' The phase decides whether accepted values are stored as the first entry.
        FaseProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")
        ValidaDatos = True
        ' ObtieneCaducidad rewrites a non-empty expiry entry before any check, so every comparison
        ' below, the placeholder test included, sees its result rather than the raw text.
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            txtFechaCaducidad.Text = ObtieneCaducidad(txtFechaCaducidad.Text.Trim, Nothing)
        End If
        '-
        If ObtieneConfiguracion() Then
            ' The per-pallet flag is used, not the configuration's, so a quantity that matched on
            ' the first pass is not asked for again.
            If DatosVerificacion.VerificaCantidad = "SI" Then
                If Trim(txtCantidad.Text) <> Nothing Then
                    If IsNumeric(Trim(txtCantidad.Text)) Then
                        ' A comma is refused even where IsNumeric accepts it; e.g. 1,5 is rejected
                        ' so only a point can mark decimals.
                        If Trim(txtCantidad.Text).IndexOf(",") <> -1 Then
                            ErrorMsg.Text = "La cantidad debe ser un valor numerico. Solo se permiten numeros y punto"
                            ValidaDatos = False
                        ElseIf CDbl(Trim(txtCantidad.Text)) <= 0 Then
                            ErrorMsg.Text = "La cantidad debe ser un valor mayor o igual a cero"
                            ValidaDatos = False
                        ElseIf Me.ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                            If Trim(txtCantidad.Text).IndexOf(".") <> -1 Then
                                ErrorMsg.Text = "La cantidad debe ser un valor entero."
                                ValidaDatos = False
                            Else
                                DatosVerificacion.Cantidad = CDbl(Trim(txtCantidad.Text))
                                DatosVerificacion.Cantidad = DatosVerificacion.Cantidad * Conjunto.UnidadXCaja
                                If FaseProceso = "SolicitaVerificacion" Then
                                    VariablesRF.Escribe(Me.User.Identity.Name, "Cantidad", DatosVerificacion.Cantidad)
                                End If
                            End If
                        Else
                            ' Without box counting the quantity is taken as units and saved as the
                            ' trimmed text.
                            DatosVerificacion.Cantidad = CDbl(Trim(txtCantidad.Text))
                            If FaseProceso = "SolicitaVerificacion" Then
                                VariablesRF.Escribe(Me.User.Identity.Name, "Cantidad", Trim(txtCantidad.Text))
                            End If
                        End If
                    Else
                        ErrorMsg.Text = "La cantidad debe ser un valor numerico"
                        ValidaDatos = False
                    End If
                Else
                    ErrorMsg.Text = "Debe indicar la cantidad del pallet"
                    ValidaDatos = False
                End If
            End If

            '-Validacion del lote fabricante
            If ValidaDatos Then
                ' A manufacturer lot is required only under SI; under OB the field is shown by
                ' MuestraDatosVerificacion but not read here.
                If Me.ConfiguracionIngreso.VerificaLoteFabricante = "SI" Then
                    If Trim(txtLoteFabricante.Text) = Nothing Then
                        ErrorMsg.Text = "Debe indicar el lote fabricante"
                        ValidaDatos = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(Me.User.Identity.Name, "LoteFabricante", Trim(txtLoteFabricante.Text))
                        End If
                        DatosVerificacion.LoteFabricante = Trim(txtLoteFabricante.Text)
                    End If
                End If
            End If
            '-Validacion de lote proveedor
            If ValidaDatos Then
                If Me.ConfiguracionIngreso.VerificaLoteProveedor = "SI" Then
                    If Trim(txtLoteProveedor.Text) = Nothing Then
                        ErrorMsg.Text = "Debe indicar el lote Proveedor"
                        ValidaDatos = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(Me.User.Identity.Name, "LoteProveedor", Trim(txtLoteProveedor.Text))
                        End If
                        DatosVerificacion.LoteProveedor = Trim(txtLoteProveedor.Text)
                    End If
                End If
            End If
            '-Validacion del lote interno
            If ValidaDatos Then
                If Me.ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
                    If Trim(txtLoteInterno.Text) = Nothing Then
                        ErrorMsg.Text = "Debe indicar el lote interno"
                        ValidaDatos = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(Me.User.Identity.Name, "LoteInterno", Trim(txtLoteInterno.Text))
                        End If
                        DatosVerificacion.LoteInterno = Trim(txtLoteInterno.Text)
                    End If
                End If
            End If
            '-Validacion del armado
            If ValidaDatos Then
                ' All three armado modes require both boxes to hold numbers without commas; when
                ' MuestraDatosVerificacion clears the controls in UNIDADXCAJA or CAJAXCONJUNTO
                ' mode it fills the hidden box from the pallet so it is not empty here.
                If Me.ConfiguracionIngreso.VerificaArmado = "SI" Or _
                    Me.ConfiguracionIngreso.VerificaArmado = "UNIDADXCAJA" Or _
                    Me.ConfiguracionIngreso.VerificaArmado = "CAJAXCONJUNTO" Then
                    If Trim(txtUnidadesPorCaja.Text) = Nothing Or Trim(txtCajasPorConjunto.Text) = Nothing Then
                        ErrorMsg.Text = "Debe indicar el armado del conjunto (Unidades por caja y cajas por pallet)"
                        ValidaDatos = False
                    ElseIf Not IsNumeric(Trim(txtUnidadesPorCaja.Text)) Or Not IsNumeric(Trim(txtCajasPorConjunto.Text)) Then
                        ErrorMsg.Text = "Los valores del armado deben ser valores númericos (Unidades por caja y cajas por pallet)"
                        ValidaDatos = False
                    ElseIf Trim(txtUnidadesPorCaja.Text).IndexOf(",") <> -1 Or Trim(txtCajasPorConjunto.Text).IndexOf(",") <> -1 Then
                        ErrorMsg.Text = "Los valores del armado debe ser un valor numerico. Solo se permiten numeros y punto"
                        ValidaDatos = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(Me.User.Identity.Name, "UnidadesXCaja", Trim(txtUnidadesPorCaja.Text))
                            VariablesRF.Escribe(Me.User.Identity.Name, "CajasXConjunto", Trim(txtCajasPorConjunto.Text))
                        End If
                        ' CInt rounds a decimal boxes-per-pallet entry to the nearest even integer
                        ' at halves; e.g. 40.5 becomes 40.
                        DatosVerificacion.UnidadesPorCaja = CDbl(Trim(txtUnidadesPorCaja.Text))
                        DatosVerificacion.CajasPorConjunto = CInt(Trim(txtCajasPorConjunto.Text))
                    End If
                End If
            End If
            '-Validacion de fecha de caducidad
            If ValidaDatos Then
                ' SI and OB both make the date mandatory; SI also accepts the untouched
                ' placeholder, in which case the pallet's stored date is used and only the
                ' days-to-expiry rule is applied.
                If Me.ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Or Me.ConfiguracionIngreso.VerificaFechaCaducidad = "OB" Then
                    If Trim(txtFechaCaducidad.Text) = Nothing Then
                        ErrorMsg.Text = "Debe indicar la fecha de caducidad"
                        ValidaDatos = False
                    Else
                        If Me.ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
                            'Verifica los parametros
                            If txtFechaCaducidad.Text = "dd/mm/aaaa" Then
                                'Solo hace directamente la validación de la fecha de caducidad.
                                DatosVerificacion.FechaCaducidad = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
                                ' ValidaDiasCaducidad checks the date against the configured
                                ' DiasCaducidad; the error label text is passed as its last
                                ' argument, so its message is what the error form shows.
                                If Not ValidaDiasCaducidad(DatosVerificacion.FechaCaducidad, Me.ConfiguracionIngreso.DiasCaducidad, ErrorMsg.Text) Then
                                    ValidaDatos = False
                                Else
                                    If FaseProceso = "SolicitaVerificacion" Then
                                        VariablesRF.Escribe(Me.User.Identity.Name, "FechaCaducidad", DatosVerificacion.FechaCaducidad)
                                    End If
                                End If
                            Else
                                ' A typed date must first pass ValidaFecha; only then is the days
                                ' rule applied and the trimmed text kept.
                                If Not ValidaFecha(txtFechaCaducidad.Text) Then
                                    'Primero valida el formato de la fecha de caducidad
                                    ErrorMsg.Text = "El formato o la fecha de caducidad es incorrecto"
                                    ValidaDatos = False
                                Else
                                    If Not ValidaDiasCaducidad(Trim(txtFechaCaducidad.Text), Me.ConfiguracionIngreso.DiasCaducidad, ErrorMsg.Text) Then
                                        ValidaDatos = False
                                    Else
                                        If FaseProceso = "SolicitaVerificacion" Then
                                            VariablesRF.Escribe(Me.User.Identity.Name, "FechaCaducidad", Trim(txtFechaCaducidad.Text))
                                        End If
                                        DatosVerificacion.FechaCaducidad = Trim(txtFechaCaducidad.Text)
                                    End If
                                End If
                            End If
                        Else
                            ' OB has no placeholder shortcut: the typed date is always
                            ' format-checked and then checked against DiasCaducidad.
                            If Not ValidaFecha(txtFechaCaducidad.Text) Then
                                'Primero valida el formato de la fecha de caducidad
                                ErrorMsg.Text = "El formato o la fecha de caducidad es incorrecto"
                                ValidaDatos = False
                            Else
                                If Not ValidaDiasCaducidad(Trim(txtFechaCaducidad.Text), Me.ConfiguracionIngreso.DiasCaducidad, ErrorMsg.Text) Then
                                    ValidaDatos = False
                                Else
                                    If FaseProceso = "SolicitaVerificacion" Then
                                        VariablesRF.Escribe(Me.User.Identity.Name, "FechaCaducidad", Trim(txtFechaCaducidad.Text))
                                    End If
                                    DatosVerificacion.FechaCaducidad = Trim(txtFechaCaducidad.Text)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Shows or hides each input of the verification form from the current flags and, when
    ''' bLimpiaControles is True, resets its value: to empty, to the dd/mm/aaaa placeholder for the
    ''' expiry date, or to the pallet's own value when MostrarDatosVerificacion is SI. With
    ''' bLimpiaControles False, as when _ActivaForma reopens the form, visible fields keep what was
    ''' typed, while most hidden fields are still reset.
    ''' </summary>
    Private Sub MuestraDatosVerificacion(ByVal bLimpiaControles As Boolean)
        Dim lblConjuntoID As Label = CType(PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        Dim txtCantidad As TextBox = CType(PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim lblCantidad As Label = CType(PanelVerificacion.Content.FindControl("lblCantidad"), Label)

        Dim txtLoteFabricante As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim lblLoteFabricante As Label = CType(PanelVerificacion.Content.FindControl("lblLoteFabricante"), Label)
        Dim txtLoteProveedor As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim lblLoteProveedor As Label = CType(PanelVerificacion.Content.FindControl("lblLoteProveedor"), Label)
        Dim txtLoteInterno As TextBox = CType(PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim lblLoteInterno As Label = CType(PanelVerificacion.Content.FindControl("lblLoteInterno"), Label)
        Dim txtUnidadesPorCaja As TextBox = CType(PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim lblUnidadesPorCaja As Label = CType(PanelVerificacion.Content.FindControl("lblUnidadesPorCaja"), Label)
        Dim txtCajasPorConjunto As TextBox = CType(PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim lblCajasPorConjunto As Label = CType(PanelVerificacion.Content.FindControl("lblCajasPorConjunto"), Label)
        Dim txtFechaCaducidad As TextBox = CType(PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim lblFechaCaducidad As Label = CType(PanelVerificacion.Content.FindControl("lblFechaCaducidad"), Label)
        Dim txtFechaFabricacion As TextBox = CType(PanelVerificacion.Content.FindControl("txtFechaFabricacion"), TextBox)
        Dim lblFechaFabricacion As Label = CType(PanelVerificacion.Content.FindControl("lblFechaFabricacion"), Label)
        Dim lblProductoDesc As Label = CType(PanelVerificacion.Content.FindControl("lblProductoDesc"), Label)


        '-
        lblConjuntoID.Text = DatosVerificacion.IDConjunto
        lblConjuntoID.Visible = True
        '-
        If DatosVerificacion.VerificaCantidad = "SI" Then
            If bLimpiaControles Then txtCantidad.Text = Nothing
            If Me.ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                lblCantidad.Text = "Cant.Cjas:"
            Else
                lblCantidad.Text = "Cant.pzas:"
            End If
            lblCantidad.Visible = True
            txtCantidad.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtCantidad.Text = Conjunto.Cantidad
            End If
        Else
            txtCantidad.Text = Nothing
            lblCantidad.Visible = False
            txtCantidad.Visible = False
        End If
        '-
        If (Me.ConfiguracionIngreso.VerificaLoteFabricante = "SI" Or Me.ConfiguracionIngreso.VerificaLoteFabricante = "OB") Then
            lblLoteFabricante.Visible = True
            If bLimpiaControles Then txtLoteFabricante.Text = Nothing
            txtLoteFabricante.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtLoteFabricante.Text = Conjunto.LoteFabricante
            End If
        Else
            lblLoteFabricante.Visible = False
            txtLoteFabricante.Text = Nothing
            txtLoteFabricante.Visible = False
        End If
        '-
        If (Me.ConfiguracionIngreso.VerificaLoteProveedor = "SI" Or Me.ConfiguracionIngreso.VerificaLoteProveedor = "OB") Then
            lblLoteProveedor.Visible = True
            If bLimpiaControles Then txtLoteProveedor.Text = Nothing
            txtLoteProveedor.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtLoteProveedor.Text = Conjunto.LoteProveedor
            End If
        Else
            lblLoteProveedor.Visible = False
            txtLoteProveedor.Text = Nothing
            txtLoteProveedor.Visible = False
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
            lblLoteInterno.Visible = True
            If bLimpiaControles Then txtLoteInterno.Text = Nothing
            txtLoteInterno.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtLoteInterno.Text = Conjunto.LoteInterno
            End If
        Else
            lblLoteInterno.Visible = False
            txtLoteInterno.Text = Nothing
            txtLoteInterno.Visible = False
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaArmado = "SI" Then
            lblUnidadesPorCaja.Visible = True
            If bLimpiaControles Then txtUnidadesPorCaja.Text = Nothing
            txtUnidadesPorCaja.Visible = True

            lblCajasPorConjunto.Visible = True
            If bLimpiaControles Then txtCajasPorConjunto.Text = Nothing
            txtCajasPorConjunto.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtUnidadesPorCaja.Text = Conjunto.UnidadXCaja
                If bLimpiaControles Then txtCajasPorConjunto.Text = Conjunto.CajaXConjunto
            End If
        ElseIf Me.ConfiguracionIngreso.VerificaArmado = "NO" Then
            lblUnidadesPorCaja.Visible = False
            txtUnidadesPorCaja.Visible = False
            txtUnidadesPorCaja.Text = "0"
            lblCajasPorConjunto.Visible = False
            txtCajasPorConjunto.Visible = False
            txtCajasPorConjunto.Text = "0"
        ElseIf Me.ConfiguracionIngreso.VerificaArmado = "UNIDADXCAJA" Then
            lblUnidadesPorCaja.Visible = True
            If bLimpiaControles Then txtUnidadesPorCaja.Text = Nothing
            txtUnidadesPorCaja.Visible = True

            lblCajasPorConjunto.Visible = False
            If bLimpiaControles Then txtCajasPorConjunto.Text = Nothing
            txtCajasPorConjunto.Visible = False
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtUnidadesPorCaja.Text = Conjunto.UnidadXCaja
            End If
            If bLimpiaControles Then txtCajasPorConjunto.Text = Conjunto.CajaXConjunto
        ElseIf Me.ConfiguracionIngreso.VerificaArmado = "CAJAXCONJUNTO" Then
            lblUnidadesPorCaja.Visible = False
            If bLimpiaControles Then txtUnidadesPorCaja.Text = Nothing
            txtUnidadesPorCaja.Visible = False

            lblCajasPorConjunto.Visible = True
            If bLimpiaControles Then txtCajasPorConjunto.Text = Nothing
            txtCajasPorConjunto.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtCajasPorConjunto.Text = Conjunto.CajaXConjunto
            End If
            If bLimpiaControles Then txtUnidadesPorCaja.Text = Conjunto.UnidadXCaja
        End If
        '-
        If (Me.ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Or Me.ConfiguracionIngreso.VerificaFechaCaducidad = "OB") Then
            lblFechaCaducidad.Visible = True
            ' ValidaDatos compares the entry with this same placeholder text under SI to decide
            ' whether the stored date is used.
            If bLimpiaControles Then txtFechaCaducidad.Text = "dd/mm/aaaa"
            txtFechaCaducidad.Visible = True
            If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles Then txtFechaCaducidad.Text = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
            End If
        Else
            lblFechaCaducidad.Visible = False
            txtFechaCaducidad.Text = Nothing
            txtFechaCaducidad.Visible = False
        End If
        '-
        If Me.ConfiguracionIngreso.VerificaFechaFabricacion = "SI" Then
            lblFechaFabricacion.Visible = True
            txtFechaFabricacion.Visible = True
            If bLimpiaControles Then txtFechaFabricacion.Text = Format(Conjunto.FechaFabricacion, "dd/MM/yyyy")
        Else
            lblFechaFabricacion.Visible = False
            txtFechaFabricacion.Text = Nothing
            txtFechaFabricacion.Visible = False
        End If
        '-
        lblProductoDesc.Text = Conjunto.NombreProducto
    End Sub
    ''' <summary>
    ''' Makes Conjunto and ConfiguracionIngreso available for the pallet in
    ''' DatosVerificacion.IDConjunto, taken from the user variables when empty. On the first call of
    ''' a request it reads the pallet and its receiving document; then, if lblConfiguracionIngreso
    ''' is NO, it queries the configuration by warehouse, company, receiving type and product and
    ''' saves it to the labels, otherwise it rebuilds it from the labels. Later calls in the same
    ''' request return True at once; any failed read returns False with a message.
    ''' </summary>
    Private Function ObtieneConfiguracion() As Boolean
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ConfiguracionIngresoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim DocumentoIngreso As New DocumentoIngreso_Class

        ObtieneConfiguracion = False
        '-
        If DatosVerificacion.IDConjunto = Nothing Then
            DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        End If
        '-
        If Me.ConfiguracionIngreso Is Nothing Or Conjunto Is Nothing Then
            Conjunto = New Conjunto_Class
            Conjunto.IDConjunto = DatosVerificacion.IDConjunto
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            '-
            If Not Conjunto.Err Then
                DatosVerificacion.IDBodega = Conjunto.IDBodega
                DatosVerificacion.IDCompania = Conjunto.IDCompania
                DatosVerificacion.IDProducto = Conjunto.IDProducto
                DatosVerificacion.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                '-Obtiene tipo de ingreso
                DocumentoIngreso.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                ' The receiving document supplies IDTipoIngreso, one of the four keys of the
                ' configuration query.
                DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If Not DocumentoIngreso.Err Then
                    Me.ConfiguracionIngreso = New ConfiguracionIngreso_Class
                    ' NO is set by ActivafrmSolicitaConjunto for each new pallet, so the database
                    ' is queried once per pallet and the labels serve every later request.
                    If ConfiguracionIngresoLabel.Text = "NO" Then
                        DatosVerificacion.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso
                        '-
                        Me.ConfiguracionIngreso.IDBodega = DatosVerificacion.IDBodega
                        Me.ConfiguracionIngreso.IDCompania = DatosVerificacion.IDCompania
                        Me.ConfiguracionIngreso.IDTipoIngreso = DatosVerificacion.IDTipoIngreso
                        '-
                        Me.ConfiguracionIngreso.IDProducto = DatosVerificacion.IDProducto
                        Me.ConfiguracionIngreso.SeleccionaProceso()
                        If Not Me.ConfiguracionIngreso.Err Then
                            ' SI starts the quantity flag on for a newly loaded pallet.
                            CargaParametrosEnEtiquetas("SI")
                            ObtieneConfiguracion = True
                        Else
                            ErrorMsg.Text = Me.ConfiguracionIngreso.ErrorStr
                        End If
                    Else
                        CargaParametrosDeEtiquetas(DatosVerificacion.VerificaCantidad)
                        ObtieneConfiguracion = True
                    End If
                Else
                    ErrorMsg.Text = DocumentoIngreso.ErrorStr
                End If
            Else
                ErrorMsg.Text = Conjunto.ErrorStr
            End If
        Else
            ObtieneConfiguracion = True
        End If
        VariablesRF = Nothing
        DocumentoIngreso = Nothing
    End Function
    ''' <summary>
    ''' Checks the typed container code through ConsultaContenedor and, when it exists, saves it
    ''' under IDContenedor, where _AsociaConjunto and _CargaConjuntos read it. Blank input is
    ''' refused with its own message and returns False.
    ''' </summary>
    Private Function _ValidaContenedor() As Boolean
        Dim _IDContenedor As TextBox = CType(PanelSolicitaContenedor.Content.FindControl("txtIDContenedor"), TextBox)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Contenedor As New AsociaContenedor_Class
        Dim VariablesRF As New VariablesRF_Class

        _ValidaContenedor = False
        '-
        If Trim(_IDContenedor.Text) <> Nothing Then
            '-
            Contenedor.ConsultaContenedor(Trim(_IDContenedor.Text))
            If Not Contenedor.Err Then
                VariablesRF.Escribe(Me.User.Identity.Name, "IDContenedor", Trim(_IDContenedor.Text))
                _ValidaContenedor = True
            Else
                ErrorMsg.Text = Contenedor.ErrorStr
            End If
        Else
            ErrorMsg.Text = "No ha indicado el contenedor"
        End If
        Contenedor = Nothing
        VariablesRF = Nothing
    End Function
    ''' <summary>
    ''' Validates the scanned pallet and reserves it for this operator. The pallet must load through
    ''' ObtieneConfiguracion and have a pending task of type 1 or 13. With obtienePreverifica True,
    ''' a verification of a pallet configured for pre-verification also needs an existing
    ''' pre-verification record, and a pre-verification needs the configuration to allow it. Only
    ''' then is ApartaConjuntoParaVerifica called and IDConjunto saved; returns True on success.
    ''' </summary>
    Private Function ValidaConjunto(ByVal obtienePreverifica As Boolean) As Boolean
        Dim _IDConjunto As TextBox = CType(PanelSolicitaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim AsociaConjunto As New VerificaIngreso_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim ConjuntoAduana As New ConjuntoAduana_Class
        Dim ConjuntoTarea As New ConjuntoTarea_Class
        Dim EsPreverificacion As String
        Dim TipoProceso As String
        Dim Continua As Boolean

        Continua = False
        TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")

        ValidaConjunto = False
        '-
        If Not obtienePreverifica Then
            EsPreverificacion = "NO"
        Else
            '-
            TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
            If TipoProceso = "PreVerificacion" Then
                EsPreverificacion = "SI"
            Else
                EsPreverificacion = "NO"
            End If
        End If
        '-Solo para el subProyecto LorlaDex
        If ObtieneSubProyecto(Me.Session("cia")) = "lorladex" Then
            ' Long codes are normalised for one sub-project: a code longer than 12 characters and
            ' not exactly 15 keeps its last 9 characters, padded with zeros to 12; e.g.
            ' ABCDE123456789 (14 characters) becomes 123456789000, while 15-character and shorter
            ' codes stay as typed.
            If Len(_IDConjunto.Text) > 12 And Len(_IDConjunto.Text) <> 15 Then
                _IDConjunto.Text = CStr(Right(_IDConjunto.Text, 9).ToString.Trim.PadRight(12, "0"c))
            End If
        End If
        '-
        If Trim(_IDConjunto.Text) <> Nothing Then
            ' Set before ObtieneConfiguracion so it loads the scanned pallet rather than one
            ' stored for the user.
            DatosVerificacion.IDConjunto = Trim(_IDConjunto.Text)
            If ObtieneConfiguracion() Then
                ConjuntoTarea.IDConjunto = Trim(_IDConjunto.Text)
                ConjuntoTarea.SeleccionaProceso()
                If Not ConjuntoTarea.Err Then
                    If ConjuntoTarea.IDTipoTarea = 1 Or ConjuntoTarea.IDTipoTarea = 13 Then
                        'Verifica que el pallet no este dado de alta para preverificacion
                        If Not obtienePreverifica Then
                            Continua = True
                        Else
                            'Entonces se puede aplicar la preverificiacion epecificada
                            If TipoProceso = "Verificacion" Then
                                'Sólo necesita verificación previa
                                If Me.ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                                    ' A pre-verification record found for the pallet is what
                                    ' allows the verification to go on; a read error is taken as
                                    ' no record.
                                    ConjuntoAduana.IDConjunto = DatosVerificacion.IDConjunto
                                    ConjuntoAduana.SeleccionaProceso()
                                    If Not ConjuntoAduana.Err Then
                                        'Si se encontró una prever registrada
                                        Continua = True
                                    Else
                                        ErrorMsg.Text = "El pallet no ha sido preverificado."
                                    End If
                                Else
                                    'No se requiere prever, asi que continua
                                    Continua = True
                                End If
                            Else
                                'Es una preverificacion
                                If Me.ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                                    'Si requiere prever, continua
                                    Continua = True
                                Else
                                    ErrorMsg.Text = "El producto del conjunto o el tipo de ingreso del mismo" & _
                                                                 " no esta configurado para realizar este proceso."
                                End If
                            End If
                        End If
                    Else
                        ErrorMsg.Text = "El pallet no esta pendiente de este proceso"
                    End If
                Else
                    ErrorMsg.Text = "El pallet no esta pendiente de este proceso"
                End If
            End If
        Else
            ErrorMsg.Text = "Debe indicar el pallet a verificar"
        End If
        '-
        If Continua Then
            '-Solo para el subProyecto LorlaDex
            If ObtieneSubProyecto(Me.Session("cia")) = "lorladex" Then
                If Len(_IDConjunto.Text) > 12 And Len(_IDConjunto.Text) <> 15 Then
                    _IDConjunto.Text = CStr(Right(_IDConjunto.Text, 9).ToString.Trim.PadRight(12, "0"c))
                End If
            End If
            '-
            AsociaConjunto.ApartaConjuntoParaVerifica(Trim(_IDConjunto.Text), Me.User.Identity.Name, EsPreverificacion)
            If Not AsociaConjunto.Err Then
                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", Trim(_IDConjunto.Text))
                DatosVerificacion.IDConjunto = Trim(_IDConjunto.Text)
                ValidaConjunto = True
            Else
                ErrorMsg.Text = AsociaConjunto.ErrorStr
            End If
        End If

        VariablesRF = Nothing
        AsociaConjunto = Nothing
        ConjuntoAduana = Nothing
    End Function
    ''' <summary>
    ''' Returns the form title by the same rule as ColocaTitulosFormasgrales: query string first,
    ''' then the stored TipoProceso, with PreVerificacion choosing the pre-verification title.
    ''' </summary>
    Private Function TituloProceso() As String
        Dim VariablesRF As New VariablesRF_Class
        Dim oProceso As String

        If Me.Page.Request.QueryString.Get("TipoProceso") <> Nothing Then
            oProceso = Me.Page.Request.QueryString.Get("TipoProceso")
        Else
            oProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        End If
        If oProceso = "PreVerificacion" Then
            TituloProceso = "Preverificación de Pallet"
        Else
            TituloProceso = "Verificación de Pallet"
        End If
    End Function
    ''' <summary>
    ''' Builds a five-character code from a random non-negative integer by taking characters 2 to 6
    ''' of its decimal text, and stores it under IDSeguridad, where ActivafrmConfirmaPreverificacion
    ''' shows it and ValidaClaveSeguridad checks it. E.g. 1234567890 gives 23456. Substring needs
    ''' the number's text to have at least six digits.
    ''' </summary>
    Private Sub GeneraClaveSeguridad()
        Dim VariablesRF As New VariablesRF_Class
        Dim sRandNum As String = New Random().Next().ToString
        Dim sClaveSeguridad As String

        sClaveSeguridad = sRandNum.Substring(1, 5)
        VariablesRF.Escribe(Me.User.Identity.Name, "IDSeguridad", sClaveSeguridad)
    End Sub
    ''' <summary>
    ''' Asks Seguridad_Class.Valida whether the user's session role may use the module; the fifth
    ''' argument differs between Verificacion and any other process type. On refusal it fills the
    ''' no-access message and, when a URL is still stored for the user, adds a request to restore
    ''' the role's permissions so the terminal's pending process can finish.
    ''' </summary>
    Private Function ValidaPermisos() As Boolean
        Dim _Licencia As New Seguridad_Class
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim TipoProceso As String

        If Me.Page.Request.QueryString.Get("TipoProceso") <> Nothing Then
            TipoProceso = Me.Page.Request.QueryString.Get("TipoProceso")
        Else
            TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        End If
        '-
        If TipoProceso = "Verificacion" Then
            ValidaPermisos = _Licencia.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), 1, 8, 15, 5)
        Else
            ValidaPermisos = _Licencia.Valida(Me.User.Identity.Name, Me.Session.Item("Rol"), 1, 8, 44, 5)
        End If


        If Not ValidaPermisos Then
            'Si no tiene permiso
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
            If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
                lblMsgAcceso.Text &= "Solicite con el administrador del sistema que restablezcan los permisos para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name + " para el módulo, "
                lblMsgAcceso.Text &= " para que se termine el proceso y se restablezca la funcionalidad de la terminal"
            End If
        End If
        VariablesRF = Nothing
        _Licencia = Nothing
    End Function
    ''' <summary>
    ''' Shows the pallet's pre-verification data and the security code to type back. Each field
    ''' prefers the pre-verification record and falls back to the pallet record, as
    ''' ConfirmaPreverificacion does when it later registers the same values. If the record cannot
    ''' be read, the pallet is released and the error form is shown with FormaActual set to the
    ''' pallet form.
    ''' </summary>
    Private Sub ActivafrmConfirmaPreverificacion()
        Dim lblTituloCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblTituloCPV"), Label)
        Dim lblConjuntoIDCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblConjuntoIDCPV"), Label)
        Dim lblCantidadCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPV"), Label)
        Dim lblIDEstadoCalidadCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblIDEstadoCalidadCPV"), Label)
        Dim lblLoteFabricanteCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblLoteFabricanteCPV"), Label)
        Dim lblLoteProveedorCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblLoteProveedorCPV"), Label)
        Dim lblLoteInternoCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblLoteInternoCPV"), Label)
        Dim lblUnidadesXCajaCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblUnidadesXCajaCPV"), Label)
        Dim lblCajasXConjuntoCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblCajasXConjuntoCPV"), Label)
        Dim lblFechaCaducidadCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblFechaCaducidadCPV"), Label)
        Dim lblMsgCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblMsgCPV"), Label)
        Dim lblIDSeguridadCPV As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblIDSeguridadCPV"), Label)
        Dim txtIDSeguridadCPV As TextBox = CType(PanelConfirmaPreverificacion.Content.FindControl("txtIDSeguridadCPV"), TextBox)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblCantidadCPVUM As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPVUM"), Label)
        Dim lblCantidadCPVUM1 As Label = CType(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPVUM1"), Label)

        Dim VariablesRF As New VariablesRF_Class
        Dim ConfirmarDatos As New ConjuntoAduana_Class
        Dim Producto As New Producto_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim CantidadUnidadMedidaIngreso As Double

        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        '-
        ObtieneConfiguracion()
        '-
        ConfirmarDatos.IDConjunto = DatosVerificacion.IDConjunto
        ConfirmarDatos.SeleccionaProceso()
        '-
        If Not ConfirmarDatos.Err Then
            lblConjuntoIDCPV.Text = DatosVerificacion.IDConjunto


            lblCantidadCPV.Text = ConfirmarDatos.Cantidad
            Producto.IDCompania = Conjunto.IDCompania
            Producto.IDProducto = Conjunto.IDProducto
            Producto.SeleccionaProceso()

            UnidadProducto.IDUnidadProducto = Producto.IDUnidadProducto
            UnidadProducto.SeleccionaProceso()

            If Not UnidadProducto.Err Then
                ' Also shows the quantity in the product's receiving unit: divided by
                ' FactorIngresoAlmacen when above 1, otherwise by the pallet's units per box; e.g.
                ' 120 units with factor 24 give 5, and with factor 1 and 10 units per box give 12.
                ' If the unit record fails the figure stays 0.
                If UnidadProducto.FactorIngresoAlmacen > 1 Then
                    CantidadUnidadMedidaIngreso = ConfirmarDatos.Cantidad / UnidadProducto.FactorIngresoAlmacen
                Else
                    CantidadUnidadMedidaIngreso = ConfirmarDatos.Cantidad / Conjunto.UnidadXCaja
                End If
            End If

            ' In box mode the text adds the pallet's units per box after the receiving-unit count.
            If Me.ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                lblCantidadCPVUM.Text = CantidadUnidadMedidaIngreso.ToString & " " & Producto.IDUnidadMedidaIngreso & " de " & Conjunto.UnidadXCaja.ToString & " Unidades "
            Else
                lblCantidadCPVUM.Text = CantidadUnidadMedidaIngreso.ToString & " " & Producto.IDUnidadMedidaIngreso
            End If


            If ConfirmarDatos.IDEstadoCalidad <> Nothing Then
                lblIDEstadoCalidadCPV.Text = ConfirmarDatos.IDEstadoCalidad
            Else
                lblIDEstadoCalidadCPV.Text = Conjunto.IDEstadoCalidad
            End If
            If ConfirmarDatos.LoteFabricante <> Nothing Then
                lblLoteFabricanteCPV.Text = ConfirmarDatos.LoteFabricante
            Else
                lblLoteFabricanteCPV.Text = Conjunto.LoteFabricante
            End If
            If ConfirmarDatos.LoteProveedor <> Nothing Then
                lblLoteProveedorCPV.Text = ConfirmarDatos.LoteProveedor
            Else
                lblLoteProveedorCPV.Text = Conjunto.LoteProveedor
            End If
            If ConfirmarDatos.LoteInterno <> Nothing Then
                lblLoteInternoCPV.Text = ConfirmarDatos.LoteInterno
            Else
                lblLoteInternoCPV.Text = Conjunto.LoteInterno
            End If
            If ConfirmarDatos.UnidadXCaja <> Nothing Then
                lblUnidadesXCajaCPV.Text = CStr(ConfirmarDatos.UnidadXCaja)
            Else
                lblUnidadesXCajaCPV.Text = CStr(Conjunto.UnidadXCaja)
            End If
            If ConfirmarDatos.CajaXConjunto <> Nothing Then
                lblCajasXConjuntoCPV.Text = CStr(ConfirmarDatos.CajaXConjunto)
            Else
                lblCajasXConjuntoCPV.Text = CStr(Conjunto.CajaXConjunto)
            End If
            If ConfirmarDatos.FechaCaducidad <> Nothing Then
                lblFechaCaducidadCPV.Text = Format(ConfirmarDatos.FechaCaducidad, "dd/MM/yyyy")
            Else
                lblFechaCaducidadCPV.Text = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
            End If
            lblMsgCPV.Text = "Para aceptar los datos digite la clave que se "
            lblMsgCPV.Text &= "muestra a continuación"
            ' Shows the code stored by GeneraClaveSeguridad; the operator types it into
            ' txtIDSeguridadCPV, which is cleared on the next line.
            lblIDSeguridadCPV.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDSeguridad")
            txtIDSeguridadCPV.Text = Nothing
            '-
            Me.ActiveForm = frmConfirmaPreverificacion
        Else
            'No se puede confirmar ningún dato. Por lo pronto elimina el pallet del proceso al continuar
            Call RechazaConjunto(True)
            ErrorMsg.Text = ConfirmarDatos.ErrorStr
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
        ConfirmarDatos = Nothing
        Producto = Nothing
    End Sub
    ''' <summary>
    ''' Loads the quality states and shows the selection form, adding a confirmation message in the
    ''' ConfirmaEstadoCalidad phase. When no states exist it shows the error form with FormaActual
    ''' RechazaConjunto, so accepting the error releases the pallet and returns to the pallet form.
    ''' </summary>
    Private Sub ActivafrmSeleccionaEstadoCalidad()
        Dim lblMsgConfirmaEstadoCalidad As Label = CType(PanelSeleccionaEstadoCalidad.Content.FindControl("lblMsgConfirmaEstadoCalidad"), Label)
        Dim lblTituloSeleccionaEstadoCalidad As Label = CType(PanelSeleccionaEstadoCalidad.Content.FindControl("lblTituloSeleccionaEstadoCalidad"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim FaseProceso As String

        '-
        CargaEstadosCalidad()
        FaseProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")

        lblTituloSeleccionaEstadoCalidad.Text = TituloProceso()
        If FaseProceso = "ConfirmaEstadoCalidad" Then
            'Ajuste verificaciones
            lblMsgConfirmaEstadoCalidad.Text = "Confirmar el estado de calidad del pallet"
            lblMsgConfirmaEstadoCalidad.Visible = True
        Else
            'Ajuste verificaciones
            lblMsgConfirmaEstadoCalidad.Visible = False
        End If
        If nEstadosCalidad > 0 Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
            Me.ActiveForm = frmSeleccionaEstadoCalidad
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Shows the product check form for the stored pallet, loading the configuration when this
    ''' request has not yet done so; the product box ends up empty so the operator has to scan the
    ''' code.
    ''' </summary>
    Private Sub ActivafrmVerificaProducto()
        Dim VariablesRF As New VariablesRF_Class
        Dim lblIDConjuntoVerificaProducto As Label = CType(PanelValidacionProducto.Content.FindControl("lblIDConjuntoVerificaProducto"), Label)
        Dim lblTituloVerificaProducto As Label = CType(PanelValidacionProducto.Content.FindControl("lblTituloVerificaProducto"), Label)
        Dim txtIDProducto As TextBox = CType(PanelValidacionProducto.Content.FindControl("txtIDProducto"), TextBox)

        If Me.ConfiguracionIngreso Is Nothing Then
            ObtieneConfiguracion()
        End If
        DatosVerificacion.TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")

        lblTituloVerificaProducto.Text = TituloProceso()
        lblIDConjuntoVerificaProducto.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
        If Me.ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
            txtIDProducto.Text = Conjunto.IDProducto
        End If
        '-
        txtIDProducto.Text = Nothing
        Me.ActiveForm = frmVerificaProducto
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Picks the first data step after a pallet is accepted: product check when VerificaProducto is
    ''' SI, else quality state when VerificaEstadoCalidad is SI, else the verification form in the
    ''' SolicitaVerificacion phase. It relies on the configuration loaded by ValidaConjunto in the
    ''' same request.
    ''' </summary>
    Private Sub SolicitaParametros(Optional ByVal sender As Object = Nothing, Optional ByVal e As System.EventArgs = Nothing)
        Dim VariablesRF As New VariablesRF_Class

        If Me.ConfiguracionIngreso.VerificaProducto = "SI" Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificaProducto")
            Call ActivafrmVerificaProducto()
        ElseIf Me.ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
            'Tira primero la configuracion del estado de calidad
            VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaEstadoCalidad")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
            Call ActivafrmSeleccionaEstadoCalidad()
        Else
            'Si no, solicita directamente los datos de la verificacion
            VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
            Call ActivafrmVerificacion(True)
            ' When the configuration does not verify quantity, the just-shown form is submitted at
            ' once through cmdAceptaVerificacion_Click, which reads neither sender nor e.
            If Me.ConfiguracionIngreso.VerificaCantidad = "NO" Then Call cmdAceptaVerificacion_Click(sender, e)
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Joins the names of request parameters that start with _ctl, in request order, stopping after
    ''' the ASP.NET_SessionId key or the last key; e.g. keys _ctl0:a, x, _ctl1 give _ctl0:a_ctl1.
    ''' InStr returning 1 means the prefix sits at the very start.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim sI As Double = 0
        Dim sClave As String = Nothing
        Dim sCadena As String = Nothing
        Do
            sClave = CType(Me.Page.Request.Params.Keys(sI), String)
            'Busca los controles de donde regresa
            If InStr(sClave, "_ctl", CompareMethod.Binary) = 1 Then
                sCadena = sCadena + sClave
            End If
            sI += 1
        Loop While sI < Me.Page.Request.Params.Count And sClave <> "ASP.NET_SessionId"
        Return sCadena
    End Function
    ''' <summary>
    ''' Shows the verification form titled for the process, with a confirmation message in the
    ''' ConfirmaVerificacion phase. If the configuration cannot be loaded, the pallet is released
    ''' and the pallet form is shown instead; if the release also fails, the active form is left as
    ''' it was.
    ''' </summary>
    Private Sub ActivafrmVerificacion(ByVal bLimpiaControles As Boolean)
        Dim lblMsgConfirmaVerificacion As Label = CType(PanelVerificacion.Content.FindControl("lblMsgConfirmaVerificacion"), Label)
        Dim lblTitulo As Label = CType(PanelVerificacion.Content.FindControl("lblTitulo"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim FaseProceso As String


        '-
        FaseProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")

        lblTitulo.Text = TituloProceso()
        If FaseProceso = "ConfirmaVerificacion" Then
            'Ajuste verificaciones
            lblMsgConfirmaVerificacion.Text = "Confirmar los datos del pallet"
            lblMsgConfirmaVerificacion.Visible = True
        Else
            'Ajuste verificaciones
            lblMsgConfirmaVerificacion.Visible = False
        End If
        '-
        If ObtieneConfiguracion() Then
            MuestraDatosVerificacion(bLimpiaControles)
            Me.ActiveForm = frmVerificacion
        ElseIf RechazaConjunto(True) Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
            Call ActivafrmSolicitaConjunto()
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Resets for the next pallet: deletes the per-pallet user variables, marks the configuration
    ''' labels NO so ObtieneConfiguracion reloads from the database, and shows an empty pallet form
    ''' titled for the process. Callers write FormaActual themselves before calling.
    ''' </summary>
    Private Sub ActivafrmSolicitaConjunto()
        Dim ConfiguracionIngresoLabel As Label = CType(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        Dim _IDConjunto As TextBox = CType(PanelSolicitaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim lblTituloSolicitaConjunto As Label = CType(PanelSolicitaConjunto.Content.FindControl("lblTituloSolicitaConjunto"), Label)
        Dim cmdCancelaPallet As Command = CType(PanelSolicitaConjunto.Content.FindControl("cmdCancelaPallet"), Command)
        Dim VariablesRF As New VariablesRF_Class

        '-
        Call LimpiaVariablesDeConjunto()
        ConfiguracionIngresoLabel.Text = "NO"
        lblTituloSolicitaConjunto.Text = TituloProceso()

        _IDConjunto.Text = Nothing
        Me.ActiveForm = frmSolicitaConjunto
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Starts a container session: only Verificacion continues to the container form; any other
    ''' process type gets the error form with FormaActual on the container form, so accepting the
    ''' error comes back here and meets the same check.
    ''' </summary>
    Private Sub ActivafrmSolicitaContenedor()
        Dim _IDContenedor As TextBox = CType(PanelSolicitaContenedor.Content.FindControl("txtIDContenedor"), TextBox)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        '-
        Call LimpiaVariablesDeConjunto()
        DatosVerificacion.TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        '-
        If DatosVerificacion.TipoProceso = "Verificacion" Then
            _IDContenedor.Text = Nothing
            Me.ActiveForm = frmSolicitaContenedor
        Else
            ErrorMsg.Text = "Este Modulo no aplica para Preverificacion."
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Handles the error form's accept button: if the user's stored URL is this page, reopens the
    ''' form named in FormaActual through _ActivaForma, which first releases the pallet when the
    ''' name is RechazaConjunto; otherwise sends the user to the stored URL.
    ''' </summary>
    Private Sub _errorResume()
        Dim _VariablesRF As New VariablesRF_Class
        Dim sURL As String

        sURL = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If sURL = _URLActual Then
            _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(_VariablesRF.Valor)
        Else
            RedirectToMobilePage(sURL)
        End If
        _VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every variable stored for the user, which ends the saved process state, and returns
    ''' to the receiving menu.
    ''' </summary>
    Private Sub _goBack()
        Dim _VariablesRF As New VariablesRF_Class

        _VariablesRF.IDUsuario = Me.User.Identity.Name
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub
    Private Sub ActivafrmVerDetalle()
        Call _CargaConjuntos()
        Me.ActiveForm = frmVerDetalle
    End Sub
    ''' <summary>
    ''' Lists the pallets already linked to the container saved under IDContenedor; the count label
    ''' is set only when rows exist, so an empty container leaves the label's earlier text.
    ''' </summary>
    Private Sub _CargaConjuntos()
        Dim olConjuntos As ObjectList = CType(PanelVerDetalle.Content.FindControl("olConjuntos"), ObjectList)
        Dim lblRegistros As Label = CType(PanelVerDetalle.Content.FindControl("lblRegistros"), Label)
        Dim dsTasks As DataSet
        Dim vr As New VariablesRF_Class
        Dim _Contenedor As New Conjunto_Class
        Dim _IDContenedor As String
        Dim dtTasks As DataTable

        _IDContenedor = vr.ObtieneValor(Me.User.Identity.Name, "IDContenedor")

        _Contenedor.IDContenedor = _IDContenedor
        dsTasks = _Contenedor.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)
        If Not _Contenedor.Err Then
            dtTasks = dsTasks.Tables(0)
            If dtTasks.Rows.Count > 0 Then
                lblRegistros.Text = "Registros: " & dtTasks.Rows.Count.ToString
            End If
            olConjuntos.DataSource = dsTasks
            olConjuntos.DataBind()
        End If
        vr = Nothing
        If Not dsTasks Is Nothing Then
            dsTasks.Dispose()
            dsTasks = Nothing
        End If
        If Not dtTasks Is Nothing Then
            dtTasks.Dispose()
            dtTasks = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Maps a name saved in FormaActual to the method that rebuilds that form; the verification
    ''' form is reopened with bLimpiaControles False so typed values survive. RechazaConjunto is an
    ''' action, not a form: it releases the pallet, then moves to the pallet form. Menu clears the
    ''' user's variables and leaves the page; a name not listed activates nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim VariablesRF As New VariablesRF_Class

        Select Case NombreForma
            Case "frmSolicitaConjunto"
                Call ActivafrmSolicitaConjunto()
            Case "frmVerificacion"
                Call ActivafrmVerificacion(False)
            Case "frmVerDetalle"
                Call ActivafrmVerDetalle()
            Case "frmVerificaProducto"
                Call ActivafrmVerificaProducto()
            Case "frmSeleccionaEstadoCalidad"
                Call ActivafrmSeleccionaEstadoCalidad()
            Case "RechazaConjunto"
                Call RechazaConjunto(True)
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Case "frmConfirmaPreverificacion"
                Call ActivafrmConfirmaPreverificacion()
            Case "frmSolicitaContenedor"
                Call ActivafrmSolicitaContenedor()
            Case "Menu"
                Call _goBack()
        End Select
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Accepts the pre-verification data when the form check and the security code pass and
    ''' ConfirmaPreverificacion succeeds, then moves to the next pallet. Any failure shows the error
    ''' form with FormaActual still on the confirmation form, except where ConfirmaPreverificacion
    ''' pointed it at the pallet form.
    ''' </summary>
    Sub cmdAceptaCPV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDSeguridadCPV As TextBox = CType(PanelConfirmaPreverificacion.Content.FindControl("txtIDSeguridadCPV"), TextBox)
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaPreverificacion", _URLActual, ErrorMsg.Text) Then
            If ValidaClaveSeguridad(txtIDSeguridadCPV.Text) Then
                If ConfirmaPreverificacion() Then
                    'Termina proceso
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    Call ActivafrmSolicitaConjunto()
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Declines the pre-verification data by releasing the pallet with NO and returning to the
    ''' pallet form; a failed release shows the error form.
    ''' </summary>
    Sub cmdCancelaCPV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConfirmaPreverificacion", _URLActual, ErrorMsg.Text) Then
            If RechazaConjunto(False) Then
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If

    End Sub

    ''' <summary>
    ''' Submit of the verification form. A pre-verification needs ValidaDatos and
    ''' ValidaDatosNoModificables and is then registered. A verification has two passes: on the
    ''' first, data matching the pallet is registered at once, while a mismatch in a correctable
    ''' field switches FaseProceso to ConfirmaVerificacion and shows the form again; on that second
    ''' pass ValidaConfirmacionDatos must accept the entry before registration. Failures after
    ''' ValidaDatos set FormaActual to RechazaConjunto so accepting the error releases the pallet.
    ''' </summary>
    Sub cmdAceptaVerificacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim TipoProceso As String
        Dim FaseProceso As String


        '-
        TipoProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        FaseProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")
        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmVerificacion", _URLActual, ErrorMsg.Text) Then
            'Valida los datos
            If ValidaDatos() Then
                ' Pre-verification has no confirmation pass; a mismatch with the pallet's armado
                ' or internal lot ends it with the error form.
                If TipoProceso = "PreVerificacion" Then
                    'Hace Preverificacion
                    '-
                    'Valida que no se hayan modificado en la verificacion
                    '-Los datos como se leyeron del conjunto
                    If ValidaDatosNoModificables() Then
                        If RegistraPreVerificacion() Then
                            'Termina proceso
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                            Call ActivafrmSolicitaConjunto()
                        Else
                            'Si hubo error
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                            Me.ActiveForm = frmError
                        End If
                    Else
                        'Si no coinciden, muestra el error
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                        Me.ActiveForm = frmError
                    End If
                Else
                    'Hace Verificacion
                    '-
                    If FaseProceso = "SolicitaVerificacion" Then
                        'Primera solicitud de datos del pallet
                        'Valida que los datos indicados sean los mismos que los de la preverificacion
                        If ValidaDatosConjunto() Then
                            'Determina que datos ya no se validaran ni se solicitaran
                            'Y Valida que no se hayan modificado en la verificacion
                            '-Los datos como se leyeron del conjunto
                            If ValidaDatosNoModificables() Then
                                ' First pass matched the pallet fully, so registration happens
                                ' without asking again.
                                If RegistraVerificacion() Then
                                    'Termina proceso
                                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                                    Call ActivafrmSolicitaConjunto()
                                Else
                                    'Si hubo error
                                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                                    Me.ActiveForm = frmError
                                End If
                            Else
                                'Si no coinciden, muestra el error
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                                Me.ActiveForm = frmError
                            End If
                        Else
                            'Si no coinciden solicita confirmar datos
                            'Y Valida que no se hayan modificado en la verificacion
                            '-Los datos como se leyeron del conjunto
                            If ValidaDatosNoModificables() Then
                                ' Only the fields that differed stay flagged, so the reshown form
                                ' asks for those, cleared or prefilled from the pallet according
                                ' to MostrarDatosVerificacion but never with the first entry.
                                VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "ConfirmaVerificacion")
                                Call ActivafrmVerificacion(True)
                            Else
                                'Si no coinciden, muestra el error
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                                Me.ActiveForm = frmError
                            End If
                        End If
                    Else
                        'Segunda solicitud después de los datos del pallet
                        '-Valida que los datos indicados sean los mismos que los verificados al inicio

                        If ValidaConfirmacionDatos() Then
                            ' Registration uses DatosVerificacion as merged by
                            ' ValidaConfirmacionDatos from the second entry and the first-pass
                            ' values.
                            If RegistraVerificacion() Then
                                'Termina proceso
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                                Call ActivafrmSolicitaConjunto()
                            Else
                                'Si hubo error
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                                Me.ActiveForm = frmError
                            End If
                        Else

                            'No coinciden. Rechaza el conjunto para que se puede verificar despues
                            'Continua con la pantalla
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                            Me.ActiveForm = frmError
                        End If
                    End If
                End If
            Else
                'Si no coinciden, muestra el error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Abandons the pallet from the verification form: releases it with NO and returns to the
    ''' pallet form; a failed release shows the error form.
    ''' </summary>
    Sub cmdCancelaVerificacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmVerificacion", _URLActual, ErrorMsg.Text) Then
            If RechazaConjunto(False) Then
                'Termina proceso
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                'Si hubo error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Recreated in every Page_Load because page fields do not survive between requests; addCommand
    ''' adds it to the quality list.
    ''' </summary>
    Public cmdSelEstadoCalidad As ObjectListCommand
    ''' <summary>
    ''' Adds the Seleccionar command to olEstadosCalidad; that name is what olEstadosCalidad_command
    ''' tests.
    ''' </summary>
    Sub addCommand(ByVal sender As System.Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olEstados As ObjectList = CType(PanelSeleccionaEstadoCalidad.Content.FindControl("olEstadosCalidad"), ObjectList)
        '-
        olEstados.Commands.Add(Me.cmdSelEstadoCalidad)
    End Sub

    ''' <summary>
    ''' Handles a quality state chosen from the list; the state code is the second field of the
    ''' selected item. A pre-verification stores it and goes straight to the verification form. A
    ''' verification works in two passes: in SolicitaEstadoCalidad a choice equal to the pallet's
    ''' state moves on, a different one is stored and the list is shown again in
    ''' ConfirmaEstadoCalidad; there the new choice must equal the stored one or the error form
    ''' releases the pallet.
    ''' </summary>
    Sub olEstadosCalidad_command(ByVal sender As System.Object, ByVal e As ObjectListCommandEventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim oProceso As String
        Dim sActiveForm As String

        If e.CommandName = "Seleccionar" Then
            oProceso = VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
            '-
            DatosVerificacion.IDEstadoCalidad = e.ListItem.Item(1)
            If oProceso = "PreVerificacion" Then
                VariablesRF.Escribe(Me.User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                Call ActivafrmVerificacion(True)
            Else
                sActiveForm = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FaseProceso")
                If sActiveForm = "SolicitaEstadoCalidad" Then
                    'Primera solicitud del estado de calidad
                    Call ObtieneConfiguracion()
                    'Verifica que la configuracion este bien
                    If Conjunto.IDEstadoCalidad = DatosVerificacion.IDEstadoCalidad Then
                        'Si estan bien la configuracion, solo actualiza las variables y continua
                        DatosVerificacion.IDEstadoCalidad = e.ListItem.Item(1)
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                        VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                        Call ActivafrmVerificacion(True)
                    Else
                        'Si la configuracion no es la correcta vuelve a tirar la pantalla
                        DatosVerificacion.IDEstadoCalidad = e.ListItem.Item(1)
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                        VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "ConfirmaEstadoCalidad")
                        Call ActivafrmSeleccionaEstadoCalidad()
                    End If
                Else
                    '-Verifica que el estado de calidad valga lo mismo que el indicado
                    DatosVerificacion.IDEstadoCalidad = e.ListItem.Item(1)
                    ' The second choice is compared with the first one, not with the pallet, so a
                    ' state that differs from the record is accepted once it is chosen twice.
                    If VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDEstadoCalidad") = DatosVerificacion.IDEstadoCalidad Then
                        'Verifica que el dato ya confirmado sea el mismo.
                        'El estado de calidad va a continuar
                        VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                        Call ActivafrmVerificacion(True)
                    Else
                        'Rechaza el conjunto para que se puede verificar despues
                        'Continua con la pantalla
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "RechazaConjunto")
                        ErrorMsg.Text = "El estado de calidad indicado para el pallet y su confirmación no coinciden." & _
                            " Favor de volver a verificar el Pallet"
                        Me.ActiveForm = frmError
                    End If
                End If
            End If
        End If
        VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Abandons the pallet from the quality selection form: releases it with NO and returns to the
    ''' pallet form; a failed release shows the error form.
    ''' </summary>
    Sub cmdCancelarEstadoCalidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionaEstadoCalidad", _URLActual, ErrorMsg.Text) Then
            If RechazaConjunto(False) Then
                'Termina proceso
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                'Si hubo error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' After a valid product scan continues to the quality step when VerificaEstadoCalidad is SI,
    ''' else to the verification form, writing FaseProceso so later handlers know which pass they
    ''' are in.
    ''' </summary>
    Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmVerificaProducto", _URLActual, ErrorMsg.Text) Then
            If ValidaProducto() Then
                If Me.ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
                    'Tira primero la configuracion del estado de calidad
                    VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaEstadoCalidad")
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
                    Call ActivafrmSeleccionaEstadoCalidad()
                Else
                    'Solicita la verificación
                    VariablesRF.Escribe(Me.User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                    Call ActivafrmVerificacion(True)
                End If
            Else
                'Si no coinciden, muestra el error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Abandons the pallet from the product check form: releases it with NO and returns to the
    ''' pallet form; a failed release shows the error form.
    ''' </summary>
    Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmVerificaProducto", _URLActual, ErrorMsg.Text) Then
            If RechazaConjunto(False) Then
                'Termina proceso
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                'Si hubo error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Accepts a scanned pallet: reserves it through ValidaConjunto, turns the quantity flag on
    ''' and, for a verification of a pallet configured for pre-verification, creates a security code
    ''' and shows the pre-verification data; otherwise it continues through SolicitaParametros.
    ''' LogTiempos brackets the whole handling with a start row and an end time, whatever the
    ''' outcome.
    ''' </summary>
    Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _IDConjunto As TextBox = CType(PanelSolicitaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        ' The text is captured before ValidaConjunto may rewrite the box, so both log calls use
        ' the code as scanned.
        Dim sIDConjunto As String = _IDConjunto.Text
        Dim bInsert As Boolean = True
        LogTiempos(sIDConjunto, bInsert)
        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaConjunto", _URLActual, ErrorMsg.Text) Then
            If ValidaConjunto(True) Then
                DatosVerificacion.VerificaCantidad = "SI"
                '-
                If VariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso") = "Verificacion" Then
                    If Me.ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                        'Se necesita escribir la clave desde la terminal
                        Call GeneraClaveSeguridad()
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaPreverificacion")
                        Call ActivafrmConfirmaPreverificacion()
                    Else
                        SolicitaParametros(sender, e)
                    End If
                Else
                    ' Here SolicitaParametros runs without sender and e; they only pass through to
                    ' cmdAceptaVerificacion_Click, which does not read them.
                    SolicitaParametros()
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        bInsert = False
        LogTiempos(sIDConjunto, bInsert)
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Writes timing rows to LogTiempos: with _Insert True a new row with the server's current time
    ''' as start and no end, otherwise sets the end time on rows with this pallet code. Single
    ''' quotes in the code are doubled so they stay inside the SQL literal; e.g. AB'1 is sent as
    ''' AB''1.
    ''' </summary>
    Private Sub LogTiempos(ByRef _IDConjunto As String, ByRef _Insert As Boolean)
        Dim ob As New DBNew_Class
        Dim sSql As String
        If _Insert Then
            sSql = "INSERT INTO LogTiempos (IDConjunto,FechaHoraInicio,FechaHoraFin)"
            sSql += " VALUES('" & Replace(_IDConjunto, "'", "''") & "',getdate(),NULL)"
        Else
            sSql = "UPDATE LogTiempos "
            sSql += " SET FechaHoraFin=getdate()"
            sSql += " WHERE IDConjunto='" & Replace(_IDConjunto, "'", "''") & "'"
        End If
        ob.EjecutaQuery(sSql)
    End Sub
    ''' <summary>
    ''' Accepts the typed container and moves to the pallet form; an unknown or blank container
    ''' shows the error form with FormaActual still on the container form.
    ''' </summary>
    Sub cmdAceptaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaContenedor", _URLActual, ErrorMsg.Text) Then
            If _ValidaContenedor() Then
                'Solicita el conjunto
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Cancels the pallet once the security code typed in PanelCancelaPallet matches the stored one
    ''' and AplicaCancelaPallet succeeds, then returns to the pallet form; any failure shows the
    ''' error form.
    ''' </summary>
    Sub cmdAceptaCancelaPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDSeguridad As TextBox = CType(PanelCancelaPallet.Content.FindControl("txtIDSeguridad"), TextBox)
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmCancelaPallet", _URLActual, ErrorMsg.Text) Then
            If ValidaClaveSeguridad(txtIDSeguridad.Text) Then
                If AplicaCancelaPallet() Then
                    'Termina proceso
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    Call ActivafrmSolicitaConjunto()
                Else
                    'Si hubo error
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Leaves the cancel screen by releasing the pallet with NO and returning to the pallet form; a
    ''' failed release shows the error form.
    ''' </summary>
    Sub cmdCancelaCancelaPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmCancelaPallet", _URLActual, ErrorMsg.Text) Then
            If RechazaConjunto(False) Then
                'Termina proceso
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Call ActivafrmSolicitaConjunto()
            Else
                'Si hubo error
                Me.ActiveForm = frmError
            End If
        Else
            'No hay permisos para acceder al modulo
            Me.ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Shows the pallets linked to the current container; FormaActual is moved to the detail form
    ''' so a reload or error resume reopens it.
    ''' </summary>
    Sub cmdVerDetalle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        '-Para que no cambie la forma anterior
        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerDetalle")
        Call ActivafrmVerDetalle()
    End Sub

    ''' <summary>
    ''' Leaves the module from the pallet form, clearing all of the user's variables through
    ''' _goBack.
    ''' </summary>
    Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaConjunto", _URLActual, ErrorMsg.Text) Then
            Call _goBack()
        Else
            'No hay permisos para accesar al modulo
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Leaves the module from the container form, clearing all of the user's variables through
    ''' _goBack.
    ''' </summary>
    Sub cmdCancelaContenedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        '-
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolicitaContenedor", _URLActual, ErrorMsg.Text) Then
            Call _goBack()
        Else
            'No hay permisos para accesar al modulo
            Me.ActiveForm = frmError
        End If
    End Sub
    ''' <summary>
    ''' Resumes from the error form through _errorResume, which reopens or acts on the stored
    ''' FormaActual.
    ''' </summary>
    Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call _errorResume()
    End Sub
    ''' <summary>
    ''' Public wrapper that switches to a form by the same names _ActivaForma accepts.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        Call _ActivaForma(NombreForma)
    End Sub
    ''' <summary>
    ''' Returns to the pallet form, saving it as FormaActual first so a reload lands there too.
    ''' </summary>
    Public Sub cmdContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
        Call _ActivaForma("frmSolicitaConjunto")
    End Sub
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Manda al menu principal
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub
    ''' <summary>
    ''' Runs on each request: sets the titles and recreates the quality-list command. Only on the
    ''' first load does it check permissions, follow a URL stored for another page, claim the URL
    ''' for this page and reopen the saved FormaActual; when no form is saved yet it checks the
    ''' user's warehouse, records TipoProceso from the query string and starts at the container
    ''' form. The active form's style is applied at the end on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim sURL As String

        '-Coloca los titulos y los labels
        Call ColocaTitulosFormasgrales()
        Me.cmdSelEstadoCalidad = New ObjectListCommand("Seleccionar", "Seleccionar")
        If Not Page.IsPostBack Then
            If ValidaPermisos() Then
                'Cuando ya tiene acceso
                'Verifica si debe ser el URL o uno propio
                sURL = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
                If sURL <> Nothing Then
                    If sURL <> _URLActual Then
                        'Es otro URL, entoncses borra las variables del otro URL y transfiere
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If
                '-
                VariablesRF.Escribe(Me.User.Identity.Name, "URL", _URLActual)
                'Continua con la pantalla
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' An error reading FormaActual is treated as the first visit to the module.
                If Not VariablesRF.Err Then
                    'Continua con la pantalla
                    '-Traslada a la ultima forma
                    Call _ActivaForma(VariablesRF.Valor)
                Else
                    'Primera vez, tira pantalla inicial
                    If Not usuarioBodegaRF(Me.User.Identity.Name, Me.Session.Item("Rol"), lblError.Text) Then
                        'Si hubo error
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        ' Menu as FormaActual makes accepting this error leave the module through
                        ' _goBack.
                        Me.ActiveForm = frmError
                    Else
                        'Primera vez, tira pantalla inicial
                        'Proceso
                        VariablesRF.Escribe(Me.User.Identity.Name, "TipoProceso", Me.Page.Request.QueryString.Get("TipoProceso"))

                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolicitaContenedor")
                        Call ActivafrmSolicitaContenedor()
                    End If
                End If
            Else
                'No hay permisos para accesar la terminal
                Me.ActiveForm = frmNoAcceso
            End If
        End If
        VariablesRF = Nothing
        ' Applied after every handler has chosen the form, so the form shown gets the style
        ' whichever path activated it.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub
    ''' <summary>
    ''' When the page's saved view state can no longer be restored, the user is sent to the timeout
    ''' page instead of the default handling.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
