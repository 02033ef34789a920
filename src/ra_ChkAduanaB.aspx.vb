' Runs a handheld, multi-screen check of one pallet at a time, either as a pre-verification or as
' a normal verification, depending on the stored TipoProceso value. Each button handler first
' checks that its form is the expected one, then validates input, calls business classes to
' reserve, register, reject, locate or cancel the pallet, and activates the next form. Progress is
' kept in a per-user variable store (FormaActual, FaseProceso and the entered values), so
' Page_Load and the error form can resume the right step on a later request. Conjunto,
' ConfiguracionIngreso and DatosVerificacion are page fields that start empty on each request, so
' ObtieneConfiguracion rebuilds them, and their check flags are carried between postbacks in
' hidden labels.
Option Explicit On

Imports System.Web.UI.MobileControls

Partial Public Class ra_ChkAduanaB
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la elimine ni la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Estructura que mantiene los datos de verificación
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure EstructuraDatosVerificacion
        ''' <summary>
        ''' Holds the values gathered for the current pallet. Because it is a page field, it starts
        ''' empty on every postback, so ValidaDatos, ObtieneConfiguracion and reads from the
        ''' VariablesRF store refill it before the Registra methods pass it to VerificaIngreso.
        ''' TipoProceso holds the stored process name, which is compared elsewhere with
        ''' 'PreVerificacion' and 'Verificacion'.
        ''' </summary>
        Public TipoProceso As String    ' Preverificación o verificación normal
        Public IDConjunto As String
        Public IDBodega As Long
        Public IDCompania As Long
        Public IDTipoIngreso As Int32
        Public IDProducto As String
        Public IDDocumentoIngreso As String

        Public IDRol As Int32

        Public IDEstadoCalidad As String
        Public Cantidad As Double
        Public LoteInterno As String
        Public LoteProveedor As String
        Public LoteFabricante As String
        ''' <summary>
        ''' Kept as dd/MM/yyyy text, so the date comparisons in ValidaDatosConjunto and
        ''' ValidaConfirmacionDatos are plain string comparisons.
        ''' </summary>
        Public FechaCaducidad As String
        Public UnidadesPorCaja As Double
        Public CajasPorConjunto As Integer
        ''' <summary>
        ''' Is 'SI' while the operator still has to type the quantity. ValidaDatosConjunto changes
        ''' it to 'NO' once the typed quantity matches the pallet, and the value survives postbacks
        ''' through lblVerificaCantidad.
        ''' </summary>
        Public VerificaCantidad As String
    End Structure

    ''' <summary>
    ''' Compared with the URL value in the user's store. Page_Load redirects elsewhere when the two
    ''' differ, and _errorResume resumes a form of this page only when they match.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Aduana/ra_ChkAduanaB.aspx"

    ''' <summary>
    ''' Row count from the last CargaEstadosCalidad load. ActivafrmSeleccionaEstadoCalidad shows the
    ''' list only when this count is above zero.
    ''' </summary>
    Private nEstadosCalidad As Integer

    ' Estructura de los datos de verificación
    Dim DatosVerificacion As EstructuraDatosVerificacion
    ''' <summary>
    ''' Receipt configuration whose 'SI', 'NO' and 'OB' flags decide which fields are asked for and
    ''' compared. Validations switch a flag to 'NO' after a match, and the changed flags reach the
    ''' next postback through the labels in PanelConfiguracionIngreso.
    ''' </summary>
    Dim ConfiguracionIngreso As ConfiguracionIngreso_Class
    ''' <summary>
    ''' The pallet record as stored, loaded by ObtieneConfiguracion. Its values are the reference
    ''' for the comparisons and the fallback when the pre-verification record leaves a field empty.
    ''' </summary>
    Dim Conjunto As Conjunto_Class

    ' Comando que selecciona el estado de calidad
    Public cmdSelEstadoCalidad As ObjectListCommand

    ''' <summary>
    ''' Coloca los titulos de las formas
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ColocaTitulosFormasgrales()
        Dim lblTituloError As Label
        Dim lblTituloNoAcceso As Label
        Dim lTipoProceso As String
        Dim VariablesRF As New VariablesRF_Class

        ' Sets the titles of the error and no-access forms on every load, because those forms can
        ' be reached from any step.
        lblTituloError = DirectCast(PanelError.Content.FindControl("lblTituloError"), Label)
        lblTituloNoAcceso = DirectCast(PanelNoAcceso.Content.FindControl("lblTituloNoAcceso"), Label)

        ' A TipoProceso in the query string takes precedence over the stored one. This gives the
        ' first request, which carries it in the URL, the right title before Page_Load has stored
        ' it.
        If (Page.Request.QueryString.Get("TipoProceso") <> Nothing) Then
            lTipoProceso = Page.Request.QueryString.Get("TipoProceso")
        Else
            lTipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        End If

        If lTipoProceso = "PreVerificacion" Then
            lblTituloError.Text = "Preverificación de Pallet"
            lblTituloNoAcceso.Text = "Preverificación de Pallet"
        Else
            lblTituloError.Text = "Verificación de Pallet"
            lblTituloNoAcceso.Text = "Verificación de Pallet"
        End If

    End Sub

    ''' <summary>
    ''' Confirma la aceptación de la preverificación
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConfirmaPreverificacion() As Boolean
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim oConjuntoAduana As New ConjuntoAduana_Class
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim oUbica As New Ubica_Class
        Dim oConfirmaUbica As New ConfirmaUbica_Class

        Dim ConfirmaPrevia As Boolean

        ' Accepts a pre-verified pallet in one step. It merges the pre-verification record with
        ' the pallet record, registers the verification, then optionally assigns a location and
        ' confirms it. Returns True only when registration succeeds and either automatic location
        ' is off or both location and its confirmation succeed. Each reported failure leaves its
        ' text in lblErrorMsg.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ConfirmaPrevia = False

        ' The pallet key comes from the store, where ValidaConjunto wrote it after reserving the
        ' pallet. ObtieneConfiguracion needs it next to load Conjunto and the configuration.
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")

        ' Obtiene los parametros de configuración
        ObtieneConfiguracion()

        ' Each field prefers the pre-verification value and falls back to the pallet record when
        ' that value is empty (or zero for the armado numbers). For example, UnidadXCaja 0 in the
        ' pre-verification and 12 in the pallet yields 12.
        oConjuntoAduana.IDConjunto = DatosVerificacion.IDConjunto
        oConjuntoAduana.SeleccionaProceso()
        If oConjuntoAduana.Err = False Then
            DatosVerificacion.Cantidad = oConjuntoAduana.Cantidad
            If oConjuntoAduana.IDEstadoCalidad <> Nothing Then
                DatosVerificacion.IDEstadoCalidad = oConjuntoAduana.IDEstadoCalidad
            Else
                DatosVerificacion.IDEstadoCalidad = Conjunto.IDEstadoCalidad
            End If
            If oConjuntoAduana.LoteFabricante <> Nothing Then
                DatosVerificacion.LoteFabricante = oConjuntoAduana.LoteFabricante
            Else
                DatosVerificacion.LoteFabricante = Conjunto.LoteFabricante
            End If
            If oConjuntoAduana.LoteProveedor <> Nothing Then
                DatosVerificacion.LoteProveedor = oConjuntoAduana.LoteProveedor
            Else
                DatosVerificacion.LoteProveedor = Conjunto.LoteProveedor
            End If
            If oConjuntoAduana.LoteInterno <> Nothing Then
                DatosVerificacion.LoteInterno = oConjuntoAduana.LoteInterno
            Else
                DatosVerificacion.LoteInterno = Conjunto.LoteInterno
            End If
            If oConjuntoAduana.UnidadXCaja <> 0 Then
                DatosVerificacion.UnidadesPorCaja = oConjuntoAduana.UnidadXCaja
            Else
                DatosVerificacion.UnidadesPorCaja = Conjunto.UnidadXCaja
            End If
            If oConjuntoAduana.CajaXConjunto <> 0 Then
                DatosVerificacion.CajasPorConjunto = oConjuntoAduana.CajaXConjunto
            Else
                DatosVerificacion.CajasPorConjunto = Conjunto.CajaXConjunto
            End If
            If oConjuntoAduana.FechaCaducidad <> Nothing Then
                ' Formats the date as dd/MM/yyyy text, the same form used for dates everywhere
                ' else on this page.
                DatosVerificacion.FechaCaducidad = Format(oConjuntoAduana.FechaCaducidad, "dd/MM/yyyy")
            Else
                DatosVerificacion.FechaCaducidad = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
            End If

            ' IDRol is stored as text, so CType converts it here. The same role is then passed to
            ' VerificaIngreso, AsignaUbicacion and ConfirmaUbicacion.
            DatosVerificacion.IDRol = CType(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"), Int32)

            ' Registers with 'NO' as the fifth argument, as RegistraVerificacion does. The values
            ' come from the merged pre-verification data, not from anything typed on this screen.
            oVerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.Cantidad, _
                    DatosVerificacion.IDRol, "NO", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, DatosVerificacion.LoteFabricante, _
                    DatosVerificacion.LoteProveedor, DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, _
                    DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)

            If oVerificaIngreso.Err = False Then
                ' Location runs only after a successful registration, and confirmation only after
                ' a successful location. Each step is gated by its own configuration flag.
                If ConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                    ' Ubica el conjunto
                    oUbica.AsignaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol)
                    If oUbica.Err = False Then
                        ' Confirma la ubicación del conjunto
                        If ConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                            oConfirmaUbica.ConfirmaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol, 0)
                            If oConfirmaUbica.Err = False Then
                                ConfirmaPrevia = True
                            Else
                                lblErrorMsg.Text = oConfirmaUbica.ErrorStr
                                ' Setting FormaActual to frmSolicitaConjunto makes the error
                                ' form's Aceptar button return to pallet entry through
                                ' _errorResume.
                                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = oUbica.ErrorStr
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    End If
                Else
                    ConfirmaPrevia = True
                End If
            Else
                lblErrorMsg.Text = oVerificaIngreso.ErrorStr
            End If
        Else
            ' When no pre-verification record can be selected, nothing is registered and that
            ' lookup's error text is shown.
            lblErrorMsg.Text = oConjuntoAduana.ErrorStr
        End If

        VariablesRF = Nothing
        oConjuntoAduana = Nothing
        oVerificaIngreso = Nothing
        oUbica = Nothing
        oConfirmaUbica = Nothing

        Return ConfirmaPrevia

    End Function

    ''' <summary>
    ''' Valida los datos que confirma el operador contra los traidos de la base de datos
    ''' Normalmente se manda llamar cuando el operador no coincide en la cantidad con lo ingresado en la preverificación
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaConfirmacionDatos() As Boolean
        ' Second pass of a normal verification. ValidaDatos has already placed the values typed
        ' now in DatosVerificacion; this method compares them with the first-pass values that
        ' ValidaDatos saved in the store during the SolicitaVerificacion phase. Checks stop at the
        ' first mismatch, whose message is left in lblErrorMsg. A field that is not being checked
        ' takes the saved value instead, so DatosVerificacion ends up complete for
        ' RegistraVerificacion.
        Dim VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label
        Dim bValidaOK As Boolean

        Dim LoteProveedor As String
        Dim LoteFabricante As String
        Dim LoteInterno As String
        Dim FechaCaducidad As String
        Dim UnidadesPorCaja As Double
        Dim CajasPorConjunto As Integer
        Dim Cantidad As Double

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bValidaOK = True

        ' Obtiene los datos que puso el operador
        LoteProveedor = VariablesRF.ObtieneValor(User.Identity.Name, "LoteProveedor")
        LoteFabricante = VariablesRF.ObtieneValor(User.Identity.Name, "LoteFabricante")
        LoteInterno = VariablesRF.ObtieneValor(User.Identity.Name, "LoteInterno")
        FechaCaducidad = VariablesRF.ObtieneValor(User.Identity.Name, "FechaCaducidad")
        ' Saved numbers come back from the store as text and are converted with CType before being
        ' compared or copied.
        UnidadesPorCaja = CType(VariablesRF.ObtieneValor(User.Identity.Name, "UnidadesXCaja"), Double)
        CajasPorConjunto = CType(VariablesRF.ObtieneValor(User.Identity.Name, "CajasXconjunto"), Integer)
        Cantidad = CType(VariablesRF.ObtieneValor(User.Identity.Name, "Cantidad"), Double)

        ' Obtiene los parametros de configuración
        ObtieneConfiguracion()

        ' Valida la cantidad
        If DatosVerificacion.VerificaCantidad = "SI" Then
            ' Both quantities are rounded to nDECIMALES places before comparing, so differences
            ' finer than that precision do not count as a mismatch. Both are in pieces, because
            ' ValidaDatos has already multiplied a box count by UnidadXCaja.
            If Math.Round(DatosVerificacion.Cantidad, nDECIMALES) <> Math.Round(Cantidad, nDECIMALES) Then
                bValidaOK = False
                lblErrorMsg.Text = "La cantidad confirmada no coincide con la indicada inicialmente"
            End If
        Else    ' Se manda el valor de la cantidad
            ' When the quantity was already accepted in the first pass, the saved first-pass
            ' quantity is the one that gets registered.
            DatosVerificacion.Cantidad = Cantidad
        End If

        If bValidaOK = True Then
            ' Valida el LoteProveedor
            If ConfiguracionIngreso.VerificaLoteProveedor = "SI" Then
                ' 'SI' compares the second entry with the first entry saved in the store.
                If DatosVerificacion.LoteProveedor <> LoteProveedor Then
                    bValidaOK = False
                    lblErrorMsg.Text = "El lote proveedor confirmado no coincide con el indicado inicialmente"
                End If
            ElseIf ConfiguracionIngreso.VerificaLoteProveedor = "OB" Then
                ' 'OB' compares the entry with the pallet record rather than with the first entry.
                If DatosVerificacion.LoteProveedor <> Conjunto.LoteProveedor Then
                    bValidaOK = False
                    lblErrorMsg.Text = "El lote proveedor confirmado no coincide con el indicado en el recibo teórico"
                End If
            Else
                ' Any other flag, including the 'NO' that ValidaDatosConjunto sets when the first
                ' pass matched, takes the saved first-pass value.
                DatosVerificacion.LoteProveedor = LoteProveedor
            End If
        End If

        If bValidaOK = True Then
            ' Valida el Lote Fabricante
            If ConfiguracionIngreso.VerificaLoteFabricante = "SI" Then
                If DatosVerificacion.LoteFabricante <> LoteFabricante Then
                    bValidaOK = False
                    lblErrorMsg.Text = "El lote fabricante confirmado no coincide con el indicado inicialmente"
                End If
            ElseIf ConfiguracionIngreso.VerificaLoteFabricante = "OB" Then
                If DatosVerificacion.LoteFabricante <> Conjunto.LoteFabricante Then
                    bValidaOK = False
                    lblErrorMsg.Text = "El lote fabricante confirmado no coincide con el indicado en el recibo teórico"
                End If
            Else
                DatosVerificacion.LoteFabricante = LoteFabricante
            End If
        End If

        If bValidaOK = True Then
            ' Valida la Fecha de Caducidad
            If ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
                ' Dates are compared as plain strings, so the second entry must produce exactly
                ' the same text as the first.
                If DatosVerificacion.FechaCaducidad <> FechaCaducidad Then
                    bValidaOK = False
                    lblErrorMsg.Text = "La fecha de caducidad confirmada no coincide con la indicada inicialmente"
                End If
            Else
                DatosVerificacion.FechaCaducidad = FechaCaducidad
            End If
        End If

        ' Obtiene los valores del armado del conjunto
        DatosVerificacion.UnidadesPorCaja = UnidadesPorCaja
        ' The armado and the internal lot are taken from the saved first-pass values whatever the
        ' result. This overwrites what ValidaDatos copied from the screen in this request.
        DatosVerificacion.CajasPorConjunto = CajasPorConjunto
        DatosVerificacion.LoteInterno = LoteInterno

        Return bValidaOK
    End Function

    ''' <summary>
    ''' Valida los datos no modificables en la verificación del pallet
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaDatosNoModificables() As Boolean
        Dim lblErrorMsg As Label
        Dim bValidaOk As Boolean

        ' Compares the armado and the internal lot with the pallet record when their flags are
        ' 'SI'. A match switches the flag to 'NO' so the field is neither shown nor checked again;
        ' a mismatch returns False with a message. Both checks always run, so when both fail the
        ' internal-lot message is the one left. The flags are then written back to the labels,
        ' which is how the 'NO' values reach the next postback.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' Inicializa a bien las variables
        bValidaOk = True

        ' Valida el armado del conjunto
        If ConfiguracionIngreso.VerificaArmado = "SI" Then
            ' Only the exact 'SI' mode is compared here. 'UNIDADXCAJA' and 'CAJAXCONJUNTO' are
            ' checked for presence in ValidaDatos but are not compared with the pallet. Example:
            ' typing 12 units and 10 boxes against a pallet of 12 and 8 fails on the box count.
            If (DatosVerificacion.UnidadesPorCaja <> Conjunto.UnidadXCaja) Or (DatosVerificacion.CajasPorConjunto <> Conjunto.CajaXConjunto) Then
                bValidaOk = False
                lblErrorMsg.Text = "El armado no coincide el armado del pallet. Favor de verificar nuevamente los datos del Pallet"
            Else
                ConfiguracionIngreso.VerificaArmado = "NO"
            End If
        End If

        ' Valida el lote interno
        If ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
            If (DatosVerificacion.LoteInterno <> Conjunto.LoteInterno) Then
                bValidaOk = False
                lblErrorMsg.Text = "El lote interno no coincide el loteinterno del pallet. Favor de verificar nuevamente los datos del Pallet"
            Else
                ConfiguracionIngreso.VerificaLoteInterno = "NO"
            End If
        End If

        ' Carga los parametros en las etiquetas
        CargaParametrosEnEtiquetas(DatosVerificacion.VerificaCantidad)

        Return bValidaOk
    End Function

    ''' <summary>
    ''' Registra la preverificación
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RegistraPreVerificacion() As Boolean
        ' Records the pre-verification using the values typed on the verification screen and the
        ' quality state chosen earlier. The result is simply VerificaIngreso's outcome, with its
        ' message placed in lblErrorMsg on failure.
        Dim VariablesRF As New VariablesRF_Class
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim oUbica As New Ubica_Class
        Dim oConfirmaUbica As New ConfirmaUbica_Class
        Dim lblErrorMsg As Label

        Dim bRegistraOk As Boolean

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bRegistraOk = False

        ' The key, role and chosen quality state are read from the store because DatosVerificacion
        ' is rebuilt on each request. IDEstadoCalidad was written there by
        ' olEstadosCalidad_command.
        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        DatosVerificacion.IDRol = CType(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"), Int32)
        DatosVerificacion.IDEstadoCalidad = VariablesRF.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")

        ' Passing 'SI' as the fifth argument is the only difference from the call in
        ' RegistraVerificacion.
        oVerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.Cantidad, _
                DatosVerificacion.IDRol, "SI", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, DatosVerificacion.LoteFabricante, _
                DatosVerificacion.LoteProveedor, DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, _
                DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)

        If oVerificaIngreso.Err = False Then
            bRegistraOk = True
        Else
            lblErrorMsg.Text = oVerificaIngreso.ErrorStr
        End If

        VariablesRF = Nothing
        oVerificaIngreso = Nothing

        Return bRegistraOk
    End Function

    ''' <summary>
    ''' Registra la verificación del conjunto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RegistraVerificacion() As Boolean
        ' Records a normal verification, then optionally assigns a location and confirms it. The
        ' returned flag is set from VerificaIngreso alone, before the optional location steps run.
        Dim VariablesRF As New VariablesRF_Class
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim oUbica As New Ubica_Class
        Dim oConfirmaUbica As New ConfirmaUbica_Class
        Dim lblErrorMsg As Label

        Dim bRegistraOk As Boolean

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bRegistraOk = False

        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        DatosVerificacion.IDRol = CType(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"), Int32)

        DatosVerificacion.IDEstadoCalidad = VariablesRF.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")

        oVerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.Cantidad, _
                DatosVerificacion.IDRol, "NO", Conjunto.IDProducto, DatosVerificacion.IDEstadoCalidad, DatosVerificacion.LoteFabricante, _
                DatosVerificacion.LoteProveedor, DatosVerificacion.LoteInterno, DatosVerificacion.FechaCaducidad, _
                DatosVerificacion.CajasPorConjunto, DatosVerificacion.UnidadesPorCaja)

        If oVerificaIngreso.Err = False Then
            bRegistraOk = True

            If ConfiguracionIngreso.UbicacionAutomatica = "SI" Then
                ' Ubica el conjunto
                oUbica.AsignaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol)
                If oUbica.Err = False Then
                    ' Confirma la ubicación del conjunto
                    If ConfiguracionIngreso.ConfirmacionAutomatica = "SI" Then
                        ' Confirmation runs only when location succeeded and
                        ' ConfirmacionAutomatica is 'SI'. The last argument is 0, as in
                        ' ConfirmaPreverificacion.
                        oConfirmaUbica.ConfirmaUbicacion(DatosVerificacion.IDConjunto, User.Identity.Name, DatosVerificacion.IDRol, 0)
                    End If
                End If
            End If
        Else
            lblErrorMsg.Text = oVerificaIngreso.ErrorStr
        End If
        VariablesRF = Nothing
        oVerificaIngreso = Nothing

        Return bRegistraOk
    End Function

    ''' <summary>
    ''' Valida los datos del conjunto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Es una funcion BOOLANA</remarks>
    Private Function ValidaDatosConjunto() As Boolean
        ' First pass of a normal verification: compares what the operator typed with the pallet
        ' record. Unlike ValidaDatos, every check runs even after a failure, so each matching
        ' field has its flag switched to 'NO' while mismatched fields keep theirs. The flags are
        ' then written to the labels, so the confirmation screen shown next asks again only for
        ' the fields that did not match.
        Dim bValidaOK As Boolean

        ' The typed quantity, rounded to nDECIMALES places, must equal the pallet quantity
        ' exactly. Example in box mode: ValidaDatos turned 3 boxes of 12 into 36, so a pallet
        ' quantity of 36 matches and VerificaCantidad becomes 'NO'.
        bValidaOK = True

        ' Valida la cantidad
        If Math.Round(DatosVerificacion.Cantidad, nDECIMALES) <> Conjunto.Cantidad Then
            bValidaOK = False
        Else
            DatosVerificacion.VerificaCantidad = "NO"   ' El sistema ya valido la cantidad
        End If
        ' Valida el LoteProveedor
        If (ConfiguracionIngreso.VerificaLoteProveedor = "SI") Or _
                (ConfiguracionIngreso.VerificaLoteProveedor = "OB") Then
            ' 'SI' and 'OB' are both compared with the pallet here. The difference between them
            ' matters only later, in ValidaConfirmacionDatos.
            If DatosVerificacion.LoteProveedor <> Conjunto.LoteProveedor Then
                bValidaOK = False
            Else
                ConfiguracionIngreso.VerificaLoteProveedor = "NO"   ' Ya no vuelve a validar este lote
            End If
        End If

        ' Valida el Lote Fabricante
        If (ConfiguracionIngreso.VerificaLoteFabricante = "SI") Or _
                (ConfiguracionIngreso.VerificaLoteFabricante = "OB") Then
            If DatosVerificacion.LoteFabricante <> Conjunto.LoteFabricante Then
                bValidaOK = False
            Else
                ConfiguracionIngreso.VerificaLoteFabricante = "NO" ' Ya no vuelve a validar este lote
            End If
        End If

        ' Valida la Fecha de Caducidad
        If ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
            ' The pallet date is formatted as dd/MM/yyyy before the string comparison. Only 'SI'
            ' is checked here, so an 'OB' date is not compared on this pass.
            If DatosVerificacion.FechaCaducidad <> Format(Conjunto.FechaCaducidad, "dd/MM/yyyy") Then
                bValidaOK = False
            Else
                ConfiguracionIngreso.VerificaFechaCaducidad = "NO" ' Se indica que ya no vuelve a consultar este parametro
            End If
        End If

        ' Carga los parametros en las etiquetas
        CargaParametrosEnEtiquetas(DatosVerificacion.VerificaCantidad)

        Return bValidaOK
    End Function

    ''' <summary>
    ''' Limpia las variables de preverificación de pallets
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LimpiaVariablesDeConjunto()
        ' Removes the stored per-pallet values so the next pallet does not inherit them.
        ' IDConjunto, TipoProceso, FormaActual, URL and IDSeguridad are not among the removed
        ' keys, so they remain until overwritten.
        Dim VariablesRF As New VariablesRF_Class

        ' Elimina como si fueran llaves para hacer mas rápido el proceso
        VariablesRF.Elimina(User.Identity.Name, "FaseProceso")
        VariablesRF.Elimina(User.Identity.Name, "IDEstadoCalidad")
        VariablesRF.Elimina(User.Identity.Name, "Cantidad")
        VariablesRF.Elimina(User.Identity.Name, "LoteInterno")
        VariablesRF.Elimina(User.Identity.Name, "LoteProveedor")
        VariablesRF.Elimina(User.Identity.Name, "LoteFabricante")
        VariablesRF.Elimina(User.Identity.Name, "FechaCaducidad")
        VariablesRF.Elimina(User.Identity.Name, "UnidadesXCaja")
        VariablesRF.Elimina(User.Identity.Name, "CajasXConjunto")
    End Sub

    ''' <summary>
    ''' Carga los parametros de configuración en pantalla
    ''' </summary>
    ''' <param name="sVerificaCantidad">Indica si el sistema verifica la cantidad</param>
    ''' <remarks></remarks>
    Private Sub CargaParametrosEnEtiquetas(ByVal sVerificaCantidad As String)
        Dim lblConfiguracionIngreso As Label
        Dim lblMostarDatosVerificacion As Label
        Dim lblVerificaProducto As Label
        Dim lblVerificaEstadoCalidad As Label
        Dim lblVerificaCantidad As Label
        Dim lblVerificaLoteInterno As Label
        Dim lblVerificaLoteProveedor As Label
        Dim lblVerificaLoteFabricante As Label
        Dim lblVerificaArmado As Label
        Dim lblVerificaFechaCaducidad As Label
        Dim lblDiasCaducidad As Label
        Dim lblUbicacionAutomatica As Label
        Dim lblConfirmacionAutomatica As Label
        Dim lblVerificacionConCajas As Label
        Dim lblVerificaFechaFabricacion As Label

        ' Copies the configuration flags and the quantity flag into labels in
        ' PanelConfiguracionIngreso. Label text is kept across postbacks, so these labels act as
        ' the page's memory of the configuration, and CargaParametrosDeEtiquetas reads them back.
        ' Writing 'SI' to lblConfiguracionIngreso tells ObtieneConfiguracion to use the labels
        ' instead of querying the configuration again.
        lblConfiguracionIngreso = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        lblMostarDatosVerificacion = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblMostarDatosVerificacion"), Label)
        lblVerificaProducto = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaProducto"), Label)
        lblVerificaEstadoCalidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaEstadoCalidad"), Label)
        lblVerificaCantidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaCantidad"), Label)
        lblVerificaLoteInterno = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteInterno"), Label)
        lblVerificaLoteProveedor = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteProveedor"), Label)
        lblVerificaLoteFabricante = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteFabricante"), Label)
        lblVerificaArmado = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaArmado"), Label)
        lblVerificaFechaCaducidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaCaducidad"), Label)
        lblDiasCaducidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblDiasCaducidad"), Label)
        lblUbicacionAutomatica = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblUbicacionAutomatica"), Label)
        lblConfirmacionAutomatica = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfirmacionAutomatica"), Label)
        lblVerificacionConCajas = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificacionConCajas"), Label)
        lblVerificaFechaFabricacion = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaFabricacion"), Label)

        ' Habilita el programa
        lblConfiguracionIngreso.Text = "SI"

        ' Imprime los parametros en el ambiente visual
        lblMostarDatosVerificacion.Text = ConfiguracionIngreso.MostrarDatosVerificacion
        lblVerificaProducto.Text = ConfiguracionIngreso.VerificaProducto
        lblVerificaEstadoCalidad.Text = ConfiguracionIngreso.VerificaEstadoCalidad
        ' The quantity flag is passed in rather than read from ConfiguracionIngreso because it
        ' belongs to DatosVerificacion. ObtieneConfiguracion passes 'SI' for a newly loaded
        ' pallet.
        lblVerificaCantidad.Text = sVerificaCantidad
        lblVerificaLoteInterno.Text = ConfiguracionIngreso.VerificaLoteInterno
        lblVerificaLoteProveedor.Text = ConfiguracionIngreso.VerificaLoteProveedor
        lblVerificaLoteFabricante.Text = ConfiguracionIngreso.VerificaLoteFabricante
        lblVerificaArmado.Text = ConfiguracionIngreso.VerificaArmado
        lblVerificaFechaCaducidad.Text = ConfiguracionIngreso.VerificaFechaCaducidad
        ' DiasCaducidad is numeric and becomes text here. CargaParametrosDeEtiquetas converts it
        ' back with CType, so this label must keep a valid integer.
        lblDiasCaducidad.Text = ConfiguracionIngreso.DiasCaducidad
        lblUbicacionAutomatica.Text = ConfiguracionIngreso.UbicacionAutomatica
        lblConfirmacionAutomatica.Text = ConfiguracionIngreso.ConfirmacionAutomatica
        lblVerificacionConCajas.Text = ConfiguracionIngreso.VerificacionConCajas
        lblVerificaFechaFabricacion.Text = ConfiguracionIngreso.VerificaFechaFabricacion

    End Sub

    ''' <summary>
    ''' Carga los parametros de las etiquetas en la configuración del ingreso
    ''' </summary>
    ''' <param name="sVerificaCantidad"></param>
    ''' <remarks></remarks>
    Private Sub CargaParametrosDeEtiquetas(ByRef sVerificaCantidad As String)
        Dim lblConfiguracionIngreso As Label
        Dim lblMostarDatosVerificacion As Label
        Dim lblVerificaProducto As Label
        Dim lblVerificaEstadoCalidad As Label
        Dim lblVerificaCantidad As Label
        Dim lblVerificaLoteInterno As Label
        Dim lblVerificaLoteProveedor As Label
        Dim lblVerificaLoteFabricante As Label
        Dim lblVerificaArmado As Label
        Dim lblVerificaFechaCaducidad As Label
        Dim lblDiasCaducidad As Label
        Dim lblUbicacionAutomatica As Label
        Dim lblConfirmacionAutomatica As Label
        Dim lblVerificacionConCajas As Label
        Dim lblVerificaFechaFabricacion As Label

        ' The exact reverse of CargaParametrosEnEtiquetas: rebuilds ConfiguracionIngreso on a
        ' postback from the label text. The quantity flag goes into the ByRef parameter, which
        ' ObtieneConfiguracion supplies as DatosVerificacion.VerificaCantidad, so the caller's
        ' field is updated directly.
        lblConfiguracionIngreso = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        lblMostarDatosVerificacion = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblMostarDatosVerificacion"), Label)
        lblVerificaProducto = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaProducto"), Label)
        lblVerificaEstadoCalidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaEstadoCalidad"), Label)
        lblVerificaCantidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaCantidad"), Label)
        lblVerificaLoteInterno = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteInterno"), Label)
        lblVerificaLoteProveedor = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteProveedor"), Label)
        lblVerificaLoteFabricante = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaLoteFabricante"), Label)
        lblVerificaArmado = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaArmado"), Label)
        lblVerificaFechaCaducidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaCaducidad"), Label)
        lblDiasCaducidad = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblDiasCaducidad"), Label)
        lblUbicacionAutomatica = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblUbicacionAutomatica"), Label)
        lblConfirmacionAutomatica = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfirmacionAutomatica"), Label)
        lblVerificacionConCajas = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificacionConCajas"), Label)
        lblVerificaFechaFabricacion = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblVerificaFechaFabricacion"), Label)

        ' Obtiene los valores
        ConfiguracionIngreso.MostrarDatosVerificacion = lblMostarDatosVerificacion.Text
        ConfiguracionIngreso.VerificaProducto = lblVerificaProducto.Text
        ConfiguracionIngreso.VerificaEstadoCalidad = lblVerificaEstadoCalidad.Text
        sVerificaCantidad = lblVerificaCantidad.Text
        ConfiguracionIngreso.VerificaLoteInterno = lblVerificaLoteInterno.Text
        ConfiguracionIngreso.VerificaLoteProveedor = lblVerificaLoteProveedor.Text
        ConfiguracionIngreso.VerificaLoteFabricante = lblVerificaLoteFabricante.Text
        ConfiguracionIngreso.VerificaArmado = lblVerificaArmado.Text
        ConfiguracionIngreso.VerificaFechaCaducidad = lblVerificaFechaCaducidad.Text
        ' CType throws if the label text is not an integer. The only writer of this label is
        ' CargaParametrosEnEtiquetas, which fills it from the numeric DiasCaducidad property.
        ConfiguracionIngreso.DiasCaducidad = CType(lblDiasCaducidad.Text, Int32)
        ConfiguracionIngreso.UbicacionAutomatica = lblUbicacionAutomatica.Text
        ConfiguracionIngreso.ConfirmacionAutomatica = lblConfirmacionAutomatica.Text
        ConfiguracionIngreso.VerificacionConCajas = lblVerificacionConCajas.Text
        ConfiguracionIngreso.VerificaFechaFabricacion = lblVerificaFechaFabricacion.Text
    End Sub

    ''' <summary>
    ''' Valida la configuración del IDProducto
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaProducto() As Boolean
        Dim lblErrorMsg As Label
        Dim txtIDProducto As TextBox
        Dim VariablesRF As New VariablesRF_Class
        Dim bValidaOk As Boolean

        ' Loads the configuration and writes the pallet's company and product to the store. It
        ' then passes the trimmed typed code to ValidaProductoRF, whose Boolean result is
        ' returned.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtIDProducto = DirectCast(PanelValidacionProducto.Content.FindControl("txtIDProducto"), TextBox)
        bValidaOk = False

        Call ObtieneConfiguracion()
        VariablesRF.Escribe(User.Identity.Name, "IDCompania", Conjunto.IDCompania.ToString)
        VariablesRF.Escribe(User.Identity.Name, "IDProducto", Conjunto.IDProducto)

        ' Valida que se tenga configurado el producto
        If ValidaProductoRF(User.Identity.Name, Trim(txtIDProducto.Text), lblErrorMsg.Text) = True Then
            bValidaOk = True
        End If

        Return bValidaOk
    End Function

    ''' <summary>
    ''' Carga los estados de calidad
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CargaEstadosCalidad()
        Dim olEstadosCalidad As ObjectList
        Dim lblErrorMsg As Label

        Dim drEstadosCalidad As DataSet
        Dim EstadosCalidad As EntidadABCStr_Class

        ' Binds the quality states, ordered by IDEstadoCalidad, to the object list and records the
        ' row count in nEstadosCalidad. The count is reset to zero first, so a failed query or an
        ' empty table leaves it at zero, and ActivafrmSeleccionaEstadoCalidad then goes to the
        ' error form instead of showing an empty list.
        olEstadosCalidad = DirectCast(PanelSeleccionaEstadoCalidad.Content.FindControl("olEstadosCalidad"), ObjectList)

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        EstadosCalidad = New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)

        nEstadosCalidad = 0

        EstadosCalidad.CampoOrdena = "IDEstadoCalidad"

        drEstadosCalidad = EstadosCalidad.Selecciona(EntidadABCStr_Class.TipoConsulta.SeleccionRF)

        If EstadosCalidad.Err = False Then
            ' The count comes from the first table's Rows.Count. Zero rows leaves a message and
            ' binds nothing.
            nEstadosCalidad = drEstadosCalidad.Tables(0).Rows.Count
            If nEstadosCalidad > 0 Then
                olEstadosCalidad.DataSource = drEstadosCalidad
                olEstadosCalidad.DataBind()
            Else
                lblErrorMsg.Text = "No existen estados de calidad"
            End If
        Else
            lblErrorMsg.Text = EstadosCalidad.ErrorStr
        End If

        EstadosCalidad = Nothing
        ' The Is Nothing test guards Dispose for the case where Selecciona returned no dataset.
        If drEstadosCalidad Is Nothing = False Then
            drEstadosCalidad.Dispose()
            drEstadosCalidad = Nothing
        End If
    End Sub

    Private Function AplicaCancelaPallet() As Boolean
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim bRegistraOk As Boolean
        Dim VerificaCantidad As String

        ' Applies the pallet cancellation by calling VerificaIngreso with quantity 0, 'NO' as the
        ' fifth argument, and empty lots, dates and armado. The call is made only when
        ' ObtieneConfiguracion succeeds, and the final result is read from oVerificaIngreso.Err.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bRegistraOk = False

        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        DatosVerificacion.IDRol = CType(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"), Int32)

        ' La variable permite saber si se verifica la cantidad del porducto
        VerificaCantidad = "NO"

        If ObtieneConfiguracion() = True Then
            ' Confirma si la preverificación esta correcta
            oVerificaIngreso.VerificaIngreso(DatosVerificacion.IDConjunto, User.Identity.Name, 0, DatosVerificacion.IDRol, _
                                                VerificaCantidad, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                                Nothing, 0, 0)
            If oVerificaIngreso.Err = False Then
                bRegistraOk = True

            Else
                lblErrorMsg.Text = oVerificaIngreso.ErrorStr
            End If
        End If

        If oVerificaIngreso.Err = False Then    ' Entenderse como que el proceso aplico correctamente
            bRegistraOk = True

        Else
            lblErrorMsg.Text = oVerificaIngreso.ErrorStr
        End If

        VariablesRF = Nothing
        oVerificaIngreso = Nothing

        Return bRegistraOk
    End Function

    Private Function ValidaClaveSeguridad(ByVal sClaveSeguridad As String) As Boolean
        Dim VariablesRF As VariablesRF_Class
        Dim lblErrorMsg As Label
        Dim bValidaOK As Boolean

        Dim sClaveRF As String

        VariablesRF = New VariablesRF_Class
        ' Compares the trimmed typed key with IDSeguridad, the key that GeneraClaveSeguridad
        ' stored and the confirmation forms displayed. Blank input and a wrong key each leave
        ' their own message and return False.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        bValidaOK = False

        sClaveRF = VariablesRF.ObtieneValor(User.Identity.Name, "IDSeguridad")

        ' In VB, a String compared with Nothing is treated as the empty string, so this test
        ' catches both an empty box and a missing value.
        If Trim(sClaveSeguridad) <> Nothing Then
            If Trim(sClaveSeguridad) = sClaveRF Then
                bValidaOK = True
            Else
                lblErrorMsg.Text = "La clave digitada no corresponde a la indicada. Intente nuevamente"
            End If
        Else
            lblErrorMsg.Text = "Debe digitar la clave de seguridad indicada"
        End If

        Return bValidaOK
    End Function

    Private Function RechazaConjunto(ByVal obtienePreverifica As Boolean) As Boolean
        Dim lblErrorMsg As Label
        Dim lTipoProceso As String
        Dim VariablesRF As New VariablesRF_Class
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim bRegistraOk As Boolean
        Dim VerificaCantidad As String

        ' Calls RechazaConjuntoParaVerifica for the current pallet. The quantity flag is derived
        ' as in ValidaConjunto: 'SI' only when called with True during a pre-verification,
        ' otherwise 'NO'. The cancel buttons pass False; the error-recovery paths in
        ' ActivafrmConfirmaPreverificacion, ActivafrmVerificacion and _ActivaForma pass True. On
        ' failure the message goes to lblErrorMsg.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bRegistraOk = False

        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")

        ' La variable permite saber si se verifica la cantidad del porducto
        If obtienePreverifica = False Then
            ' With False the stored TipoProceso is not consulted at all.
            VerificaCantidad = "NO"
        Else
            lTipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
            If lTipoProceso = "PreVerificacion" Then
                VerificaCantidad = "SI"
            Else
                VerificaCantidad = "NO"
            End If
        End If

        ' Confirma si la preverificación esta correcta
        oVerificaIngreso.RechazaConjuntoParaVerifica(DatosVerificacion.IDConjunto, User.Identity.Name, VerificaCantidad)
        If oVerificaIngreso.Err = False Then
            bRegistraOk = True
        Else
            lblErrorMsg.Text = oVerificaIngreso.ErrorStr
        End If

        VariablesRF = Nothing
        oVerificaIngreso = Nothing

        Return bRegistraOk
    End Function

    ''' <summary>
    ''' Valida los datos de la forma de verificación
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaDatos()

        Dim lblErrorMsg As Label
        Dim bValidaOK As Boolean
        Dim txtCantidad As TextBox
        Dim txtLoteFabricante As TextBox
        Dim txtLoteProveedor As TextBox
        Dim txtLoteInterno As TextBox
        Dim txtUnidadesPorCaja As TextBox
        Dim txtCajasPorConjunto As TextBox
        Dim txtFechaCaducidad As TextBox

        Dim VariablesRF As VariablesRF_Class
        Dim FaseProceso As String

        ' Checks the verification screen field by field in this order: quantity, manufacturer lot,
        ' supplier lot, internal lot, armado, expiry date. It stops at the first error and leaves
        ' its message in lblErrorMsg. Each accepted value is copied into DatosVerificacion. Values
        ' are saved to the store only in the SolicitaVerificacion phase, so the first-pass entries
        ' stay untouched for ValidaConfirmacionDatos during the confirmation pass.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        txtCantidad = DirectCast(PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        txtLoteFabricante = DirectCast(PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        txtLoteProveedor = DirectCast(PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        txtLoteInterno = DirectCast(PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        txtUnidadesPorCaja = DirectCast(PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        txtCajasPorConjunto = DirectCast(PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        txtFechaCaducidad = DirectCast(PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)

        VariablesRF = New VariablesRF_Class

        ' FaseProceso decides whether accepted values are also saved to the store as the
        ' first-pass reference.
        FaseProceso = VariablesRF.ObtieneValor(User.Identity.Name, "FaseProceso")

        bValidaOK = True

        ' Valida la fecha de caducidad en formato rápido
        If txtFechaCaducidad.Text.Trim <> Nothing Then
            ' ObtieneCaducidad rewrites a non-blank date before any check runs; a blank box is
            ' left as it is.
            txtFechaCaducidad.Text = ObtieneCaducidad(txtFechaCaducidad.Text.Trim, Nothing)
        End If

        ' When the configuration cannot be loaded, no field is checked and the initial True is
        ' returned, with ObtieneConfiguracion's message in lblErrorMsg.
        If ObtieneConfiguracion() = True Then

            ' Valida la cantidad
            If DatosVerificacion.VerificaCantidad = "SI" Then
                If Trim(txtCantidad.Text) <> Nothing Then
                    If IsNumeric(Trim(txtCantidad.Text)) = True Then
                        ' A comma is rejected even if IsNumeric accepts it, so only digits and a
                        ' dot reach the conversions below. A value of zero or less is rejected
                        ' next.
                        If Trim(txtCantidad.Text).IndexOf(",") <> -1 Then
                            lblErrorMsg.Text = "La cantidad debe ser un valor numerico. Solo se permiten numeros y punto"
                            bValidaOK = False
                        ElseIf CType(Trim(txtCantidad.Text), Double) <= 0 Then
                            lblErrorMsg.Text = "La cantidad debe ser un valor mayor o igual a cero"
                            bValidaOK = False
                            ' Se cambia a validación cuando se trabaja con cajas
                        ElseIf ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                            ' In box mode the value must be a whole number of boxes. The
                            ' upper-bound test compares this box count with Conjunto.Cantidad. The
                            ' count is then multiplied by UnidadXCaja, so 3 boxes of 12 units
                            ' become 36 pieces, and 36 is what is stored.
                            If Trim(txtCantidad.Text).IndexOf(".") <> -1 Then
                                lblErrorMsg.Text = "La cantidad debe ser un valor entero."
                                bValidaOK = False
                            ElseIf CType(Trim(txtCantidad.Text), Double) <= Conjunto.Cantidad Then
                                ' Manda el valor de la cantidad de piezas
                                DatosVerificacion.Cantidad = CType(Trim(txtCantidad.Text), Double)
                                DatosVerificacion.Cantidad = (DatosVerificacion.Cantidad * Conjunto.UnidadXCaja)
                                If FaseProceso = "SolicitaVerificacion" Then
                                    VariablesRF.Escribe(User.Identity.Name, "Cantidad", CType(DatosVerificacion.Cantidad, String))
                                End If
                            Else
                                lblErrorMsg.Text = "La cantidad no debe ser mayor a la del conjunto."
                                bValidaOK = False
                            End If
                        Else
                            ' In piece mode the quantity may have decimals and must not exceed the
                            ' pallet quantity. With a pallet of 100, 80 is accepted and 120 is
                            ' rejected.
                            If CType(Trim(txtCantidad.Text), Double) <= Conjunto.Cantidad Then
                                ' Manda el valor de la cantidad de piezas
                                DatosVerificacion.Cantidad = CType(Trim(txtCantidad.Text), Double)
                                If FaseProceso = "SolicitaVerificacion" Then
                                    VariablesRF.Escribe(User.Identity.Name, "Cantidad", Trim(txtCantidad.Text))
                                End If
                            Else
                                lblErrorMsg.Text = "La cantidad no debe ser mayor a la del conjunto."
                                bValidaOK = False
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = "La cantidad debe ser un valor numerico"
                        bValidaOK = False
                    End If
                Else
                    lblErrorMsg.Text = "Debe indicar la cantidad del pallet"
                    bValidaOK = False
                End If
            End If

            ' Each following block runs only while bValidaOK is still True, so at most one message
            ' is produced.
            If bValidaOK = True Then
                ' Valida el Lote Fabricante
                If (ConfiguracionIngreso.VerificaLoteFabricante = "SI") Or _
                        (ConfiguracionIngreso.VerificaLoteFabricante = "OB") Then

                    ' 'SI' and 'OB' both require a non-blank lot here. Whether the lot matches is
                    ' decided later by ValidaDatosConjunto or ValidaConfirmacionDatos.
                    If Trim(txtLoteFabricante.Text) = Nothing Then
                        lblErrorMsg.Text = "Debe indicar el lote fabricante"
                        bValidaOK = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(User.Identity.Name, "LoteFabricante", Trim(txtLoteFabricante.Text))
                        End If
                        DatosVerificacion.LoteFabricante = Trim(txtLoteFabricante.Text)
                    End If
                End If
            End If

            If bValidaOK = True Then
                ' Valida el LoteProveedor
                If (ConfiguracionIngreso.VerificaLoteProveedor = "SI") Or _
                        (ConfiguracionIngreso.VerificaLoteProveedor = "OB") Then
                    If Trim(txtLoteProveedor.Text) = Nothing Then
                        lblErrorMsg.Text = "Debe indicar el lote Proveedor"
                        bValidaOK = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(User.Identity.Name, "LoteProveedor", Trim(txtLoteProveedor.Text))
                        End If
                        DatosVerificacion.LoteProveedor = Trim(txtLoteProveedor.Text)
                    End If
                End If
            End If

            If bValidaOK = True Then
                ' Valida el Lote interno
                If ConfiguracionIngreso.VerificaLoteInterno = "SI" Then
                    If Trim(txtLoteInterno.Text) = Nothing Then
                        lblErrorMsg.Text = "Debe indicar el lote interno"
                        bValidaOK = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(User.Identity.Name, "LoteInterno", Trim(txtLoteInterno.Text))
                        End If
                        DatosVerificacion.LoteInterno = Trim(txtLoteInterno.Text)
                    End If
                End If
            End If

            If bValidaOK = True Then
                ' Valida el armado del conjunto
                If (ConfiguracionIngreso.VerificaArmado = "SI") Or _
                        (ConfiguracionIngreso.VerificaArmado = "UNIDADXCAJA") Or _
                        (ConfiguracionIngreso.VerificaArmado = "CAJAXCONJUNTO") Then
                    ' Si alguno de los dos valores viene vacio, entonces solicita que indique los dos Parametros
                    If (Trim(txtUnidadesPorCaja.Text) = Nothing) Or (Trim(txtCajasPorConjunto.Text) = Nothing) Then
                        ' Both armado values are required in all three modes. On a fresh screen in
                        ' the partial modes, MuestraDatosVerificacion fills the hidden box with
                        ' the pallet value, so this test passes when the operator types only the
                        ' visible one. Commas are rejected as they are for the quantity.
                        lblErrorMsg.Text = "Debe indicar el armado del conjunto (Unidades por caja y cajas por pallet)"
                        bValidaOK = False
                    ElseIf (IsNumeric(Trim(txtUnidadesPorCaja.Text)) = False) Or (IsNumeric(Trim(txtCajasPorConjunto.Text)) = False) Then
                        lblErrorMsg.Text = "Los valores del armado deben ser valores númericos (Unidades por caja y cajas por pallet)"
                        bValidaOK = False
                    ElseIf (Trim(txtUnidadesPorCaja.Text).IndexOf(",") <> -1) Or (Trim(txtCajasPorConjunto.Text).IndexOf(",") <> -1) Then
                        lblErrorMsg.Text = "Los valores del armado debe ser un valor numerico. Solo se permiten numeros y punto"
                        bValidaOK = False
                    Else
                        If FaseProceso = "SolicitaVerificacion" Then
                            VariablesRF.Escribe(User.Identity.Name, "UnidadesXCaja", Trim(txtUnidadesPorCaja.Text))
                            VariablesRF.Escribe(User.Identity.Name, "CajasXConjunto", Trim(txtCajasPorConjunto.Text))
                        End If
                        DatosVerificacion.UnidadesPorCaja = CType(Trim(txtUnidadesPorCaja.Text), Double)
                        DatosVerificacion.CajasPorConjunto = CType(Trim(txtCajasPorConjunto.Text), Int32)
                    End If
                End If
            End If

            If bValidaOK = True Then
                ' Valida la Fecha de Caducidad
                If (ConfiguracionIngreso.VerificaFechaCaducidad = "SI") Or _
                        (ConfiguracionIngreso.VerificaFechaCaducidad = "OB") Then
                    ' 'SI' and 'OB' both require a date that IsDate accepts. ValidaFecha then
                    ' checks the format, and ValidaDiasCaducidad checks the date against
                    ' DiasCaducidad.
                    If IsDate(txtFechaCaducidad.Text) = False Then

                        lblErrorMsg.Text = "Debe indicar una fecha de caducidad valida"
                        bValidaOK = False
                    Else
                        If ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then
                            ' The placeholder is the text MuestraDatosVerificacion puts in the
                            ' box. While it is still there, the pallet's own date is used and
                            ' checked against DiasCaducidad instead of a typed one.
                            If txtFechaCaducidad.Text = "dd/mm/aaaa" Then
                                ' Coloca la fecha de caducidad del conjunto
                                DatosVerificacion.FechaCaducidad = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
                                If Not ValidaDiasCaducidad(DatosVerificacion.FechaCaducidad, ConfiguracionIngreso.DiasCaducidad, lblErrorMsg.Text) Then
                                    bValidaOK = False
                                Else
                                    If FaseProceso = "SolicitaVerificacion" Then
                                        VariablesRF.Escribe(User.Identity.Name, "FechaCaducidad", DatosVerificacion.FechaCaducidad)
                                    End If
                                End If

                            Else
                                If ValidaFecha(txtFechaCaducidad.Text) = False Then
                                    lblErrorMsg.Text = "El formato o la fecha de caducidad es incorrecto"
                                    bValidaOK = False
                                Else
                                    ' Se valida los días de caducidad
                                    If Not ValidaDiasCaducidad(Trim(txtFechaCaducidad.Text), ConfiguracionIngreso.DiasCaducidad, lblErrorMsg.Text) Then
                                        bValidaOK = False
                                    Else
                                        If FaseProceso = "SolicitaVerificacion" Then
                                            VariablesRF.Escribe(User.Identity.Name, "FechaCaducidad", Trim(txtFechaCaducidad.Text))
                                        End If
                                        DatosVerificacion.FechaCaducidad = Trim(txtFechaCaducidad.Text)
                                    End If
                                End If
                            End If
                        Else
                            If ValidaFecha(txtFechaCaducidad.Text) = False Then
                                lblErrorMsg.Text = "El formato o la fecha de caducidad es incorrecto"
                                bValidaOK = False
                            Else

                                ' Se valida los días de caducidad
                                If Not ValidaDiasCaducidad(Trim(txtFechaCaducidad.Text), ConfiguracionIngreso.DiasCaducidad, lblErrorMsg.Text) Then
                                    bValidaOK = False
                                Else
                                    If FaseProceso = "SolicitaVerificacion" Then
                                        VariablesRF.Escribe(User.Identity.Name, "FechaCaducidad", Trim(txtFechaCaducidad.Text))
                                    End If
                                    DatosVerificacion.FechaCaducidad = Trim(txtFechaCaducidad.Text)
                                End If
                            End If
                        End If   ' If ConfiguracionIngreso.VerificaFechaCaducidad = "SI" Then

                    End If
                End If   ' If (ConfiguracionIngreso.VerificaFechaCaducidad = "SI") Or (ConfiguracionIngreso.VerificaFechaCaducidad = "OB") Then

            End If
        End If  ' If ObtieneConfiguracion() = True Then
        Return bValidaOK
    End Function

    ''' <summary>
    ''' Muestra los datos de verificación
    ''' </summary>
    ''' <param name="bLimpiaControles">Indica que limpia los controles de la pantalla</param>
    ''' <remarks></remarks>
    Private Sub MuestraDatosVerificacion(ByVal bLimpiaControles As Boolean)
        Dim lblConjuntoID As Label
        Dim txtCantidad As TextBox
        Dim lblCantidad As Label

        Dim txtLoteFabricante As TextBox
        Dim lblLoteFabricante As Label
        Dim txtLoteProveedor As TextBox
        Dim lblLoteProveedor As Label
        Dim txtLoteInterno As TextBox
        Dim lblLoteInterno As Label

        Dim txtUnidadesPorCaja As TextBox
        Dim lblUnidadesPorCaja As Label
        Dim txtCajasPorConjunto As TextBox
        Dim lblCajasPorConjunto As Label

        Dim txtFechaCaducidad As TextBox
        Dim lblFechaCaducidad As Label

        Dim txtFechaFabricacion As TextBox
        Dim lblFechaFabricacion As Label

        ' Shows only the fields whose flag asks for them and hides the rest. With bLimpiaControles
        ' True, the visible boxes are cleared and, when MostrarDatosVerificacion is 'SI',
        ' prefilled from the pallet record. With False, as when _ActivaForma resumes the form, the
        ' operator's typed text is kept. Hidden boxes are emptied, or set to defaults in some
        ' armado modes, so ValidaDatos sees predictable text.
        lblConjuntoID = DirectCast(PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        txtCantidad = DirectCast(PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        lblCantidad = DirectCast(PanelVerificacion.Content.FindControl("lblCantidad"), Label)

        txtLoteFabricante = DirectCast(PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        lblLoteFabricante = DirectCast(PanelVerificacion.Content.FindControl("lblLoteFabricante"), Label)
        txtLoteProveedor = DirectCast(PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        lblLoteProveedor = DirectCast(PanelVerificacion.Content.FindControl("lblLoteProveedor"), Label)
        txtLoteInterno = DirectCast(PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        lblLoteInterno = DirectCast(PanelVerificacion.Content.FindControl("lblLoteInterno"), Label)

        txtUnidadesPorCaja = DirectCast(PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        lblUnidadesPorCaja = DirectCast(PanelVerificacion.Content.FindControl("lblUnidadesPorCaja"), Label)
        txtCajasPorConjunto = DirectCast(PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        lblCajasPorConjunto = DirectCast(PanelVerificacion.Content.FindControl("lblCajasPorConjunto"), Label)

        txtFechaCaducidad = DirectCast(PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)
        lblFechaCaducidad = DirectCast(PanelVerificacion.Content.FindControl("lblFechaCaducidad"), Label)
        ' Fecha de Fabricación
        txtFechaFabricacion = DirectCast(PanelVerificacion.Content.FindControl("txtFechaFabricacion"), TextBox)
        lblFechaFabricacion = DirectCast(PanelVerificacion.Content.FindControl("lblFechaFabricacion"), Label)

        '----------------------------------------------------------------------------------------------------------------------
        ' -- DATOS GENERALES --
        ' El ID del conjunto
        lblConjuntoID.Text = DatosVerificacion.IDConjunto
        lblConjuntoID.Visible = True

        ' Indica la Cantidad

        If DatosVerificacion.VerificaCantidad = "SI" Then
            If bLimpiaControles = True Then
                txtCantidad.Text = Nothing
            End If
            If ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                ' The label tells the operator whether to type boxes or pieces, matching how
                ' ValidaDatos interprets the number under VerificacionConCajas.
                lblCantidad.Text = "Cant.Cjas:"
            Else
                lblCantidad.Text = "Cant.pzas:"
            End If
            lblCantidad.Visible = True
            txtCantidad.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtCantidad.Text = CStr(Conjunto.Cantidad)
                End If
            End If
        Else
            txtCantidad.Text = Nothing
            lblCantidad.Visible = False
            txtCantidad.Visible = False
        End If

        ' Indica el LoteFabricante
        If (ConfiguracionIngreso.VerificaLoteFabricante = "SI") Or (ConfiguracionIngreso.VerificaLoteFabricante = "OB") Then
            lblLoteFabricante.Visible = True
            If bLimpiaControles = True Then
                txtLoteFabricante.Text = Nothing
            End If
            txtLoteFabricante.Visible = True
            ' Prefilling from the pallet happens only on a fresh screen, so a resumed form never
            ' overwrites what the operator typed.
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtLoteFabricante.Text = Conjunto.LoteFabricante
                End If
            End If
        Else
            lblLoteFabricante.Visible = False
            txtLoteFabricante.Text = Nothing
            txtLoteFabricante.Visible = False
        End If

        ' Indica el LoteProveedor
        If (ConfiguracionIngreso.VerificaLoteProveedor = "SI") Or (ConfiguracionIngreso.VerificaLoteProveedor = "OB") Then
            lblLoteProveedor.Visible = True
            If bLimpiaControles = True Then
                txtLoteProveedor.Text = Nothing
            End If
            txtLoteProveedor.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtLoteProveedor.Text = Conjunto.LoteProveedor
                End If
            End If
        Else
            lblLoteProveedor.Visible = False
            txtLoteProveedor.Text = Nothing
            txtLoteProveedor.Visible = False
        End If

        ' Indica el Lote interno
        If (ConfiguracionIngreso.VerificaLoteInterno) = "SI" Then
            lblLoteInterno.Visible = True
            If bLimpiaControles = True Then
                txtLoteInterno.Text = Nothing
            End If
            txtLoteInterno.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtLoteInterno.Text = Conjunto.LoteInterno
                End If
            End If
        Else
            lblLoteInterno.Visible = False
            txtLoteInterno.Text = Nothing
            txtLoteInterno.Visible = False
        End If


        ' Indica el Armado del conjunto
        If (ConfiguracionIngreso.VerificaArmado = "SI") Then
            ' 'SI' asks for both armado values; ValidaDatosNoModificables later compares both with
            ' the pallet.
            lblUnidadesPorCaja.Visible = True
            If bLimpiaControles = True Then
                txtUnidadesPorCaja.Text = Nothing
            End If
            txtUnidadesPorCaja.Visible = True
            lblCajasPorConjunto.Visible = True
            If bLimpiaControles = True Then
                txtCajasPorConjunto.Text = Nothing
            End If
            txtCajasPorConjunto.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtUnidadesPorCaja.Text = CStr(Conjunto.UnidadXCaja)
                End If
                If bLimpiaControles = True Then
                    txtCajasPorConjunto.Text = CStr(Conjunto.CajaXConjunto)
                End If
            End If
        ElseIf ConfiguracionIngreso.VerificaArmado = "NO" Then
            ' With armado 'NO', both boxes are hidden and set to '0'.
            lblUnidadesPorCaja.Visible = False
            txtUnidadesPorCaja.Visible = False
            txtUnidadesPorCaja.Text = "0"
            lblCajasPorConjunto.Visible = False
            txtCajasPorConjunto.Visible = False
            txtCajasPorConjunto.Text = "0"
        ElseIf ConfiguracionIngreso.VerificaArmado = "UNIDADXCAJA" Then
            ' In 'UNIDADXCAJA' mode only units per box are asked for. On a fresh screen the hidden
            ' box count is filled with the pallet value, so ValidaDatos, which needs both values,
            ' can pass. The 'CAJAXCONJUNTO' branch below mirrors this with the roles swapped.
            lblUnidadesPorCaja.Visible = True
            If bLimpiaControles = True Then
                txtUnidadesPorCaja.Text = Nothing
            End If
            txtUnidadesPorCaja.Visible = True
            lblCajasPorConjunto.Visible = False
            If bLimpiaControles = True Then
                txtCajasPorConjunto.Text = Nothing
            End If
            txtCajasPorConjunto.Visible = False
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtUnidadesPorCaja.Text = CStr(Conjunto.UnidadXCaja)
                End If
            End If
            If bLimpiaControles = True Then
                txtCajasPorConjunto.Text = CStr(Conjunto.CajaXConjunto)
            End If
        ElseIf ConfiguracionIngreso.VerificaArmado = "CAJAXCONJUNTO" Then
            lblUnidadesPorCaja.Visible = False
            If bLimpiaControles = True Then
                txtUnidadesPorCaja.Text = Nothing
            End If
            txtUnidadesPorCaja.Visible = False
            lblCajasPorConjunto.Visible = True
            If bLimpiaControles = True Then
                txtCajasPorConjunto.Text = Nothing
            End If
            txtCajasPorConjunto.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtCajasPorConjunto.Text = CStr(Conjunto.CajaXConjunto)
                End If
            End If
            If bLimpiaControles = True Then
                txtUnidadesPorCaja.Text = CStr(Conjunto.UnidadXCaja)
            End If
        End If

        ' Indica la Fecha de caducidad
        If (ConfiguracionIngreso.VerificaFechaCaducidad = "SI") Or (ConfiguracionIngreso.VerificaFechaCaducidad = "OB") Then
            lblFechaCaducidad.Visible = True
            If bLimpiaControles = True Then
                ' The placeholder text also acts as a marker: ValidaDatos uses the pallet's date
                ' while the box still contains it.
                txtFechaCaducidad.Text = "dd/mm/aaaa"
            End If
            txtFechaCaducidad.Visible = True
            If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
                If bLimpiaControles = True Then
                    txtFechaCaducidad.Text = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
                End If
            End If
        Else
            lblFechaCaducidad.Visible = False
            txtFechaCaducidad.Text = Nothing
            txtFechaCaducidad.Visible = False
        End If
        ' Indica la Fecha de Fabricación
        If (ConfiguracionIngreso.VerificaFechaFabricacion = "SI") Then
            lblFechaFabricacion.Visible = True

            txtFechaFabricacion.Visible = True
            ' The manufacturing date is shown from the pallet record. ValidaDatos does not read
            ' this box.
            If bLimpiaControles Then
                txtFechaFabricacion.Text = Format(Conjunto.FechaFabricacion, "dd/MM/yyyy")
            End If
        Else
            lblFechaFabricacion.Visible = False
            txtFechaFabricacion.Text = Nothing
            txtFechaFabricacion.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Obtiene configuración del ingreso
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ObtieneConfiguracion() As Boolean
        Dim lblErrorMsg As Label
        Dim lblConfiguracionIngreso As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim DocumentoIngreso As New DocumentoIngreso_Class
        Dim bValidaOK As Boolean

        ' Loads Conjunto and ConfiguracionIngreso once per request and returns True when both are
        ' available. On the first call it reads the pallet, then its receipt document, then the
        ' configuration. The configuration comes from the database for a newly entered pallet and
        ' from the labels on later postbacks. An error at any step leaves its message in
        ' lblErrorMsg and returns False.
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblConfiguracionIngreso = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)

        bValidaOK = False

        ' An empty string equals Nothing here, so the key is taken from the store whenever
        ' DatosVerificacion has none yet, as at the start of each request.
        If DatosVerificacion.IDConjunto = Nothing Then
            DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        End If

        ' Page fields are empty on every new request, so this loading branch runs on the first
        ' call of each request. Later calls in the same request go straight to True.
        If (ConfiguracionIngreso Is Nothing = True) Or (Conjunto Is Nothing = True) Then

            ' Conjunto is reloaded even when only ConfiguracionIngreso was missing, so a call
            ' after an earlier failure starts again from a fresh pallet record.
            Conjunto = New Conjunto_Class
            Conjunto.IDConjunto = DatosVerificacion.IDConjunto
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Conjunto.Err = False Then
                DatosVerificacion.IDBodega = Conjunto.IDBodega
                DatosVerificacion.IDCompania = Conjunto.IDCompania
                DatosVerificacion.IDProducto = Conjunto.IDProducto
                DatosVerificacion.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso

                ' The receipt document is read before the branch. Its IDTipoIngreso, together with
                ' bodega, company and product, selects the configuration in the database branch.
                DocumentoIngreso.IDDocumentoIngreso = Conjunto.IDDocumentoIngreso
                DocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
                If DocumentoIngreso.Err = False Then
                    ConfiguracionIngreso = New ConfiguracionIngreso_Class
                    ' ActivafrmSolicitaConjunto sets this label to 'NO' when a pallet is
                    ' requested, so the first load for a pallet goes to the database.
                    ' CargaParametrosEnEtiquetas then sets it to 'SI', which sends later postbacks
                    ' to the labels and keeps flags already switched to 'NO'.
                    If lblConfiguracionIngreso.Text = "NO" Then
                        DatosVerificacion.IDTipoIngreso = DocumentoIngreso.IDTipoIngreso

                        'No se encontro una configuracion
                        ConfiguracionIngreso.IDBodega = DatosVerificacion.IDBodega
                        ConfiguracionIngreso.IDCompania = DatosVerificacion.IDCompania
                        ConfiguracionIngreso.IDTipoIngreso = DatosVerificacion.IDTipoIngreso
                        ConfiguracionIngreso.IDProducto = DatosVerificacion.IDProducto
                        ConfiguracionIngreso.SeleccionaProceso()

                        If ConfiguracionIngreso.Err = False Then ' Obtiene los parametros de configuración
                            ' Passing 'SI' starts the quantity check for a newly loaded pallet.
                            CargaParametrosEnEtiquetas("SI")
                            bValidaOK = True
                        Else
                            lblErrorMsg.Text = ConfiguracionIngreso.ErrorStr
                        End If

                    Else
                        ' Obtiene los parametros de las etiquetas
                        CargaParametrosDeEtiquetas(DatosVerificacion.VerificaCantidad)
                        bValidaOK = True
                    End If
                Else
                    lblErrorMsg.Text = DocumentoIngreso.ErrorStr
                End If
            Else
                lblErrorMsg.Text = Conjunto.ErrorStr
            End If
        Else
            bValidaOK = True
        End If

        VariablesRF = Nothing
        DocumentoIngreso = Nothing

        Return bValidaOK

    End Function

    Private Function ValidaConjunto(ByVal obtienePreverifica As Boolean) As Boolean
        Dim txtIDConjunto As TextBox
        Dim lblErrorMsg As Label
        Dim oVerificaIngreso As New VerificaIngreso_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim oConjuntoAduana As New ConjuntoAduana_Class
        Dim oConjuntoTarea As New ConjuntoTarea_Class

        Dim bValidaOK As Boolean
        Dim bPuedeRegresar As Boolean
        Dim VerificaCantidad As String
        Dim TipoProceso As String


        ' Validates the scanned pallet key and reserves the pallet through
        ' ApartaConjuntoParaVerifica. It loads the configuration, requires a task record of type 1
        ' or 13, then applies a rule per process. The cancel path (False) needs nothing more. A
        ' verification needs a pre-verification record when AplicaPreVerificacion is 'SI'. Any
        ' other process needs AplicaPreVerificacion 'SI'. Only after the reservation succeeds is
        ' the key stored for later screens.
        TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")

        bValidaOK = False

        txtIDConjunto = DirectCast(PanelSolicitaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        bPuedeRegresar = False

        ' The quantity flag sent with the reservation is 'SI' only for a pre-verification called
        ' with True; the cancel path sends 'NO'.
        If obtienePreverifica = False Then
            VerificaCantidad = "NO"
        Else
            TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
            If TipoProceso = "PreVerificacion" Then
                VerificaCantidad = "SI"
            Else
                VerificaCantidad = "NO"
            End If
        End If

        ' For one sub-project, selected by the value Common_Class.ObtieneSubProyecto returns for
        ' the session's company, keys longer than 12 characters (except 15-character keys) are
        ' rewritten: the last 9 characters are trimmed and right-padded with zeros to 12. For
        ' example, a 14-character key ending in 123456789 becomes 123456789000. Keys of 12 or 15
        ' characters are left alone.
        If Common_Class.ObtieneSubProyecto(CType(Session("cia"), String)) = "lorladex" Then
            If Len(txtIDConjunto.Text) > 12 And Len(txtIDConjunto.Text) <> 15 Then
                txtIDConjunto.Text = Right(txtIDConjunto.Text, 9).ToString.Trim.PadRight(12, "0"c)
            End If
        End If

        ' A blank key stops here with its own message. A failing ObtieneConfiguracion also stops
        ' the check, leaving the message it set.
        If Trim(txtIDConjunto.Text) <> Nothing Then
            DatosVerificacion.IDConjunto = Trim(txtIDConjunto.Text)
            If ObtieneConfiguracion() = True Then

                oConjuntoTarea.IDConjunto = Trim(txtIDConjunto.Text)
                oConjuntoTarea.SeleccionaProceso()
                If oConjuntoTarea.Err = False Then
                    ' Any other task type, or a task record that cannot be selected, is reported
                    ' as the pallet not being pending for this process.
                    If (oConjuntoTarea.IDTipoTarea = 1 Or oConjuntoTarea.IDTipoTarea = 13) Then
                        If obtienePreverifica = False Then
                            bPuedeRegresar = True
                        ElseIf TipoProceso = "Verificacion" Then
                            ' A verification of a pallet configured for pre-verification is
                            ' allowed only if a pre-verification record can be selected for it.
                            If ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                                oConjuntoAduana.IDConjunto = DatosVerificacion.IDConjunto
                                oConjuntoAduana.SeleccionaProceso()
                                If oConjuntoAduana.Err = False Then
                                    bPuedeRegresar = True
                                Else
                                    lblErrorMsg.Text = "El pallet no ha sido preverificado."
                                End If
                            Else
                                bPuedeRegresar = True
                            End If
                        Else
                            If ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                                bPuedeRegresar = True
                            Else
                                lblErrorMsg.Text = "El producto del conjunto o el tipo de ingreso del mismo no esta " & _
                                "configurado para realizar este proceso."
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = "El pallet no esta pendiente de este proceso"
                    End If
                Else
                    lblErrorMsg.Text = "El pallet no esta pendiente de este proceso"
                End If
            End If
        Else
            lblErrorMsg.Text = "Debe indicar el pallet a verificar"
        End If

        ' The same rewrite is applied again before reserving. A key already rewritten has 12
        ' characters and is left unchanged.
        If bPuedeRegresar = True Then
            If Common_Class.ObtieneSubProyecto(CType(Session("cia"), String)) = "lorladex" Then
                If Len(txtIDConjunto.Text) > 12 And Len(txtIDConjunto.Text) <> 15 Then
                    txtIDConjunto.Text = Right(txtIDConjunto.Text, 9).ToString.Trim.PadRight(12, "0"c)
                End If
            End If
            ' The reservation uses the trimmed key. Only on success is IDConjunto written to the
            ' store, and every later step reads it from there.
            oVerificaIngreso.ApartaConjuntoParaVerifica(Trim(txtIDConjunto.Text), User.Identity.Name, VerificaCantidad)
            If oVerificaIngreso.Err = False Then
                VariablesRF.Escribe(User.Identity.Name, "IDConjunto", Trim(txtIDConjunto.Text))
                DatosVerificacion.IDConjunto = Trim(txtIDConjunto.Text)
                bValidaOK = True
            Else
                lblErrorMsg.Text = oVerificaIngreso.ErrorStr
            End If
        End If

        VariablesRF = Nothing
        oVerificaIngreso = Nothing
        oConjuntoAduana = Nothing

        Return bValidaOK
    End Function

    Private Function TituloProceso() As String
        Dim lTipoProceso As String
        Dim lTitulo As String

        Dim VariablesRF As New VariablesRF_Class

        ' Uses the same precedence as ColocaTitulosFormasgrales: the query string first, then the
        ' stored value. Any value other than 'PreVerificacion' gets the verification title.
        If (Page.Request.QueryString.Get("TipoProceso") <> Nothing) Then
            lTipoProceso = Page.Request.QueryString.Get("TipoProceso")
        Else
            lTipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        End If

        If lTipoProceso = "PreVerificacion" Then
            lTitulo = "Preverificación de Pallet"
        Else
            lTitulo = "Verificación de Pallet"
        End If

        Return lTitulo
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    ' Sección de las formas del programa
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Private Sub GeneraClaveSeguridad()
        Dim VariablesRF As New VariablesRF_Class
        Dim Seguridad As System.Random
        Dim ClaveSeguridad As String

        ' Builds a numeric key from System.Random and stores it as IDSeguridad. The confirmation
        ' forms display it, and ValidaClaveSeguridad compares the typed key against it.
        Seguridad = New System.Random
        ClaveSeguridad = Seguridad.Next.ToString
        ' Substring(1, 5) keeps the second through sixth digits; for example, 1234567890 gives
        ' 23456.
        ClaveSeguridad = ClaveSeguridad.Substring(1, 5)
        VariablesRF.Escribe(User.Identity.Name, "IDSeguridad", ClaveSeguridad)
    End Sub

    Private Function ValidaPermisos() As Boolean
        Dim oSeg As New Seguridad_Class
        Dim lblMsgAcceso As Label
        Dim VariablesRF As VariablesRF_Class
        Dim bValidaOK As Boolean

        Dim lTipoProceso As String

        VariablesRF = New VariablesRF_Class

        ' Checks access through Seguridad_Class with the session role. 'Verificacion' uses one set
        ' of arguments, and every other process uses a set that differs in one number.
        lblMsgAcceso = DirectCast(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)

        If (Page.Request.QueryString.Get("TipoProceso") <> Nothing) Then
            lTipoProceso = Page.Request.QueryString.Get("TipoProceso")
        Else
            lTipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        End If

        If lTipoProceso = "Verificacion" Then
            bValidaOK = oSeg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 8, 15, 5)
        Else
            bValidaOK = oSeg.Valida(User.Identity.Name, CType(Session("Rol"), Integer), 1, 8, 44, 5)
        End If

        If bValidaOK = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
            ' The extra instructions are added only when the store holds a non-empty URL for the
            ' user.
            If VariablesRF.Err = False And VariablesRF.Valor <> Nothing Then
                lblMsgAcceso.Text += "Solicite con el administrador del sistema que restablezcan los permisos para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name + " para el módulo, "
                lblMsgAcceso.Text += " para que se termine el proceso y se restablezca la funcionalidad de la terminal"
            End If
        End If

        VariablesRF = Nothing
        oSeg = Nothing

        Return bValidaOK
    End Function

    Private Sub ActivafrmConfirmaPreverificacion()
        Dim lblTituloCPV As Label
        Dim lblConjuntoIDCPV As Label
        Dim lblCantidadCPV As Label
        Dim lblCantidadCPVUM As Label
        Dim lblCantidadCPVUM1 As Label
        Dim lblIDEstadoCalidadCPV As Label
        Dim lblLoteFabricanteCPV As Label
        Dim lblLoteProveedorCPV As Label
        Dim lblLoteInternoCPV As Label
        Dim lblUnidadesXCajaCPV As Label
        Dim lblCajasXConjuntoCPV As Label
        Dim lblFechaCaducidadCPV As Label
        Dim lblMsgCPV As Label

        Dim lblIDSeguridadCPV As Label
        Dim txtIDSeguridadCPV As TextBox

        Dim lblErrorMsg As Label

        Dim VariablesRF As New VariablesRF_Class
        Dim ConjuntoAduana As New ConjuntoAduana_Class
        Dim Producto As New Producto_Class
        Dim UnidadProducto As New UnidadProducto_Class
        Dim dNumeroCajas As Double

        ' Shows the pre-verification record for approval, along with the security key to retype.
        ' Fields fall back to the pallet record in the same way as in ConfirmaPreverificacion, so
        ' the screen matches what accepting will register. If no pre-verification record can be
        ' selected, the pallet is rejected and the error form is shown, with FormaActual pointing
        ' back to pallet entry.
        lblTituloCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblTituloCPV"), Label)
        lblConjuntoIDCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblConjuntoIDCPV"), Label)
        lblCantidadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPV"), Label)
        lblIDEstadoCalidadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblIDEstadoCalidadCPV"), Label)
        lblLoteFabricanteCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblLoteFabricanteCPV"), Label)
        lblLoteProveedorCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblLoteProveedorCPV"), Label)
        lblLoteInternoCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblLoteInternoCPV"), Label)
        lblUnidadesXCajaCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblUnidadesXCajaCPV"), Label)
        lblCajasXConjuntoCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblCajasXConjuntoCPV"), Label)
        lblFechaCaducidadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblFechaCaducidadCPV"), Label)
        lblMsgCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblMsgCPV"), Label)

        lblIDSeguridadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblIDSeguridadCPV"), Label)
        txtIDSeguridadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("txtIDSeguridadCPV"), TextBox)

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        lblCantidadCPVUM = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPVUM"), Label)
        lblCantidadCPVUM1 = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("lblCantidadCPVUM1"), Label)

        DatosVerificacion.IDConjunto = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")

        ' ObtieneConfiguracion provides Conjunto, which the fallbacks and the box count below rely
        ' on.
        ObtieneConfiguracion()

        ConjuntoAduana.IDConjunto = DatosVerificacion.IDConjunto
        ConjuntoAduana.SeleccionaProceso()

        If ConjuntoAduana.Err = False Then
            ' -- DATOS GENERALES --
            ' El ID del conjunto
            lblConjuntoIDCPV.Text = DatosVerificacion.IDConjunto

            ' La cantidad
            lblCantidadCPV.Text = CType(ConjuntoAduana.Cantidad, String)

            Producto.IDCompania = Conjunto.IDCompania
            Producto.IDProducto = Conjunto.IDProducto
            Producto.SeleccionaProceso()
            UnidadProducto.IDUnidadProducto = CType(Producto.IDUnidadProducto, Int32)
            UnidadProducto.SeleccionaProceso()
            If UnidadProducto.Err = False Then
                ' When the product's FactorIngresoAlmacen exceeds 1, the pre-verified quantity is
                ' divided by it; otherwise it is divided by the pallet's units per box. For
                ' example, 120 with a factor of 24 gives 5, and 120 with factor 1 and 12 units per
                ' box gives 10. If the unit lookup fails, the count stays 0.
                If UnidadProducto.FactorIngresoAlmacen > 1 Then
                    dNumeroCajas = ConjuntoAduana.Cantidad / UnidadProducto.FactorIngresoAlmacen
                Else
                    dNumeroCajas = ConjuntoAduana.Cantidad / Conjunto.UnidadXCaja
                End If
            End If
            ' In box mode the text also states the units per box, built from dNumeroCajas, the
            ' product's entry unit and Conjunto.UnidadXCaja.
            If ConfiguracionIngreso.VerificacionConCajas = "SI" Then
                lblCantidadCPVUM.Text = dNumeroCajas.ToString & " " & Producto.IDUnidadMedidaIngreso & " de " & Conjunto.UnidadXCaja.ToString & " Unidades "
            Else
                lblCantidadCPVUM.Text = dNumeroCajas.ToString & " " & Producto.IDUnidadMedidaIngreso
            End If


            ' El estado de calidad
            If ConjuntoAduana.IDEstadoCalidad <> Nothing Then
                lblIDEstadoCalidadCPV.Text = ConjuntoAduana.IDEstadoCalidad
            Else
                lblIDEstadoCalidadCPV.Text = Conjunto.IDEstadoCalidad
            End If

            If ConjuntoAduana.LoteFabricante <> Nothing Then
                lblLoteFabricanteCPV.Text = ConjuntoAduana.LoteFabricante
            Else
                lblLoteFabricanteCPV.Text = Conjunto.LoteFabricante
            End If

            If ConjuntoAduana.LoteProveedor <> Nothing Then
                lblLoteProveedorCPV.Text = ConjuntoAduana.LoteProveedor
            Else
                lblLoteProveedorCPV.Text = Conjunto.LoteProveedor
            End If

            If ConjuntoAduana.LoteInterno <> Nothing Then
                lblLoteInternoCPV.Text = ConjuntoAduana.LoteInterno
            Else
                lblLoteInternoCPV.Text = Conjunto.LoteInterno
            End If

            ' El armado del conjunto
            If ConjuntoAduana.UnidadXCaja <> 0 Then
                lblUnidadesXCajaCPV.Text = CType(ConjuntoAduana.UnidadXCaja, String)
            Else
                lblUnidadesXCajaCPV.Text = CType(Conjunto.UnidadXCaja, String)
            End If

            If ConjuntoAduana.CajaXConjunto <> 0 Then
                lblCajasXConjuntoCPV.Text = CType(ConjuntoAduana.CajaXConjunto, String)
            Else
                lblCajasXConjuntoCPV.Text = CType(Conjunto.CajaXConjunto, String)
            End If

            ' La fecha de caducidad
            If ConjuntoAduana.FechaCaducidad <> Nothing Then
                lblFechaCaducidadCPV.Text = Format(ConjuntoAduana.FechaCaducidad, "dd/MM/yyyy")
            Else
                lblFechaCaducidadCPV.Text = Format(Conjunto.FechaCaducidad, "dd/MM/yyyy")
            End If

            ' Al mensaje final de confirmación se indica la clave de seguridad
            lblMsgCPV.Text = "Para aceptar los datos digite la clave que se "
            lblMsgCPV.Text += "muestra a continuación"

            ' The key shown is the one GeneraClaveSeguridad stored just before this form was
            ' activated. The input box is cleared so the key has to be typed.
            lblIDSeguridadCPV.Text = VariablesRF.ObtieneValor(User.Identity.Name, "IDSeguridad")
            txtIDSeguridadCPV.Text = Nothing

            ActiveForm = frmConfirmaPreverificacion
        Else
            RechazaConjunto(True)
            lblErrorMsg.Text = ConjuntoAduana.ErrorStr
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
        ConjuntoAduana = Nothing
        Producto = Nothing
    End Sub

    Private Sub ActivafrmSeleccionaEstadoCalidad()
        Dim lblMsgConfirmaEstadoCalidad As Label
        Dim lblTituloSeleccionaEstadoCalidad As Label
        Dim VariablesRF As New VariablesRF_Class

        ' Loads the quality list and shows it, adding a confirmation prompt when FaseProceso is
        ' 'ConfirmaEstadoCalidad'. When no states were loaded, FormaActual becomes
        ' 'RechazaConjunto', so pressing Aceptar on the error form rejects the pallet through
        ' _ActivaForma and returns to pallet entry.
        CargaEstadosCalidad()
        Dim FaseProceso As String

        FaseProceso = VariablesRF.ObtieneValor(User.Identity.Name, "FaseProceso")

        lblMsgConfirmaEstadoCalidad = DirectCast(PanelSeleccionaEstadoCalidad.Content.FindControl("lblMsgConfirmaEstadoCalidad"), Label)
        lblTituloSeleccionaEstadoCalidad = DirectCast(PanelSeleccionaEstadoCalidad.Content.FindControl("lblTituloSeleccionaEstadoCalidad"), Label)
        lblTituloSeleccionaEstadoCalidad.Text = TituloProceso()

        If FaseProceso = "ConfirmaEstadoCalidad" Then
            lblMsgConfirmaEstadoCalidad.Text = "Confirmar el estado de calidad del pallet"
            lblMsgConfirmaEstadoCalidad.Visible = True
        Else
            lblMsgConfirmaEstadoCalidad.Visible = False
        End If

        If nEstadosCalidad > 0 Then
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
            ActiveForm = frmSeleccionaEstadoCalidad
        Else
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
            ActiveForm = frmError
        End If

        VariablesRF = Nothing

    End Sub

    Private Sub ActivafrmVerificaProducto()
        Dim VariablesRF As New VariablesRF_Class
        Dim lblIDConjuntoVerificaProducto As Label
        Dim lblTituloVerificaProducto As Label
        Dim txtIDProducto As TextBox

        ' Shows the product check form with the pallet key. The configuration is loaded first only
        ' if this request has not loaded it yet.
        If Me.ConfiguracionIngreso Is Nothing = True Then
            ObtieneConfiguracion()
        End If


        ' TipoProceso is refreshed from the store into DatosVerificacion, as in
        ' ActivafrmCancelaPallet and ActivafrmSolicitaConjunto.
        DatosVerificacion.TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")

        lblTituloVerificaProducto = DirectCast(PanelValidacionProducto.Content.FindControl("lblTituloVerificaProducto"), Label)
        lblTituloVerificaProducto.Text = TituloProceso()

        lblIDConjuntoVerificaProducto = DirectCast(PanelValidacionProducto.Content.FindControl("lblIDConjuntoVerificaProducto"), Label)

        lblIDConjuntoVerificaProducto.Text = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")

        txtIDProducto = DirectCast(PanelValidacionProducto.Content.FindControl("txtIDProducto"), TextBox)
        If ConfiguracionIngreso.MostrarDatosVerificacion = "SI" Then
            txtIDProducto.Text = Conjunto.IDProducto
        End If
        txtIDProducto.Text = Nothing
        ActiveForm = frmVerificaProducto

        VariablesRF = Nothing
    End Sub

    Private Sub SolicitaParametros()
        Dim VariablesRF As New VariablesRF_Class

        ' Picks the first step after pallet entry: the product check when VerificaProducto is
        ' 'SI', else quality selection when VerificaEstadoCalidad is 'SI', else the verification
        ' screen in the SolicitaVerificacion phase. FormaActual and FaseProceso are stored before
        ' each form is activated, so a resumed session lands on the same step.
        If ConfiguracionIngreso.VerificaProducto = "SI" Then
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificaProducto")
            ActivafrmVerificaProducto()
        ElseIf ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
            VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaEstadoCalidad")
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
            ActivafrmSeleccionaEstadoCalidad()
        Else
            VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificacion")
            ActivafrmVerificacion(True)
        End If

        VariablesRF = Nothing

    End Sub

    Private Function _cadenaDeFlujo() As String
        ' Concatenates the names of request parameters that start with '_ctl' (InStr returns 1 for
        ' that case). Keys are scanned in order until all have been read or the
        ' 'ASP.NET_SessionId' key has been processed. VB concatenation treats the initial Nothing
        ' as an empty string, and the result stays Nothing when no key matches.
        Dim nCantidadParam As Double = 0
        Dim strClave As String = Nothing
        Dim strFlujo As String = Nothing

        Do
            strClave = CType(Page.Request.Params.Keys(CInt(nCantidadParam)), String)
            If InStr(strClave, "_ctl") = 1 Then
                strFlujo += strClave
            End If
            ' The counter is a Double converted with CInt for indexing. Because the condition is
            ' tested at the end, the body runs at least once.
            nCantidadParam += 1
        Loop While (nCantidadParam < Page.Request.Params.Count) And (strClave <> "ASP.NET_SessionId")

        Return strFlujo
    End Function

    Private Sub ActivafrmCancelaPallet()
        Dim VariablesRF As New VariablesRF_Class
        Dim lblIDConjuntoCancelaPallet As Label
        Dim lblTituloCancelaPallet As Label
        Dim lblMsgCancelaPallet As Label
        Dim lblIDSeguridad As Label
        Dim txtIDSeguridad As TextBox

        ' Prepares the cancel confirmation, showing the reserved pallet key and the security key
        ' from the store. cmdAceptaCancelaPallet_Click later checks the typed key with
        ' ValidaClaveSeguridad.
        DatosVerificacion.TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")

        lblTituloCancelaPallet = DirectCast(PanelCancelaPallet.Content.FindControl("lblTituloCancelaPallet"), Label)
        lblTituloCancelaPallet.Text = TituloProceso()
        lblIDConjuntoCancelaPallet = DirectCast(PanelCancelaPallet.Content.FindControl("lblIDConjuntoCancelaPallet"), Label)
        lblIDConjuntoCancelaPallet.Text = VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")

        lblMsgCancelaPallet = DirectCast(PanelCancelaPallet.Content.FindControl("lblMsgCancelaPallet"), Label)
        lblMsgCancelaPallet.Text = "El pallet indicado será eliminado del sistema. "
        lblMsgCancelaPallet.Text += "Si desea continuar digite la clave que se muestra a continuación y oprima el botón Aceptar."

        lblIDSeguridad = DirectCast(PanelCancelaPallet.Content.FindControl("lblIDSeguridad"), Label)
        lblIDSeguridad.Text = VariablesRF.ObtieneValor(User.Identity.Name, "IDSeguridad")

        txtIDSeguridad = DirectCast(PanelCancelaPallet.Content.FindControl("txtIDSeguridad"), TextBox)
        txtIDSeguridad.Text = Nothing

        ActiveForm = frmCancelaPallet

        VariablesRF = Nothing
    End Sub

    Private Sub ActivafrmVerificacion(ByVal bLimpiaControles As Boolean)
        Dim lblMsgConfirmaVerificacion As Label
        Dim lblTitulo As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim FaseProceso As String

        ' Shows the verification screen. bLimpiaControles True prepares a fresh entry; False keeps
        ' typed text when the form is resumed.
        FaseProceso = VariablesRF.ObtieneValor(User.Identity.Name, "FaseProceso")

        lblMsgConfirmaVerificacion = DirectCast(PanelVerificacion.Content.FindControl("lblMsgConfirmaVerificacion"), Label)

        lblTitulo = DirectCast(PanelVerificacion.Content.FindControl("lblTitulo"), Label)
        lblTitulo.Text = TituloProceso()

        ' The 'ConfirmaVerificacion' phase, set after a first-pass mismatch, adds a prompt to
        ' re-enter the data.
        If FaseProceso = "ConfirmaVerificacion" Then
            lblMsgConfirmaVerificacion.Text = "Confirmar los datos del pallet"
            lblMsgConfirmaVerificacion.Visible = True
        Else
            lblMsgConfirmaVerificacion.Visible = False
        End If

        If ObtieneConfiguracion() = True Then
            MuestraDatosVerificacion(bLimpiaControles)
            ActiveForm = frmVerificacion
        Else
            ' If the configuration cannot be loaded, the pallet is rejected. Only when the
            ' rejection succeeds does the page return to pallet entry; otherwise the active form
            ' is left unchanged.
            If RechazaConjunto(True) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            End If
        End If

        VariablesRF = Nothing
    End Sub

    Private Sub ActivafrmSolicitaConjunto()
        Dim lblConfiguracionIngreso As Label
        Dim txtIDConjunto As TextBox
        Dim lblTituloSolicitaConjunto As Label
        Dim cmdCancelaPallet As Command
        Dim VariablesRF As New VariablesRF_Class

        lblConfiguracionIngreso = DirectCast(PanelConfiguracionIngreso.Content.FindControl("lblConfiguracionIngreso"), Label)
        txtIDConjunto = DirectCast(PanelSolicitaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        lblTituloSolicitaConjunto = DirectCast(PanelSolicitaConjunto.Content.FindControl("lblTituloSolicitaConjunto"), Label)
        cmdCancelaPallet = DirectCast(PanelSolicitaConjunto.Content.FindControl("cmdCancelaPallet"), Command)

        ' Resets for a new pallet. It clears the stored per-pallet values and marks the
        ' configuration labels as not loaded, so the next ObtieneConfiguracion reads the
        ' configuration for the new pallet from the database.
        LimpiaVariablesDeConjunto()

        lblConfiguracionIngreso.Text = "NO"

        ' Carga el tipo de proceso
        DatosVerificacion.TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")

        ' The cancel-pallet command is offered only in a normal verification.
        If DatosVerificacion.TipoProceso = "Verificacion" Then
            cmdCancelaPallet.Visible = True
        Else
            cmdCancelaPallet.Visible = False
        End If

        lblTituloSolicitaConjunto.Text = TituloProceso()

        txtIDConjunto.Text = Nothing

        ActiveForm = frmSolicitaConjunto
        VariablesRF = Nothing
    End Sub

    Private Sub _errorResume()
        Dim VariablesRF As New VariablesRF_Class
        Dim URLResume As String

        ' Runs from the error form's Aceptar. If the stored URL is this page, it reactivates the
        ' stored FormaActual, which the failing step may have set to a recovery target such as
        ' 'RechazaConjunto'. Otherwise it redirects to the stored URL.
        URLResume = VariablesRF.ObtieneValor(User.Identity.Name, "URL")
        If URLResume = _URLActual Then
            VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(VariablesRF.Valor)
        Else
            RedirectToMobilePage(URLResume)
        End If
        VariablesRF = Nothing
    End Sub

    Private Sub _goBack()
        Dim VariablesRF As New VariablesRF_Class
        Dim nombreForma As String

        VariablesRF.IDUsuario = User.Identity.Name
        ' FormaSubMenu is read before Elimina runs with PorUsuario. The index page then opens on
        ' that submenu, or on 'Recepcion' when none was stored.
        nombreForma = VariablesRF.ObtieneValor(User.Identity.Name, "FormaSubMenu")
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        If nombreForma = Nothing Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" + nombreForma)
        End If
    End Sub

    ''' <summary>
    ''' Rutina que efectua la transferencia a la forma que se requiera
    ''' </summary>
    ''' <param name="NombreForma">Indica el nombre de la forma que se requiere que se active</param>
    ''' <remarks></remarks>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim VariablesRF As New VariablesRF_Class

        ' Maps a stored form name to the routine that activates it; this is how Page_Load and the
        ' error form resume a session. 'frmVerificacion' is resumed with False so typed values are
        ' kept. 'RechazaConjunto' rejects the pallet before returning to pallet entry. An unknown
        ' or empty name activates nothing.
        Select Case NombreForma
            Case "frmSolicitaConjunto"
                ActivafrmSolicitaConjunto()
            Case "frmVerificacion"
                ActivafrmVerificacion(False)
            Case "frmCancelaPallet"
                ActivafrmCancelaPallet()
            Case "frmVerificaProducto"
                ActivafrmVerificaProducto()
            Case "frmSeleccionaEstadoCalidad"
                ActivafrmSeleccionaEstadoCalidad()
            Case "RechazaConjunto"
                RechazaConjunto(True)
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Case "frmConfirmaPreverificacion"
                ActivafrmConfirmaPreverificacion()
            Case "Menu"
                _goBack()
        End Select

        VariablesRF = Nothing
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS CONFIRMAPREVERIFICACION
    '
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaCPV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim txtIDSeguridadCPV As TextBox
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtIDSeguridadCPV = DirectCast(PanelConfirmaPreverificacion.Content.FindControl("txtIDSeguridadCPV"), TextBox)

        ' Every handler first calls ValidaFormaRF with the form it belongs to and shows the error
        ' form when that fails. Here the retyped key must match before ConfirmaPreverificacion
        ' registers the pre-verified data. On success the page returns to pallet entry.
        If ValidaFormaRF(User.Identity.Name, "frmConfirmaPreverificacion", _URLActual, lblErrorMsg.Text) = True Then
            If ValidaClaveSeguridad(txtIDSeguridadCPV.Text) = True Then
                If ConfirmaPreverificacion() = True Then
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    ActivafrmSolicitaConjunto()
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaCPV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmConfirmaPreverificacion", _URLActual, lblErrorMsg.Text) = True Then
            ' Cancelling the confirmation rejects the pallet with False, so the rejection carries
            ' quantity flag 'NO'.
            If RechazaConjunto(False) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS FRMVERIFICACION()
    '
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaVerificacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim TipoProceso As String
        Dim FaseProceso As String

        ' Routes the verification screen by process and phase once ValidaDatos accepts the input.
        ' A pre-verification checks the armado and internal lot, then records. A normal
        ' verification in the SolicitaVerificacion phase compares with the pallet and either
        ' records or moves to the ConfirmaVerificacion phase. Any other phase compares the
        ' re-entry with the first entry. Each failure sets FormaActual to 'RechazaConjunto', so
        ' the error form's Aceptar rejects the pallet.
        TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")
        FaseProceso = VariablesRF.ObtieneValor(User.Identity.Name, "FaseProceso")

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmVerificacion", _URLActual, lblErrorMsg.Text) = True Then
            If ValidaDatos() Then
                If TipoProceso = "PreVerificacion" Then
                    'Acción de preverificacion
                    If ValidaDatosNoModificables() = True Then
                        If RegistraPreVerificacion() = True Then
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                            ActivafrmSolicitaConjunto()
                        Else    ' Acción que sucede cuando no se actualizan los datos en la preverificación
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                            ActiveForm = frmError
                        End If
                    Else ' Acción que sucede cuando no coincide el armado en la preverificación
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                        ActiveForm = frmError
                    End If
                ElseIf FaseProceso = "SolicitaVerificacion" Then
                    ' Acción de verificacion normal
                    If ValidaDatosConjunto() = True Then
                        ' All compared fields matched the pallet, so the armado and internal-lot
                        ' checks decide whether the verification is recorded right away.
                        If ValidaDatosNoModificables() = True Then
                            If RegistraVerificacion() = True Then
                                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                                ActivafrmSolicitaConjunto()
                            Else
                                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                                ActiveForm = frmError
                            End If
                        Else    ' Acción que sucede cuando no coincide el armado
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                            ActiveForm = frmError
                        End If
                    Else
                        ' Some field differed. If the armado and internal lot pass, the phase
                        ' becomes 'ConfirmaVerificacion' and the screen is shown fresh, asking
                        ' only for fields whose flags are still set.
                        If ValidaDatosNoModificables() Then
                            VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "ConfirmaVerificacion")
                            ActivafrmVerificacion(True)
                        Else
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                            ActiveForm = frmError
                        End If
                    End If
                Else
                    'Acción de confirmación de la verificación
                    If ValidaConfirmacionDatos() = True Then
                        ' The confirmation pass registers only when the re-entered values match
                        ' the first entry.
                        If RegistraVerificacion() = True Then
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                            ActivafrmSolicitaConjunto()
                        Else
                            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                            ActiveForm = frmError
                        End If
                    Else    ' Acción que sucede cuando no coinciden los datos confimrados de la verificación
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                        ActiveForm = frmError
                    End If
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing

    End Sub

    Public Sub cmdCancelaVerificacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmVerificacion", _URLActual, lblErrorMsg.Text) = True Then
            ' Cancelling the verification rejects the pallet with quantity flag 'NO' and returns
            ' to pallet entry.
            If RechazaConjunto(False) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS SELECCIONA ESTADO DE CALIDAD
    '
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub addCommand(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olEstadosCalidad As ObjectList
        ' Adds the 'Seleccionar' command when the list shows its commands. cmdSelEstadoCalidad is
        ' created in Page_Load, which runs before postback event handlers.
        olEstadosCalidad = DirectCast(PanelSeleccionaEstadoCalidad.Content.FindControl("olEstadosCalidad"), ObjectList)

        olEstadosCalidad.Commands.Add(cmdSelEstadoCalidad)
    End Sub

    Public Sub olEstadosCalidad_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' Handles a quality-state selection. A pre-verification takes the state as given. A
        ' verification in the SolicitaEstadoCalidad phase moves on when the state equals the
        ' pallet's, and otherwise asks for confirmation. Any other phase requires the second
        ' choice to equal the first one saved in the store, or else rejects the pallet.
        If e.CommandName = "Seleccionar" Then
            Dim TipoProceso As String

            TipoProceso = VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso")

            DatosVerificacion.IDEstadoCalidad = e.ListItem(1)   ' Se indica la posición 1 porque es el que tiene el valor del ID

            If TipoProceso = "PreVerificacion" Then
                VariablesRF.Escribe(User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificacion")
                ActivafrmVerificacion(True)
            ElseIf VariablesRF.ObtieneValor(User.Identity.Name, "FaseProceso") = "SolicitaEstadoCalidad" Then
                ObtieneConfiguracion()

                ' Conjunto is empty at this point in the request until ObtieneConfiguracion loads
                ' it.
                If Conjunto.IDEstadoCalidad = DatosVerificacion.IDEstadoCalidad Then
                    ' Pasa directamente a la pantalla de captura normal
                    DatosVerificacion.IDEstadoCalidad = e.ListItem(1)   ' Se indica la posición 1 porque es el que tiene el valor del ID
                    VariablesRF.Escribe(User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                    VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificacion")
                    ActivafrmVerificacion(True)
                Else
                    ' Pasa a la confirmación del estado
                    DatosVerificacion.IDEstadoCalidad = e.ListItem(1)   ' Se indica la posición 1 porque es el que tiene el valor del ID
                    ' A different state is saved and the same list is shown again in the
                    ' 'ConfirmaEstadoCalidad' phase, so the operator has to choose it twice.
                    VariablesRF.Escribe(User.Identity.Name, "IDEstadoCalidad", DatosVerificacion.IDEstadoCalidad)
                    VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "ConfirmaEstadoCalidad")
                    ActivafrmSeleccionaEstadoCalidad()
                End If
            Else
                ' Se manda al usuario a la captura completa
                DatosVerificacion.IDEstadoCalidad = e.ListItem(1)   ' Se indica la posición 1 porque es el que tiene el valor del ID
                ' The saved first choice must equal this one. A mismatch shows the error form with
                ' FormaActual 'RechazaConjunto'.
                If VariablesRF.ObtieneValor(User.Identity.Name, "IDEstadoCalidad") = DatosVerificacion.IDEstadoCalidad Then
                    VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificacion")
                    ActivafrmVerificacion(True)
                Else
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "RechazaConjunto")
                    lblErrorMsg.Text = "El estado de calidad indicado para el pallet y su confirmación no coinciden. Favor de volver a verificar el Pallet"
                    ActiveForm = frmError
                End If
            End If
        End If
        VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelarEstadoCalidad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' Cancelling the quality selection rejects the pallet with quantity flag 'NO' and returns
        ' to pallet entry.
        If ValidaFormaRF(User.Identity.Name, "frmSeleccionaEstadoCalidad", _URLActual, lblErrorMsg.Text) = True Then
            If RechazaConjunto(False) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS FRMVERIFICAPRODUCTO()
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label

        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmVerificaProducto", _URLActual, lblErrorMsg.Text) = True Then
            ' ValidaProducto has loaded the configuration, so after a valid product the flow
            ' continues as in SolicitaParametros without the product step: quality selection when
            ' VerificaEstadoCalidad is 'SI', otherwise the verification screen.
            If ValidaProducto() = True Then
                If ConfiguracionIngreso.VerificaEstadoCalidad = "SI" Then
                    VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaEstadoCalidad")
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaEstadoCalidad")
                    ActivafrmSeleccionaEstadoCalidad()
                Else
                    VariablesRF.Escribe(User.Identity.Name, "FaseProceso", "SolicitaVerificacion")
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmVerificacion")
                    ActivafrmVerificacion(True)
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing

    End Sub

    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmVerificaProducto", _URLActual, lblErrorMsg.Text) = True Then
            ' Cancelling the product check rejects the pallet with quantity flag 'NO'.
            If RechazaConjunto(False) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS FRMSOLICITACONJUNTO()
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmSolicitaConjunto", _URLActual, lblErrorMsg.Text) = True Then
            ' Reserves the scanned pallet, then chooses the next screen. A verification of a
            ' pallet configured for pre-verification goes to the confirmation form with a newly
            ' generated security key; every other case goes through SolicitaParametros.
            If ValidaConjunto(True) = True Then
                DatosVerificacion.VerificaCantidad = "SI"   ' Por default se manda en SI, ya que si es preverificación siempre lo va a solicitar
                If VariablesRF.ObtieneValor(User.Identity.Name, "TipoProceso") = "Verificacion" Then
                    If ConfiguracionIngreso.AplicaPreVerificacion = "SI" Then
                        ' Se valida que pida contraseña antes de marcar que requiere preverificación.
                        ' Con la intención de que sea una autorización de la preverificacion
                        GeneraClaveSeguridad()
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaPreverificacion")
                        ActivafrmConfirmaPreverificacion()
                    Else
                        SolicitaParametros()
                    End If
                Else
                    SolicitaParametros()
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   FORMAS CANCELAPALLET()
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaCancelaPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim txtIDSeguridad As TextBox
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        txtIDSeguridad = DirectCast(PanelCancelaPallet.Content.FindControl("txtIDSeguridad"), TextBox)

        If ValidaFormaRF(User.Identity.Name, "frmCancelaPallet", _URLActual, lblErrorMsg.Text) = True Then
            ' The pallet is cancelled only after the form check passes and the security key
            ' matches. Success returns to pallet entry; any failure shows the error form with the
            ' message already set.
            If ValidaClaveSeguridad(txtIDSeguridad.Text) = True Then
                If AplicaCancelaPallet() = True Then
                    VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                    ActivafrmSolicitaConjunto()
                Else
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaCancelaPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmCancelaPallet", _URLActual, lblErrorMsg.Text) = True Then
            ' Backing out calls RechazaConjunto(False) for the pallet that cmdCancelaPallet_Click
            ' reserved, then returns to pallet entry.
            If RechazaConjunto(False) = True Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivafrmSolicitaConjunto()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '   CONTROL DEL MENÚ
    '
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdCancelaPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        Dim VariablesRF As New VariablesRF_Class

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmSolicitaConjunto", _URLActual, lblErrorMsg.Text) = True Then
            ' Starts a cancellation from pallet entry. ValidaConjunto(False) validates and
            ' reserves the typed pallet with quantity flag 'NO', then a new security key is
            ' generated for the cancel form.
            If ValidaConjunto(False) = True Then
                GeneraClaveSeguridad()
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmCancelaPallet")
                ActivafrmCancelaPallet()
            Else
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        VariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        If ValidaFormaRF(User.Identity.Name, "frmSolicitaConjunto", _URLActual, lblErrorMsg.Text) = True Then
            ' Leaving from pallet entry deletes the user's variables through _goBack and returns
            ' to the menu.
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '	Forma Error
    '  
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Resumes according to the stored URL and FormaActual.
        _errorResume()
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '	Selección de Forma
    '  
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub _ActivaPantalla(ByVal NombreForma As String)

        ' Public wrapper over _ActivaForma that accepts the same form names.
        _ActivaForma(NombreForma)

    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '	Forma No Acceso
    '  
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Returns to the index page's Recepcion submenu.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    '	Comandos Principales de la Página
    '  
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label
        Dim lblMsgAcceso As Label

        lblErrorMsg = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblMsgAcceso = DirectCast(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)

        ' Titles and the selection command are set on every request, postback or not, because
        ' addCommand uses the command object during list events.
        ColocaTitulosFormasgrales()
        cmdSelEstadoCalidad = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        ' Only the first request runs the start-up logic; postbacks are handled by the button and
        ' list events.
        If Page.IsPostBack = False Then

            If ValidaPermisos() = True Then
                Dim URL As String

                ' Valida si se coloca la pantalla en el URL actual o se regresa al
                '  programa que así lo requiera
                URL = VariablesRF.ObtieneValor(User.Identity.Name, "URL")
                ' If a different URL is stored for the user, the request is redirected there.
                If URL <> Nothing Then
                    If URL <> _URLActual Then
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If
                ' Storing this page's URL lets _errorResume recognise it. The stored FormaActual
                ' then decides whether a session is resumed or started from scratch.
                VariablesRF.Escribe(User.Identity.Name, "URL", _URLActual)
                VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")

                ' When SeleccionaProceso succeeds, the stored form is resumed; otherwise a new
                ' session starts, after checking that the user has a warehouse.
                If Not VariablesRF.Err Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    ' Se valida que el usuario tenga una bodega asignada
                    If usuarioBodegaRF(User.Identity.Name, Session("Rol"), lblErrorMsg.Text) = False Then
                        ' Without a warehouse, the error form is shown with FormaActual 'Menu', so
                        ' its Aceptar leaves through _goBack.
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        ' TipoProceso and FormaSubMenu are taken from the query string and stored,
                        ' so later requests without them in the URL still know the process and the
                        ' return submenu.
                        VariablesRF.Escribe(User.Identity.Name, "TipoProceso", Page.Request.QueryString.Get("TipoProceso"))
                        VariablesRF.Escribe(User.Identity.Name, "FormaSubMenu", Page.Request.QueryString.Get("FormaSubMenu"))
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                        ActivafrmSolicitaConjunto()
                    End If
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        VariablesRF = Nothing
        ' AsignaEstiloRF is applied to whichever form is active at the end of the load.
        AsignaEstiloRF(ActiveForm)

    End Sub

    ' " ***************************************************************
    '   Rutina que detecta el que se termino el tiempo de la vista
    '   Solo regresa a la pantalla de TimeOut
    ' " ***************************************************************
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        ' When the view state has expired, the page redirects to the timeout page instead of
        ' processing the postback.
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
