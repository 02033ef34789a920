' Runs a mobile page for moving a pallet or container to a location. The user scans the pallet or
' container ID, then either types a destination location or confirms the location already tied to
' it. Progress is kept in a per-user store (VariablesRF_Class, keyed by Identity.Name) under keys
' such as "URL", "FormaActual", "IDConjunto" and "IDUbicacion", so each request can rebuild where
' the user is. Page_Load reopens the form recorded under FormaActual. Each button handler first
' checks through _ValidaForma that the posting form is that recorded form. Steps report failure by
' putting text in lblErrorMsg on PanelError, and callers check that label afterwards to decide
' whether to show frmError.
Imports System.Web.UI.WebControls

''' <summary>
''' The class declares no fields of its own; everything that must survive between requests is
''' written to the per-user store, and the forms and panels are reached through FindControl on each
''' request.
''' </summary>
Public Class ra_ArrastreManual
    Inherits System.Web.UI.MobileControls.MobilePage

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
    ''' Builds one string by joining the names of the request parameters whose key starts with
    ''' "_ctl". It walks Request.Params in order and stops after it reads the key
    ''' "ASP.NET_SessionId" or reaches the end. Keys "_ctl0", "x" and "_ctl1:txt" give
    ''' "_ctl0_ctl1:txt", and the result is Nothing when no key matches. The body runs once before
    ''' the condition is tested, so index 0 is always read.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim Contador As Double
        Dim SesID As String
        Dim CadenaDeControles As String


        Contador = 0
        CadenaDeControles = Nothing
        Do
            SesID = Me.Page.Request.Params.Keys(Contador)
            ' InStr returns 1 only when the key begins with "_ctl", and 0 when the text does not
            ' occur at all.
            If InStr(SesID, "_ctl") = 1 Then
                CadenaDeControles = CadenaDeControles + SesID
            End If
            Contador = Contador + 1
        Loop While Contador < Me.Page.Request.Params.Count And SesID <> "ASP.NET_SessionId"
        Return CadenaDeControles
    End Function

    'Si el conjunto se cancela despues de que se ingresó la ubicacion
    Private Function _RechazaConjuntoConfirma() As String
        ' Releases, through ConfirmaUbica_Class, the reservation on the stored pallet or container
        ' made for confirmation. It sets lblErrorMsg to Nothing on success or to the error text on
        ' failure, and returns that same label text, so callers can test or join it.
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim lsIDConjunto As String
        Dim _ConfirmaUbica As New ConfirmaUbica_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _ConfirmaUbica.RechazaConjuntoParaConfirmaUbica(lsIDConjunto, Me.User.Identity.Name)
        If _ConfirmaUbica.Err = False Then
            lblErrorMsg.Text = Nothing
        Else
            lblErrorMsg.Text = _ConfirmaUbica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _ConfirmaUbica = Nothing
        '-- Libera variables de memoria
        Return lblErrorMsg.Text
    End Function

    ''' <summary>
    ''' Confirms the location in two steps: ApartaConjuntoParaConfirmaUbica reserves the pallet or
    ''' container, then ConfirmaUbicacion records it with the stored role. On success the user
    ''' returns to the scan form, ready for the next pallet or container. When the confirmation
    ''' fails after the reservation succeeded, the reservation is released so it is not left held.
    ''' </summary>
    Private Sub _ConfirmaUbicacionConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _ConfirmaUbica As New ConfirmaUbica_Class
        Dim lsIDConjunto As String
        Dim llIDRol As Long

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        llIDRol = CInt(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        _ConfirmaUbica.ApartaConjuntoParaConfirmaUbica(lsIDConjunto, Me.User.Identity.Name)
        If _ConfirmaUbica.Err = False Then
            Dim _ConfirmaUbicaCambioEstatus As New ConfirmaUbica_Class
            _ConfirmaUbica.ConfirmaUbicacion(lsIDConjunto, Me.User.Identity.Name, llIDRol, 0)
            If _ConfirmaUbica.Err = False Then
                ' FormaActual is written before the form switch so that the next postback's
                ' _ValidaForma accepts frmSeleccionConjunto as the expected form.
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                Call _ActivaForma("frmSeleccionConjunto")
            Else
                ' _RechazaConjuntoConfirma runs while this expression is evaluated and writes the
                ' label itself; this assignment then overwrites it with both texts joined. With
                ' confirm error "A" and release error "B" the label becomes "AB"; if the release
                ' succeeds it returns Nothing and the label is just "A".
                lblErrorMsg.Text = _ConfirmaUbica.ErrorStr & _RechazaConjuntoConfirma()
                '-- Regresa mensaje de error
            End If
        Else
            lblErrorMsg.Text = _ConfirmaUbica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _ConfirmaUbica = Nothing
        '-- Libera variables de memoria
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Reads the stored warehouse and location into locals, then runs the confirmation, which reads
    ''' the pallet or container and the role from the store on its own.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim llIDUbicacion As Long
        Dim llIDBodega As Long

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        llIDBodega = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        llIDUbicacion = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        Call _ConfirmaUbicacionConjunto()

    End Sub

    'Estructura que almacena los datos de la ubicacion destino
    '----------------------------------------------------------
    Protected Structure Localidad
        ''' <summary>
        ''' As a Structure it is a value type, so each Localidad passed ByVal to
        ''' _GuardaDatosUbicacion is a copy. It lets location data from Ubicacion_Class and from
        ''' UbicaManual_Class be saved by one routine.
        ''' </summary>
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
        ''' Assigning Nothing gives the default of each field type: 0 for the Integer fields and a
        ''' null reference for IDPasillo and NombreUbicacion.
        ''' </summary>
        Public Sub Reinicia()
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
        ''' Copies all nine fields from an already loaded Ubicacion_Class, so the caller must run
        ''' its lookup first and check Err.
        ''' </summary>
        Public Sub AsignaUbicacion(ByVal Ubicacion As Ubicacion_Class)
            IDUbicacion = Ubicacion.IDUbicacion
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
        ''' Same field mapping as AsignaUbicacion, but taken from the result of
        ''' UbicaManual_Class.AsignaUbicacion.
        ''' </summary>
        Public Sub AsignaUbicaManual(ByVal UbicaManual As UbicaManual_Class)
            IDUbicacion = UbicaManual.IDUbicacion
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


    ''' <summary>
    ''' Writes the nine location fields to the user's store, one key each. _CargaUbicacion reads
    ''' these same key names on a later request to fill the confirmation screen, so a key renamed
    ''' here must be renamed there too.
    ''' </summary>
    Private Sub _GuardaDatosUbicacion(ByVal _VariablesRF As VariablesRF_Class, ByVal _DatosUbicacion As Localidad)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", _DatosUbicacion.IDUbicacion)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDNave", _DatosUbicacion.IDNave)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDArea", _DatosUbicacion.IDArea)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDSector", _DatosUbicacion.IDSector)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDPasillo", _DatosUbicacion.IDPasillo)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDLado", _DatosUbicacion.IDLado)
        _VariablesRF.Escribe(Me.User.Identity.Name, "PosX", _DatosUbicacion.PosX)
        _VariablesRF.Escribe(Me.User.Identity.Name, "PosY", _DatosUbicacion.PosY)
        _VariablesRF.Escribe(Me.User.Identity.Name, "NombreUbicacion", _DatosUbicacion.NombreUbicacion)
    End Sub

    ''' <summary>
    ''' Loads the location already tied to the pallet or container and moves to the confirmation
    ''' form. It reads IDBodega and IDUbicacion from the store, not from parameters, so callers must
    ''' write IDUbicacion first. _ConsultaUbicacionConjunto does this right before calling, and on
    ''' the typed-location path _ValidaUbicacion has stored the user's entry.
    ''' </summary>
    Private Sub _ConfirmacionUbicacionConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _DatosUbicacion As Localidad
        Dim llIDBodega As Long
        Dim llIDUbicacion As Long

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        llIDBodega = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        llIDUbicacion = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _Ubicacion.IDBodega = llIDBodega
        _Ubicacion.IDUbicacion = llIDUbicacion
        ' SeleccionaProceso fills _Ubicacion from the warehouse and location set just above; Err
        ' and ErrorStr report the outcome.
        _Ubicacion.SeleccionaProceso()
        If _Ubicacion.Err = False Then
            _DatosUbicacion.Reinicia()
            _DatosUbicacion.AsignaUbicacion(_Ubicacion)
            Call _GuardaDatosUbicacion(_VariablesRF, _DatosUbicacion)
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
            Call _ActivaForma("frmConfirmaUbicacion")
        Else
            lblErrorMsg.Text = _Ubicacion.ErrorStr
            '-- Regresa mensaje de error
        End If

        _Ubicacion = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Assigns the typed location to the pallet or container when none is tied to it yet. The
    ''' stored ID, user, role, warehouse and location go to UbicaManual_Class.AsignaUbicacion, and
    ''' its returned location details are saved for the confirmation screen.
    ''' </summary>
    Private Sub _UbicacionConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UbicaManual As New UbicaManual_Class
        Dim _DatosUbicacion As Localidad
        Dim lsIDConjunto As String
        Dim llIDBodega As Long
        Dim llIDUbicacion As Long
        Dim llIDRol As Long

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        llIDBodega = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        llIDRol = CInt(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        llIDUbicacion = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _UbicaManual.AsignaUbicacion(lsIDConjunto, Me.User.Identity.Name, llIDRol, llIDBodega, llIDUbicacion)
        If _UbicaManual.Err = False Then
            _DatosUbicacion.Reinicia()
            _DatosUbicacion.AsignaUbicaManual(_UbicaManual)
            Call _GuardaDatosUbicacion(_VariablesRF, _DatosUbicacion)
            ' The label is read here as earlier steps of this request left it. Only when it is
            ' empty does the form move to confirmation; otherwise its text is replaced by
            ' UbicaManual's ErrorStr and the current form stays.
            If lblErrorMsg.Text = Nothing Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                Call _ActivaForma("frmConfirmaUbicacion")
            Else
                lblErrorMsg.Text = _UbicaManual.ErrorStr
                '-- Regresa mensaje de error
            End If
        Else
            lblErrorMsg.Text = _UbicaManual.ErrorStr
            '-- Regresa mensaje de error
        End If
        _UbicaManual = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Runs after the user typed a location. It looks up the pallet or container again. When no
    ''' location is tied to it (IDUbicacion compares equal to Nothing), the typed one is assigned;
    ''' otherwise the existing one is loaded for confirmation.
    ''' </summary>
    Private Sub _ConsultaConfirmaUbicacionConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubica As New Ubica_Class
        Dim lsIDConjunto As String

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _Ubica.ConsultaConjuntoParaUbica(lsIDConjunto)
        If _Ubica.Err = False Then
            If _Ubica.IDUbicacion = Nothing Then
                Call _UbicacionConjunto()
            Else
                Call _ConfirmacionUbicacionConjunto()
            End If
        Else
            lblErrorMsg.Text = _Ubica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _Ubica = Nothing
    End Sub

    'Si el conjunto se cancela despues de que se ingresó la ubicacion
    Private Function _RechazaConjunto() As String
        ' Undoes, through Ubica_Class, the reservation taken by _ApartaUbicacionConjunto when the
        ' user cancels on the location form. Like _RechazaConjuntoConfirma, it writes lblErrorMsg
        ' and returns its text, which is Nothing on success.
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim lsIDConjunto As String
        Dim _Ubica As New Ubica_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _Ubica.RechazaConjuntoParaUbica(lsIDConjunto, Me.User.Identity.Name)
        If _Ubica.Err = False Then
            lblErrorMsg.Text = Nothing
        Else
            lblErrorMsg.Text = _Ubica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _Ubica = Nothing
        '-- Libera variables de memoria
        Return lblErrorMsg.Text
    End Function

    ''' <summary>
    ''' Reserves the pallet or container for location entry on the same Ubica_Class instance the
    ''' caller just queried. On success it records and shows frmSeleccionUbicacion. IDConjunto is
    ''' read through SeleccionaProceso and Valor and is used as stored, without Trim.
    ''' </summary>
    Private Sub _ApartaUbicacionConjunto(ByVal _Ubica As Ubica_Class)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim lsIDConjunto As String

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDConjunto")
        lsIDConjunto = _VariablesRF.Valor
        _Ubica.ApartaConjuntoParaUbica(lsIDConjunto, Me.User.Identity.Name)
        If _Ubica.Err = False Then
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            Call _ActivaForma("frmSeleccionUbicacion")
        Else
            lblErrorMsg.Text = _Ubica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _VariablesRF = Nothing
        '-- Libera variables de memoria
    End Sub

    ''' <summary>
    ''' Picks the step after a valid scan. With no location tied to it, the pallet or container is
    ''' reserved and the user is asked for one. With a location, that location is stored and loaded
    ''' for confirmation.
    ''' </summary>
    Private Sub _ConsultaUbicacionConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubica As New Ubica_Class
        Dim lsIDConjunto As String

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _Ubica.ConsultaConjuntoParaUbica(lsIDConjunto)
        If _Ubica.Err = False Then
            If _Ubica.IDUbicacion = Nothing Then
                Call _ApartaUbicacionConjunto(_Ubica)
            Else
                ' _ConfirmacionUbicacionConjunto reads IDUbicacion from the store, so it must be
                ' written before the call.
                _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", _Ubica.IDUbicacion)
                Call _ConfirmacionUbicacionConjunto()
            End If
        Else
            lblErrorMsg.Text = _Ubica.ErrorStr
            '-- Regresa mensaje de error
        End If

        _Ubica = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' The scanned ID is tried first as a pallet (Conjunto_Class by key) and then, if that lookup
    ''' reports Err, as a container with the same ID. Either match leads to the same
    ''' _ConsultaUbicacionConjunto flow. Any error from the pallet lookup falls through to the
    ''' container lookup, and the "not found" message is set only when both fail.
    ''' </summary>
    Private Sub _ConsultaConjunto()
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _Contenedor As New Contenedor_Class
        Dim lsIDConjunto As String

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsIDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _Conjunto.IDConjunto = lsIDConjunto
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If _Conjunto.Err = False Then
            Call _ConsultaUbicacionConjunto()
        Else
            _Contenedor.IDContenedor = lsIDConjunto
            _Contenedor.SeleccionaProceso()
            If _Contenedor.Err = False Then
                Call _ConsultaUbicacionConjunto()
            Else
                lblErrorMsg.Text = "No existe ningún pallet o contenedor con la información indicada"
                '-- Regresa mensaje
            End If
        End If


        _Contenedor = Nothing
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Accepts any non-blank entry and stores its trimmed text as IDUbicacion; the caller has
    ''' already checked that it is numeric. A blank entry of "   " trims to "", which compares equal
    ''' to Nothing in VB, so it gets the missing-location message.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtIDUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim llValido As Boolean = False

        txtIDUbicacion = Me.PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        llValido = False
        If Trim(txtIDUbicacion.Text) <> Nothing Then
            llValido = True
            _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", Trim(txtIDUbicacion.Text))
        Else
            lblErrorMsg.Text = "Falta la ubicacion"
            '-- Regresa mensaje
        End If

        _VariablesRF = Nothing
        '-- Libera variables de memoria
        Return llValido
    End Function

    ''' <summary>
    ''' Same blank check for the scanned pallet or container. The trimmed value stored as IDConjunto
    ''' is what every later step reads back.
    ''' </summary>
    Private Function _ValidaConjunto() As Boolean
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim llValido As Boolean = False

        txtIDConjunto = Me.PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        llValido = False
        If Trim(txtIDConjunto.Text) <> Nothing Then
            llValido = True
            _VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", Trim(txtIDConjunto.Text))
        Else
            lblErrorMsg.Text = "Falta el pallet o contenedor"
            '-- Regresa mensaje
        End If

        _VariablesRF = Nothing
        '-- Libera variables de memoria
        Return llValido
    End Function

    ''' <summary>
    ''' Rejects a post from a form other than the one the process expects, such as one reached with
    ''' the browser's back button. Both the user's stored URL must be this page and FormaActual must
    ''' equal _pantalla. With FormaActual "frmConfirmaUbicacion", a post from frmSeleccionConjunto
    ''' returns False and sets the out-of-sequence message. Callers then show frmError, whose button
    ''' calls _ErrorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim llValido As Boolean

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        If _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManual.aspx" Then
            _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> _VariablesRF.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                llValido = False
            Else
                llValido = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            llValido = False
        End If
        _VariablesRF = Nothing

        Return llValido
    End Function

    ''' <summary>
    ''' Returns the user to the recorded state after an error is acknowledged. If the stored URL is
    ''' this page, the form in FormaActual is reopened; otherwise the user is redirected to the
    ''' stored URL. When FormaActual is "frmMenu", which Page_Load writes when the warehouse check
    ''' fails, this clears the store and returns to the menu.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim _VariablesRF As New VariablesRF_Class
        Dim lsForma As String
        lsForma = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")

        If lsForma = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManual.aspx" Then
            _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            Call _ActivaForma(_VariablesRF.Valor)
        Else
            Me.RedirectToMobilePage(lsForma)
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable of the user, so the next visit starts as a new process in
    ''' Page_Load, with no FormaActual and no URL. It then goes to the submenu.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim _Variables As New VariablesRF_Class

        _Variables.IDUsuario = Me.User.Identity.Name
        _Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Fills the confirmation panel from the keys written by _GuardaDatosUbicacion. Position is
    ''' shown as "x, y", so PosX 3 and PosY 7 display as "3, 7".
    ''' </summary>
    Private Sub _CargaUbicacion()
        Dim lblUbicacion As System.Web.UI.MobileControls.Label
        Dim lblArea As System.Web.UI.MobileControls.Label
        Dim lblSector As System.Web.UI.MobileControls.Label
        Dim lblPasillo As System.Web.UI.MobileControls.Label
        Dim lblLado As System.Web.UI.MobileControls.Label
        Dim lblXY As System.Web.UI.MobileControls.Label
        Dim lblNombreUbicacion As System.Web.UI.MobileControls.Label
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim llIDUbicacion As Integer

        lblUbicacion = Me.PanelConfirmaUbicacion.Content.FindControl("lblUbicacion")
        lblArea = Me.PanelConfirmaUbicacion.Content.FindControl("lblArea")
        lblSector = Me.PanelConfirmaUbicacion.Content.FindControl("lblSector")
        lblPasillo = Me.PanelConfirmaUbicacion.Content.FindControl("lblPasillo")
        lblLado = Me.PanelConfirmaUbicacion.Content.FindControl("lblLado")
        lblXY = Me.PanelConfirmaUbicacion.Content.FindControl("lblXY")
        lblNombreUbicacion = Me.PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        Dim _IDNave As Integer
        Dim _IDArea As Integer
        Dim _IDSector As Integer
        Dim lsPasillo As String
        Dim _IDLado As Integer
        Dim _PosX As Integer
        Dim _PosY As Integer

        _IDNave = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDNave")
        _IDArea = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArea")
        _IDSector = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDSector")
        lsPasillo = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDPasillo"))
        _IDLado = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDLado")
        _PosX = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosX")
        _PosY = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosY")
        llIDUbicacion = CLng(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))

        lblArea.Text = _IDArea
        lblSector.Text = _IDSector
        lblPasillo.Text = lsPasillo
        lblLado.Text = _IDLado
        lblXY.Text = _PosX & ", " & _PosY
        lblUbicacion.Text = llIDUbicacion
        lblNombreUbicacion.Text = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion")

        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Clears every confirmation label and the error label, then loads the location. The form is
    ''' shown only if the error label is still empty after the load; otherwise the error form is
    ''' shown.
    ''' </summary>
    Private Sub _ActivafrmConfirmaUbicacion()
        Dim lblUbicacion As System.Web.UI.MobileControls.Label
        Dim lblArea As System.Web.UI.MobileControls.Label
        Dim lblSector As System.Web.UI.MobileControls.Label
        Dim lblPasillo As System.Web.UI.MobileControls.Label
        Dim lblLado As System.Web.UI.MobileControls.Label
        Dim lblXY As System.Web.UI.MobileControls.Label
        Dim lblNombreUbicacion As System.Web.UI.MobileControls.Label
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblUbicacion = Me.PanelConfirmaUbicacion.Content.FindControl("lblUbicacion")
        lblArea = Me.PanelConfirmaUbicacion.Content.FindControl("lblArea")
        lblSector = Me.PanelConfirmaUbicacion.Content.FindControl("lblSector")
        lblPasillo = Me.PanelConfirmaUbicacion.Content.FindControl("lblPasillo")
        lblLado = Me.PanelConfirmaUbicacion.Content.FindControl("lblLado")
        lblXY = Me.PanelConfirmaUbicacion.Content.FindControl("lblXY")
        lblNombreUbicacion = Me.PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lblArea.Text = Nothing
        lblSector.Text = Nothing
        lblPasillo.Text = Nothing
        lblLado.Text = Nothing
        lblXY.Text = Nothing
        lblNombreUbicacion.Text = Nothing
        lblUbicacion.Text = Nothing
        lblErrorMsg.Text = Nothing
        Call _CargaUbicacion()
        ' Because the error label was cleared above, this check sees only text set during the
        ' load.
        If lblErrorMsg.Text = Nothing Then
            ActiveForm = frmConfirmaUbicacion
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Empties the location box and the error label so the form opens blank each time it is
    ''' reached.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtIDUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        txtIDUbicacion = Me.PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        txtIDUbicacion.Text = Nothing
        lblErrorMsg.Text = Nothing
        ActiveForm = frmSeleccionUbicacion
    End Sub


    ''' <summary>
    ''' Empties the scan box and the error label so each new pallet or container starts from a blank
    ''' form.
    ''' </summary>
    Private Sub _ActivafrmSeleccionConjunto()
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        txtIDConjunto = Me.PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        txtIDConjunto.Text = Nothing
        lblErrorMsg.Text = Nothing
        ActiveForm = frmSeleccionConjunto
    End Sub

    ''' <summary>
    ''' Opens a form by the name kept in FormaActual. A name that matches no Case, including an
    ''' empty one, leaves ActiveForm unchanged. "frmMenu" does not open a form: it clears the user's
    ''' store and redirects.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Dim lsNombreForma As String = NombreForma

        Select Case lsNombreForma
            Case "frmSeleccionConjunto" : Call _ActivafrmSeleccionConjunto()
            Case "frmSeleccionUbicacion" : Call _ActivafrmSeleccionUbicacion()
            Case "frmConfirmaUbicacion" : Call _ActivafrmConfirmaUbicacion()
            Case "frmMenu" : Call _MenuPrincipal()
            Case "frmError" : ActiveForm = frmError
            Case "frmNoAcceso" : ActiveForm = frmNoAcceso
        End Select
    End Sub

    ''' <summary>
    ''' Requires the user to be linked to exactly one warehouse, and stores its ID as IDBodega. Any
    ''' row count other than one, including zero, takes the "more than one" branch. It also keeps
    ''' the role in sync: if Session("Rol") is empty, it is restored from the stored IDRol, and a
    ''' failed read is reported as a session error; if the session has it, it is written to the
    ''' store.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UsuarioBodegaRF As New UsuarioBodegaCompania_Class
        Dim lsCodigoUsuario As String
        Dim llValido As Boolean = True
        Dim _Datos As DataSet

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        lsCodigoUsuario = Me.User.Identity.Name
        lblErrorMsg.Text = Nothing
        _UsuarioBodegaRF.IDUsuario = lsCodigoUsuario

        _Datos = _UsuarioBodegaRF.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If _UsuarioBodegaRF.Err = False Then
            If _Datos.Tables(0).Rows.Count = 1 Then
                Dim llIDBodega As Long

                llIDBodega = _Datos.Tables(0).Rows(0).Item("IDBodega")
                _VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", llIDBodega.ToString)

                If Me.Session("Rol") = Nothing Then
                    _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If _VariablesRF.Err = False Then
                        Me.Session("Rol") = CLng(_VariablesRF.Valor)
                    Else
                        llValido = False
                    End If
                Else
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If
                If llValido = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                llValido = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            llValido = False
            lblErrorMsg.Text = _UsuarioBodegaRF.ErrorStr
        End If

        _UsuarioBodegaRF = Nothing
        _VariablesRF = Nothing
        ' The DataSet is disposed only when Selecciona returned one.
        If _Datos IsNot Nothing Then
            _Datos.Dispose()
            _Datos = Nothing
        End If
        Return llValido
    End Function

    ''' <summary>
    ''' Asks Seguridad_Class.Valida whether the user and session role may use this module, with
    ''' fixed arguments, and records the answer as PermisoModulo "SI" or "NO". Page_Load, the only
    ''' caller here, passes True, so the longer message about an unfinished process is not built on
    ''' that path.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label
        Dim _Seguridad As New Seguridad_Class
        Dim _Variables As New VariablesRF_Class
        Dim llValido As Boolean = False

        lblMsgAcceso = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")

        If _Seguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 32, 5) = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            _Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            _Variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            llValido = True
        End If

        _Variables = Nothing
        Return llValido
    End Function

    ''' <summary>
    ''' Returns to the submenu without clearing the user's stored variables, unlike _MenuPrincipal.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call _ErrorResume()
    End Sub

    ''' <summary>
    ''' On success _ConfirmaUbicacionConjunto has already switched to the scan form, so only
    ''' leftover text in the error label sends the user to frmError.
    ''' </summary>
    Public Sub cmdAceptaConfirmaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        If _ValidaForma("frmConfirmaUbicacion") = True Then
            Call _ConsultaUbicacion()
            If lblErrorMsg.Text <> Nothing Then
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: expected form, numeric entry, non-blank entry stored, then lookup.
    ''' IsNumeric of an empty string is False, so a blank entry gets the numeric message here before
    ''' _ValidaUbicacion's blank check is reached; "12A" fails the same way.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtIDUbicacion As System.Web.UI.MobileControls.TextBox
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class

        txtIDUbicacion = Me.PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSeleccionUbicacion") = True Then
            If IsNumeric(Trim(txtIDUbicacion.Text)) = True Then
                If _ValidaUbicacion() = True Then
                    Call _ConsultaConfirmaUbicacionConjunto()
                    If lblErrorMsg.Text <> Nothing Then
                        Call _ActivaForma("frmError")
                    End If
                Else
                    Call _ActivaForma("frmError")
                End If
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Cancelling on the location form releases the reservation first, and the user returns to the
    ''' scan form only if that release reports no error.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        If _ValidaForma("frmSeleccionUbicacion") = True Then
            lblErrorMsg.Text = _RechazaConjunto()
            If lblErrorMsg.Text = Nothing Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                Call _ActivaForma("frmSeleccionConjunto")
            Else
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Validates and stores the scanned ID, then looks it up. The lookup chain switches forms
    ''' itself on success, so only error text leads to frmError.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label
        Dim _VariablesRF As New VariablesRF_Class

        lblErrorMsg = Me.PanelError.Content.FindControl("lblErrorMsg")

        If _ValidaForma("frmSeleccionConjunto") = True Then
            If _ValidaConjunto() = True Then
                Call _ConsultaConjunto()
                If lblErrorMsg.Text <> Nothing Then
                    Call _ActivaForma("frmError")
                End If
            Else
                Call _ActivaForma("frmError")
            End If
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Leaving from the scan form goes through "frmMenu", which clears all stored variables of the
    ''' user.
    ''' </summary>
    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionConjunto") = True Then
            Call _ActivaForma("frmMenu")
        Else
            Call _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Work here runs only on the first request, not on postbacks. After the permission check, a
    ''' stored URL pointing to another page sends the user back to that unfinished process. The URL
    ''' is then claimed for this page. A stored FormaActual resumes that form. Without one, a new
    ''' process starts: the warehouse check leads either to the scan form or to frmError with
    ''' FormaActual "frmMenu", so acknowledging the error goes to the menu.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _VariablesRF As New VariablesRF_Class
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) = True Then
                _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' An empty stored URL means no unfinished process, so the user stays on this page.
                If _VariablesRF.Err = False And _VariablesRF.Valor <> Nothing Then
                    If _VariablesRF.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManual.aspx" Then
                        Me.RedirectToMobilePage(_VariablesRF.Valor)
                    End If
                End If
                _VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManual.aspx")

                _VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' Err False means a FormaActual value exists, so the user is resuming a process on
                ' this page.
                If _VariablesRF.Err = False Then
                    Call _ActivaForma(_VariablesRF.Valor)
                Else
                    If _UsuarioBodega() = False Then
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        Call _ActivaForma("frmError")
                    Else
                        _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                        Call _ActivaForma("frmSeleccionConjunto")
                    End If
                End If
            Else
                Call _ActivaForma("frmNoAcceso")
            End If
        End If
        _VariablesRF = Nothing

        '-- Coloca el formato a la forma.
        Call GeneralRF_Module.AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Runs when the page's saved view state can no longer be restored. The user is sent to the
    ''' timeout page instead of continuing with lost form state.
    ''' </summary>
    Protected Overloads Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
