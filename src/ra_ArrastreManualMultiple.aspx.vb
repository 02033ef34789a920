' Runs a multi-step handheld flow: the user picks a warehouse location, then enters pallets or
' containers one after another to place there, confirming each placement before returning for the
' next. Progress is kept in per-user variables through VariablesRF_Class, keyed by
' User.Identity.Name (stored URL, FormaActual, IDBodega, IDRol, IDUbicacion, IDConjunto, location
' details), so postbacks and the error screen resume at the right form. Button handlers first
' check the stored form with _ValidaForma, then call helper steps that report failure by writing
' the shared lblErrorMsg label, which callers test before continuing or switching to frmError.
Imports System.Web.UI.MobileControls

Public Class ra_ArrastreManualMultiple
     Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms. 
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'Funcionalidad móvil de IntializeComponent
        InitializeComponent()
    End Sub

#End Region

    ' ---------------------------------------------------------------------------------------
    ' Protected MobilePanels
    ' ---------------------------------------------------------------------------------------
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    ''' <summary>
    ''' Each Panel holds the controls of its matching Form, and the methods below reach labels and
    ''' text boxes through Panel.Content.FindControl by ID; if a control ID in the markup changes,
    ''' FindControl returns Nothing and the following .Text access throws NullReferenceException.
    ''' </summary>
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionConjunto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    ''' <summary>
    ''' Snapshot of one location's fields, filled from either Ubicacion_Class or UbicaManual_Class
    ''' and then written field by field into the user's variables by _GuardaDatosUbicacion.
    ''' </summary>
    Protected Structure Localidad
        Dim IDUbicacion As Integer
        Dim IDNave As Integer
        Dim IDArea As Integer
        Dim IDSector As Integer
        Dim IDPasillo As String
        Dim IDLado As Integer
        Dim PosX As Integer
        Dim PosY As Integer
        Dim NombreUbicacion As String

        ''' <summary>
        ''' Resets every field to its type default (0 for the numbers, Nothing for the strings) so
        ''' no value from an earlier fill survives.
        ''' </summary>
        Sub Reinicia()
            IDUbicacion = Nothing
            IDNave = Nothing
            IDArea = Nothing
            IDSector = Nothing
            IDPasillo = Nothing
            IDLado = Nothing
            PosX = Nothing
            PosY = Nothing
            NombreUbicacion = Nothing
        End Sub

        ''' <summary>
        ''' CInt narrows IDUbicacion to Integer, so a location ID above Integer.MaxValue throws
        ''' OverflowException here instead of being stored.
        ''' </summary>
        Sub AsignaUbicacion(ByVal Ubicacion As Ubicacion_Class)
            IDUbicacion = CInt(Ubicacion.IDUbicacion)
            IDNave = Ubicacion.IDNave
            IDArea = Ubicacion.IDArea
            IDSector = Ubicacion.IDSector
            IDPasillo = Ubicacion.IDPasillo
            IDLado = Ubicacion.IDLado
            PosX = Ubicacion.PosX
            PosY = Ubicacion.PosY
            NombreUbicacion = Ubicacion.NombreUbicacion
        End Sub


        ''' <summary>
        ''' Same copy as AsignaUbicacion but from the manual assignment result, so both sources save
        ''' identical keys.
        ''' </summary>
        Sub AsignaUbicaManual(ByVal UbicaManual As UbicaManual_Class)
            IDUbicacion = CInt(UbicaManual.IDUbicacion)
            IDNave = UbicaManual.IDNave
            IDArea = UbicaManual.IDArea
            IDSector = UbicaManual.IDSector
            IDPasillo = UbicaManual.IDPasillo
            IDLado = UbicaManual.IDLado
            PosX = UbicaManual.PosX
            PosY = UbicaManual.PosY
            NombreUbicacion = UbicaManual.NombreUbicacion
        End Sub
    End Structure

    ' ---------------------------------------------------------------------------------------
    ' Funciones locales del control
    ' ---------------------------------------------------------------------------------------
    'Función que calcula el ID de la secuencia del menu
    Private Function cadenaDeFlujo() As String
        Dim cuenta As Double = 0
        Dim userparam As String = Nothing
        Dim ValueReq As String = Nothing
        Do
            userparam = Page.Request.Params.Keys.Item(CInt(cuenta))
            If InStr(userparam, "_ctl") = 1 Then
                ValueReq = ValueReq & userparam
            End If
            cuenta = cuenta + 1
        Loop Until (cuenta >= Page.Request.Params.Count) Or (userparam = "ASP.NET_SessionId")

        Return ValueReq
    End Function

    ' ---
    Private Sub _ConfirmaUbicacionConjunto()
        ' Confirms the placement of the current pallet or container: reserves it for confirmation,
        ' then confirms it with the user's role; on success it sets the flow back to pallet
        ' selection, otherwise it leaves the error text in lblErrorMsg for the caller to test.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubica As New ConfirmaUbica_Class

        Dim IDConjunto As String

        Dim IDRol As Long

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        IDRol = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"))

        ' The reservation must succeed before ConfirmaUbicacion runs; if it fails, nothing was
        ' reserved, so only the reservation error is shown and no release is attempted.
        Ubica.ApartaConjuntoParaConfirmaUbica(IDConjunto, User.Identity.Name)

        If Not Ubica.Err Then
            ''Se confirma la ubicación en conjunto_t
            Ubica.ConfirmaUbicacion(IDConjunto, User.Identity.Name, CInt(IDRol), Nothing)
            If Not Ubica.Err Then
                ' After a successful confirmation the user returns to frmSeleccionConjunto, which
                ' reloads the remaining capacity, so more pallets can be placed in the same stored
                ' IDUbicacion.
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                _ActivaForma("frmSeleccionConjunto")
            Else
                ' The confirmation error is read first and the release result is appended: if
                ' releasing succeeds it returns empty and only the confirmation error remains; if
                ' it fails both messages are joined.
                lblErrorMsg.Text = Ubica.ErrorStr & _RechazaConjuntoConfirma()
            End If
        Else
            lblErrorMsg.Text = Ubica.ErrorStr
        End If

        Ubica = Nothing
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _ConsultaUbicacion()
        ' Reached from the confirm-location button; after reading the stored IDs it continues
        ' straight into _ConfirmaUbicacionConjunto, which does the actual work and error
        ' reporting.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        Dim IDBodega As Long
        Dim IDUbicacion As Long

        IDBodega = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        IDUbicacion = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        _ConfirmaUbicacionConjunto()
    End Sub

    ' ---
    Private Sub _GuardaDatosUbicacion(ByVal _VariablesRF As VariablesRF_Class, ByVal _DatosUbicacion As Localidad)
        ' Creación de variables
        _VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", _DatosUbicacion.IDUbicacion)
        ' Each Localidad field is stored under a key of the same name; _CargaUbicacion reads these
        ' exact keys back, so a renamed key here must be renamed there too.
        _VariablesRF.Escribe(User.Identity.Name, "IDNave", _DatosUbicacion.IDNave)
        _VariablesRF.Escribe(User.Identity.Name, "IDArea", _DatosUbicacion.IDArea)
        _VariablesRF.Escribe(User.Identity.Name, "IDSector", _DatosUbicacion.IDSector)
        _VariablesRF.Escribe(User.Identity.Name, "IDPasillo", _DatosUbicacion.IDPasillo)
        _VariablesRF.Escribe(User.Identity.Name, "IDLado", _DatosUbicacion.IDLado)
        _VariablesRF.Escribe(User.Identity.Name, "PosX", _DatosUbicacion.PosX)
        _VariablesRF.Escribe(User.Identity.Name, "PosY", _DatosUbicacion.PosY)
        _VariablesRF.Escribe(User.Identity.Name, "NombreUbicacion", _DatosUbicacion.NombreUbicacion)
    End Sub

    ' ---
    Private Sub _ConfirmacionUbicacionConjunto()
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim _DatosUbicacion As Localidad

        Dim IDBodega As Long
        Dim IDUbicacion As Long

        IDBodega = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        IDUbicacion = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        Ubicacion.IDBodega = CInt(IDBodega)
        Ubicacion.IDUbicacion = IDUbicacion
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            _DatosUbicacion.Reinicia()
            _DatosUbicacion.AsignaUbicacion(Ubicacion)
            _GuardaDatosUbicacion(VariablesRF, _DatosUbicacion)
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
            _ActivaForma("frmConfirmaUbicacion")
        Else
            lblErrorMsg.Text = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _UbicacionConjunto()
        ' Asks UbicaManual_Class to assign the stored location to the stored pallet or container
        ' for this user, role and warehouse, then saves the resulting location details and moves
        ' the flow to frmConfirmaUbicacion.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim UbicaManual As New UbicaManual_Class
        Dim _DatosUbicacion As Localidad

        Dim IDConjunto As String
        Dim IDBodega As Long
        Dim IDRol As Long
        Dim IDUbicacion As Long

        IDBodega = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        IDRol = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDRol"))
        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        IDUbicacion = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        ' IDRol was read through CInt into a Long and is narrowed again with CInt for the call;
        ' both conversions throw if the stored value is empty or not numeric.
        UbicaManual.AsignaUbicacion(IDConjunto, User.Identity.Name, CInt(IDRol), IDBodega, IDUbicacion)
        If Not UbicaManual.Err Then
            _DatosUbicacion.Reinicia()
            _DatosUbicacion.AsignaUbicaManual(UbicaManual)
            _GuardaDatosUbicacion(VariablesRF, _DatosUbicacion)
            ' The move to frmConfirmaUbicacion happens only when nothing earlier in this request
            ' has written the error label.
            If lblErrorMsg.Text = Nothing Then
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                _ActivaForma("frmConfirmaUbicacion")
            Else
                lblErrorMsg.Text = UbicaManual.ErrorStr
            End If
        Else
            lblErrorMsg.Text = UbicaManual.ErrorStr
        End If

        UbicaManual = Nothing
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _ConsultaConfirmaUbicacionConjunto()
        ' Looks up the pallet's current location and, when it has none, assigns one before
        ' confirming. When _UbicacionConjunto succeeds it activates frmConfirmaUbicacion, but
        ' _ConfirmaUbicacionConjunto then activates frmSeleccionConjunto; the last ActiveForm
        ' assignment wins, so a successful run ends back on pallet selection.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubica As New Ubica_Class
        Dim IDConjunto As String

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        Ubica.ConsultaConjuntoParaUbica(IDConjunto)
        If Not Ubica.Err Then
            ' A returned IDUbicacion of 0 means the pallet has no location yet; any other value
            ' skips assignment and goes directly to confirmation.
            If Ubica.IDUbicacion = 0 Then
                _UbicacionConjunto()
            End If
            If lblErrorMsg.Text = Nothing Then
                _ConfirmaUbicacionConjunto()
            End If
        Else
            lblErrorMsg.Text = Ubica.ErrorStr
        End If

        Ubica = Nothing
    End Sub

    ' ---
    Private Function _RechazaConjunto() As String
        ' Releases the pallet's placement reservation and returns the resulting error text: empty
        ' on success, the release error otherwise. Callers append this to an existing message, so
        ' the label is overwritten here only after that message has been read.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubica As New Ubica_Class

        Dim IDConjunto As String

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        Ubica.RechazaConjuntoParaUbica(IDConjunto, User.Identity.Name)
        If Not Ubica.Err Then
            lblErrorMsg.Text = Nothing
        Else
            lblErrorMsg.Text = Ubica.ErrorStr
        End If
        Ubica = Nothing

        Return lblErrorMsg.Text
    End Function

    ' ---
    Private Function _RechazaConjuntoConfirma() As String
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Ubica As New ConfirmaUbica_Class
        Dim VariablesRF As New VariablesRF_Class

        Dim IDConjunto As String

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        Ubica.RechazaConjuntoParaConfirmaUbica(IDConjunto, User.Identity.Name)
        If Not Ubica.Err Then
            lblErrorMsg.Text = Nothing
        Else
            lblErrorMsg.Text = Ubica.ErrorStr
        End If
        Ubica = Nothing

        Return lblErrorMsg.Text
    End Function

    ' ---
    Private Sub _ApartaUbicacionConjunto(ByVal _Ubica As Ubica_Class)
        ' Reserves the stored pallet or container for placement through the Ubica_Class instance
        ' passed in, so its state stays with the caller; only a failure is reported, through
        ' lblErrorMsg.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim IDConjunto As String

        VariablesRF.SeleccionaProceso(User.Identity.Name, "IDConjunto")
        IDConjunto = VariablesRF.Valor
        _Ubica.ApartaConjuntoParaUbica(IDConjunto, User.Identity.Name)
        If _Ubica.Err Then
            lblErrorMsg.Text = _Ubica.ErrorStr
        End If
    End Sub

    ' ---
    Private Sub _ConsultaUbicacionConjunto()
        ' Checks whether the pallet already has a location. With none (0) it is reserved for
        ' placement; otherwise its existing location replaces the IDUbicacion the user entered
        ' earlier, and later steps work with that value.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubica As New Ubica_Class

        Dim IDConjunto As String

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        Ubica.ConsultaConjuntoParaUbica(IDConjunto)
        If Not Ubica.Err Then
            If Ubica.IDUbicacion = 0 Then
                _ApartaUbicacionConjunto(Ubica)
            Else
                VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", CStr(Ubica.IDUbicacion))
            End If
        Else
            lblErrorMsg.Text = Ubica.ErrorStr
        End If

        Ubica = Nothing
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _ConsultaConjunto()
        ' Accepts the entered ID as either a pallet (Conjunto key lookup) or a container;
        ' whichever lookup succeeds, the same ID goes on to _ConsultaUbicacionConjunto, and the
        ' fixed message appears only when both lookups fail.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Conjunto As New Conjunto_Class
        Dim Contenedor As New Contenedor_Class

        Dim IDConjunto As String

        IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
        Conjunto.IDConjunto = IDConjunto
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Conjunto.Err Then
            _ConsultaUbicacionConjunto()
        Else
            ' The pallet lookup failed, so the same text is retried as a container ID before
            ' giving up.
            Contenedor.IDContenedor = IDConjunto
            Contenedor.SeleccionaProceso()
            If Not Contenedor.Err Then
                _ConsultaUbicacionConjunto()
            Else
                lblErrorMsg.Text = "No existe ningún pallet o contenedor con la información indicada"
            End If
        End If

        Contenedor = Nothing
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Function _ValidaUbicacion() As Boolean
        ' Validates the typed location against the user's warehouse. On success the location ID is
        ' stored and FormaActual moves to pallet selection; on failure the reason goes to
        ' lblErrorMsg and False is returned. Blank input is rejected before any lookup.
        Dim txtIDUbicacion As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubica As New Ubicacion_Class
        Dim rtn As Boolean = False

        rtn = False
        If Not Trim(txtIDUbicacion.Text) = Nothing Then
            Ubica.IDUbicacion = CLng(txtIDUbicacion.Text)
            Ubica.IDBodega = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
            Ubica.SeleccionaProceso()
            If Not Ubica.Err Then
                rtn = True
                ' The trimmed text is stored instead of the converted number, so later CLng reads
                ' of IDUbicacion get the same digits the user typed.
                VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", Trim(txtIDUbicacion.Text))
                VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
            Else
                lblErrorMsg.Text = Ubica.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta la ubicacion"
        End If

        Ubica = Nothing
        VariablesRF = Nothing

        Return rtn
    End Function

    ' ---
    Private Function _ValidaConjunto() As Boolean
        ' Accepts any non-blank pallet or container ID and stores it trimmed; whether it exists is
        ' checked later by _ConsultaConjunto.
        Dim txtIDConjunto As TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim rtn As Boolean = False

        rtn = False
        If Not Trim(txtIDConjunto.Text) = Nothing Then
            rtn = True
            VariablesRF.Escribe(User.Identity.Name, "IDConjunto", Trim(txtIDConjunto.Text))
        Else
            lblErrorMsg.Text = "Falta el pallet o contenedor"
        End If

        VariablesRF = Nothing

        Return rtn
    End Function

    ' ---
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        ' Guards against browser back and forward: the posted form is accepted only when the
        ' user's stored URL is this page and the stored FormaActual equals the form that owns the
        ' pressed button. Either mismatch writes the out-of-sequence message and returns False.
        Dim VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' The stored URL belongs to another page, so no form here may run until the error screen
        ' sends the user back.
        If VariablesRF.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx" Then
            VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If Not _pantalla = VariablesRF.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Return False
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Return False
        End If

        VariablesRF = Nothing

        Return True
    End Function

    ' ---
    Private Sub _ErrorResume()
        ' Runs when the user accepts the error screen: inside this page it re-shows the form named
        ' by FormaActual, otherwise it redirects to whatever page the stored URL names.
        Dim VariablesRF As New VariablesRF_Class
        Dim AppPath As String = VariablesRF.ObtieneValor(User.Identity.Name, "URL")

        If AppPath = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx" Then
            VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(VariablesRF.Valor)
        Else
            RedirectToMobilePage(AppPath)
        End If

        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _MenuPrincipal()

        ' Deletes every stored variable of this user before leaving, so the next visit to the page
        ' starts with no FormaActual and goes through warehouse setup again.
        Dim Eliminar As New VariablesRF_Class

        Eliminar.IDUsuario = User.Identity.Name
        Eliminar.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ' ---
    Private Sub _CargaUbicacion()
        ' Fills the confirm-location labels from the keys written by _GuardaDatosUbicacion; each
        ' CInt or CLng throws if its stored value is missing or not numeric.
        Dim lblUbicacion As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblUbicacion"), Label)
        Dim lblArea As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblArea"), Label)
        Dim lblSector As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblXY"), Label)

        Dim lblNombreUbicacion As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim VariablesRF As New VariablesRF_Class
        Dim IDNave As Integer, IDArea As Integer, IDSector As Integer, IDPasillo As String, IDLado As Integer, PosX As Integer, PosY As Integer, IDUbicacion As Integer

        IDNave = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDNave"))
        IDArea = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDArea"))
        IDSector = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDSector"))
        IDPasillo = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDPasillo"))
        IDLado = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "IDLado"))
        PosX = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "PosX"))
        PosY = CInt(VariablesRF.ObtieneValor(User.Identity.Name, "PosY"))
        IDUbicacion = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))

        lblArea.Text = CStr(IDArea)
        lblSector.Text = CStr(IDSector)
        lblPasillo.Text = IDPasillo
        lblLado.Text = CStr(IDLado)
        ' Both coordinates share one label, for example PosX 4 and PosY 7 show as "4, 7".
        lblXY.Text = CStr(PosX) & ", " & CStr(PosY)
        lblUbicacion.Text = CStr(IDUbicacion)

        lblNombreUbicacion.Text = VariablesRF.ObtieneValor(User.Identity.Name, "NombreUbicacion")

        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub _ActivafrmConfirmaUbicacion()
        ' Clears every label first so no value from an earlier placement stays visible, then
        ' reloads them and falls back to the error form if the error label was set during loading.
        Dim lblUbicacion As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblUbicacion"), Label)
        Dim lblArea As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblArea"), Label)
        Dim lblSector As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblXY"), Label)
        Dim lblNombreUbicacion As Label = CType(PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)


        lblArea.Text = Nothing
        lblSector.Text = Nothing
        lblPasillo.Text = Nothing
        lblLado.Text = Nothing
        lblXY.Text = Nothing
        lblNombreUbicacion.Text = Nothing
        lblUbicacion.Text = Nothing

        lblErrorMsg.Text = Nothing

        _CargaUbicacion()

        ' The error label was cleared above, so any text here was written while loading the
        ' location.
        If lblErrorMsg.Text = Nothing Then
            ActiveForm = frmConfirmaUbicacion
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ' ---
    Private Sub _ActivafrmSeleccionUbicacion()
        ' Clears the typed location and any old error so the form always opens empty.
        Dim txtIDUbicacion As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        txtIDUbicacion.Text = Nothing
        lblErrorMsg.Text = Nothing

        ActiveForm = frmSeleccionUbicacion
    End Sub

    ' ---
    Private Sub _ActivafrmSeleccionConjunto()
        ' Looks up the stored location again to show how many pallets it can still take, then
        ' clears the pallet input and shows the form; a lookup failure leaves the message in
        ' lblErrorMsg for the caller to detect.
        Dim txtIDConjunto As TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblCapacidadDisponible As Label = CType(PanelSeleccionConjunto.Content.FindControl("lblCapacidadDisponible"), Label)
        Dim Ubicacion As New Ubicacion_Class
        Dim Conjunto As New Conjunto_Class
        Dim VariablesRF As New VariablesRF_Class

        Ubicacion.IDBodega = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega"))
        Ubicacion.IDUbicacion = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))
        Ubicacion.SeleccionaProceso()
        If Not Ubicacion.Err Then
            Conjunto.IDBodega = Ubicacion.IDBodega
            Conjunto.IDUbicacion = Ubicacion.IDUbicacion
            ' Remaining space is the location's capacity minus the pallets counted at that
            ' location and position, for example capacity 5 with 3 pallets counted shows "2"; the
            ' result can be negative if more pallets are counted than the capacity.
            lblCapacidadDisponible.Text = CStr(Ubicacion.Capacidad - Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet))
            lblErrorMsg.Text = Nothing
        Else
            lblErrorMsg.Text = Ubicacion.ErrorStr
        End If

        Ubicacion = Nothing
        Conjunto = Nothing
        VariablesRF = Nothing

        ' The form is shown even when the lookup failed; callers check lblErrorMsg afterwards and
        ' switch to frmError.
        txtIDConjunto.Text = Nothing

        ActiveForm = frmSeleccionConjunto
    End Sub

    ' ---
    Private Sub _ActivaForma(ByVal NombreForma As String)
        ' Central switch for showing forms: the three work forms run their own setup, frmMenu
        ' clears the user's variables and leaves the page, and the error and no-access forms are
        ' shown as they are. Any other name changes nothing, so ActiveForm keeps its current
        ' value.
        Select Case NombreForma
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmConfirmaUbicacion"
                _ActivafrmConfirmaUbicacion()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
        End Select
    End Sub

    ' ---
    Private Function _UsuarioBodega() As Boolean
        ' Stores the user's only warehouse and keeps the role in step between the session and the
        ' stored IDRol. Returns False with a message when the warehouse lookup fails, the user
        ' does not have exactly one warehouse, or no role can be recovered.
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        Dim UsuarioBodega As New UsuarioBodegaCompania_Class
        Dim ds As DataSet
        Dim IDUsuario As String
        Dim IDBodega As Long
        Dim rtn As Boolean = True

        IDUsuario = User.Identity.Name

        lblErrorMsg.Text = Nothing

        UsuarioBodega.IDUsuario = IDUsuario
        ds = UsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If UsuarioBodega.Err = False Then
            ' Exactly one warehouse row is required; any other count, including zero, takes the
            ' else branch with the configuration message.
            If ds.Tables(0).Rows.Count = 1 Then
                IDBodega = CType(ds.Tables(0).Rows.Item(0).Item("IDBodega"), Long)
                VariablesRF.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString)
                ' With no role in the session, the stored IDRol is loaded into it; with a session
                ' role, that value is written over the stored IDRol, so the session wins whenever
                ' both exist.
                If Session("Rol") = Nothing Then
                    VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If VariablesRF.Err = False Then
                        Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        rtn = False
                    End If
                Else
                    VariablesRF.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If
                If rtn = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                rtn = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            rtn = False
            lblErrorMsg.Text = UsuarioBodega.ErrorStr
        End If

        UsuarioBodega = Nothing
        VariablesRF = Nothing
        If Not ds Is Nothing Then
            ' Se limpia el objeto DataSet
            ds.Dispose()
            ds = Nothing
        End If

        Return rtn
    End Function

    'Nueva funcionalidad de validación de permisos por bodega y usuario
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        ' Checks through Seguridad_Class whether the user's session role may use this module and
        ' records the outcome as PermisoModulo SI or NO. When called with InicioProceso False, the
        ' denial text also asks the user to contact an administrator.
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim sec As New Seguridad_Class
        Dim rtn As Boolean = False
        Dim VariablesRF As New VariablesRF_Class

        If sec.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 32, 5) = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            ' The denial is stored as well as shown, so the outcome is kept with the user's other
            ' process variables.
            VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            VariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            rtn = True
        End If

        VariablesRF = Nothing

        Return rtn
    End Function

    ' ---
    Private Function _PickingDinamico() As Boolean
        ' Creación de variables
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        ' Makes sure the stored location serves as a fixed picking location for the pallet's
        ' product. If that lookup reports an error, the location is switched to SurtidoFijo and a
        ' new record is added; returns True only when the record already existed or was created,
        ' and otherwise leaves the reason in lblErrorMsg.
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim Ubicacion As New Ubicacion_Class
        Dim Conjunto As New Conjunto_Class

        Dim Disponible As Boolean = False

        Try
            Dim IDUbicacion As Long = CLng(VariablesRF.ObtieneValor(User.Identity.Name, "IDUbicacion"))

            Conjunto.IDConjunto = Trim(VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"))
            Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
            If Conjunto.Err = False Then
                PasilloSurtido.IDBodega = Conjunto.IDBodega
                PasilloSurtido.IDCompania = Conjunto.IDCompania
                PasilloSurtido.IDProducto = Conjunto.IDProducto
                PasilloSurtido.IDUbicacion = IDUbicacion
                PasilloSurtido.SeleccionaProceso()
                ' An error from SeleccionaProceso is taken to mean no record exists for this
                ' warehouse, company, product and location, and it starts creation; an existing
                ' record skips straight to True.
                If PasilloSurtido.Err = True Then

                    Ubicacion.IDBodega = Conjunto.IDBodega
                    Ubicacion.IDUbicacion = IDUbicacion
                    Ubicacion.SeleccionaProceso()
                    If Ubicacion.Err = False Then
                        Ubicacion.IDUsoUbicacion = UsoUbicacion.SurtidoFijo
                        Ubicacion.Modifica()
                        If Ubicacion.Err = False Then
                            PasilloSurtido.IDTipoReposicion = TipoReposicion.Caja
                            PasilloSurtido.Minimo = 1
                            PasilloSurtido.DisponibleSurtido = "SI"
                            ' A location priority of 0 is replaced by 1, so 0 gives 1 and 3 stays
                            ' 3.
                            PasilloSurtido.Prioridad = CInt(IIf(Ubicacion.PrioridadPS = 0, 1, Ubicacion.PrioridadPS))
                            ' The reorder point is one less than the capacity, for example
                            ' capacity 10 gives 9.
                            PasilloSurtido.Reordenar = Ubicacion.Capacidad - 1
                            PasilloSurtido.Agrega()
                            If PasilloSurtido.Err = False Then
                                Disponible = True
                            Else
                                lblErrorMsg.Text = PasilloSurtido.ErrorStr
                            End If
                        Else
                            lblErrorMsg.Text = Ubicacion.ErrorStr
                        End If
                    Else
                        lblErrorMsg.Text = Ubicacion.ErrorStr
                    End If

                Else
                    Disponible = True
                End If
            Else
                lblErrorMsg.Text = Conjunto.ErrorStr
            End If
        Catch ex As Exception
            ' Any exception inside, such as a failed conversion of a stored ID, becomes an error
            ' message, so the method returns False instead of throwing.
            lblErrorMsg.Text = ex.Message
        End Try
        VariablesRF = Nothing
        PasilloSurtido = Nothing
        Conjunto = Nothing

        Return Disponible
    End Function

    ' --------------------------------------------------------------------------------------- 

    ' ---------------------------------------------------------------------------------------
    ' Eventos locales del control
    ' ---------------------------------------------------------------------------------------

    ' ---
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaves the page for the submenu without deleting stored variables.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")

    End Sub

    'Si se presiona el botón Aceptar de un evento se regresa a la
    'pantalla en donde estaba el usaurio
    Public Sub cmdErrorAceptar_Click _
        (ByVal sender As Object, ByVal e As System.EventArgs)
        ' Returns to where the user was, using the stored URL and FormaActual rather than the form
        ' that was showing.
        _ErrorResume()
    End Sub

    ' ---
    Public Sub cmdAceptaConfirmaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        ' An empty error label after _ConsultaUbicacion means success; that call has already
        ' activated the next form.
        If _ValidaForma("frmConfirmaUbicacion") Then
            _ConsultaUbicacion()
            If lblErrorMsg.Text = Nothing Then
                ' No se hace nada
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtIDUbicacion As TextBox = CType(PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionUbicacion") Then
            ' Non-numeric input is rejected before _ValidaUbicacion, whose CLng would otherwise
            ' throw.
            If IsNumeric(Trim(txtIDUbicacion.Text)) Then
                If _ValidaUbicacion() Then
                    _ActivaForma("frmSeleccionConjunto")
                    ' Opening pallet selection reloads the location's capacity; if that lookup
                    ' fails, the error form replaces it.
                    If Not lblErrorMsg.Text = Nothing Then
                        _ActivaForma("frmError")
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    ' ---
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionUbicacion") Then
            ' frmMenu deletes all of the user's variables and redirects, so cancelling here
            ' abandons the whole process.
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    Public Sub cmdAceptaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim VariablesRF As New VariablesRF_Class

        ' The sequence is: store the ID, confirm it exists as a pallet or container and reserve it
        ' or take its location, ensure the picking record, then assign and confirm the location.
        If _ValidaForma("frmSeleccionConjunto") Then
            If _ValidaConjunto() Then
                _ConsultaConjunto()
                If Not lblErrorMsg.Text = Nothing Then
                    _ActivaForma("frmError")
                Else
                    ' A False result from _PickingDinamico ends the attempt, and the placement
                    ' reservation made during _ConsultaConjunto is released so the pallet is not
                    ' left reserved.
                    If _PickingDinamico() Then
                        _ConsultaConfirmaUbicacionConjunto()
                        If Not lblErrorMsg.Text = Nothing Then
                            ' The step's error is kept and the release result is appended, so a
                            ' failed release adds its message after the original one.
                            lblErrorMsg.Text = lblErrorMsg.Text & _RechazaConjunto()
                            _ActivaForma("frmError")
                        End If
                    Else
                        lblErrorMsg.Text = lblErrorMsg.Text & _RechazaConjunto()
                        _ActivaForma("frmError")
                    End If
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If

        VariablesRF = Nothing

    End Sub

    Public Sub cmdCancelaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionConjunto") Then
            ' Goes back one step: the flow returns to location selection and the pallet and
            ' location IDs are deleted so the next location starts clean.
            VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            VariablesRF.Elimina(User.Identity.Name, "IDConjunto")
            VariablesRF.Elimina(User.Identity.Name, "IDUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    ' ---
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Creación de variables
        Dim VariablesRF As New VariablesRF_Class

        ' Routing runs only on the first GET; postbacks are handled by the button events, which
        ' pick the form themselves.
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                If Not VariablesRF.Err And Not VariablesRF.Valor = Nothing Then
                    ' A stored URL naming another page means that process is unfinished, so the
                    ' user is sent back to it.
                    If Not VariablesRF.Valor = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx" Then
                        RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If
                VariablesRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualMultiple.aspx")
                VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' An existing FormaActual means this page's process was left half-way, so it
                ' resumes at that form instead of starting over.
                If Not VariablesRF.Err Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    ' A new process needs the single warehouse and the role first; on failure
                    ' FormaActual is set to frmMenu so accepting the error clears the variables
                    ' and leaves.
                    If _UsuarioBodega() Then
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                        _ActivaForma("frmSeleccionUbicacion")
                    Else
                        VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        VariablesRF = Nothing

        ' Runs on every request, postbacks included, so whichever form was just activated is
        ' passed to AsignaEstiloRF before rendering.
        Dim _ActiveForm As System.Web.UI.MobileControls.Form = ActiveForm
        AsignaEstiloRF(_ActiveForm)
        ActiveForm = _ActiveForm
    End Sub

    ' ---
    'Funcionalidad para TimeOut
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        ' An expired view state sends the user to the timeout page instead of processing the stale
        ' postback.
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
    ' --------------------------------------------------------------------------------------- 


    Private Enum UsoUbicacion As Integer
        ''' <summary>
        ''' Value written into Ubicacion.IDUsoUbicacion when _PickingDinamico turns a location into
        ''' a fixed picking location.
        ''' </summary>
        SurtidoFijo = 2
    End Enum

    Private Enum TipoReposicion As Integer
        ''' <summary>
        ''' Caja is the replenishment type _PickingDinamico gives to new picking records.
        ''' </summary>
        Caja = 2
        Pieza = 3
    End Enum

End Class
