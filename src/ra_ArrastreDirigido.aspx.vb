' Drives a mobile screen sequence for pallets and containers awaiting arrastre: choose a dock,
' reserve an equipment unit, scan a pallet, then scan its assigned location to confirm it. Each
' step keeps its state in per-user variables through VariablesRF_Class, keyed by
' User.Identity.Name. The main keys are URL and FormaActual, which name the page and form the user
' must be on. Button handlers first check that state with _ValidaForma and then call lookup
' helpers. Those helpers report failure only by writing lblErrorMsg on the error panel. A
' non-empty message sends the user to frmError, whose accept button resumes the stored form.
Imports System.Web.UI.MobileControls

Public Class ra_ArrastreDirigido
    Inherits System.Web.UI.MobileControls.MobilePage
#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Each screen is a mobile Form holding a Panel. The helpers reach a panel's controls through
    ''' Panel.Content.FindControl by id, so a control id changed in the markup must be changed in
    ''' those FindControl strings too. PanelError's lblErrorMsg is shared by every step as the one
    ''' error channel.
    ''' </summary>
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionAnden As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionAnden As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionEquipo As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionEquipo As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionConjunto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

#End Region
    ''' <summary>
    ''' These values are assigned to Conjunto_Class.IDTipoTarea as task-type ids, so they must equal
    ''' the ids the data layer uses. The first is searched for new pallets to drag, the second for
    ''' pallets already dragged whose location waits for confirmation.
    ''' </summary>
    Private Enum TipoTarea
        PorAsignarUbicacion = 2
        PorConfirmarUbicacion = 3
    End Enum
    ''' <summary>
    ''' This is the only task state the page filters on when suggesting a pallet. The value is
    ''' written into Conjunto_Class.IDEstadoTarea as is.
    ''' </summary>
    Private Enum EstadoTarea
        PorEjecutarPorUsuario = 4
    End Enum
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
#Region "Funciones Privadas"
    ''' <summary>
    ''' Concatenates the names of request parameters that begin with _ctl. It walks Request.Params
    ''' in index order and stops after the key ASP.NET_SessionId or at the last key. InStr is
    ''' 1-based, so a result of 1 means the name starts with _ctl. Example: keys _ctl0:txt,
    ''' __VIEWSTATE, _ctl1:cmd, ASP.NET_SessionId give "_ctl0:txt_ctl1:cmd". Resultado starts as
    ''' Nothing, so when no key matches the function returns Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double
        Dim myName As String = Nothing
        Dim Resultado As String = Nothing

        i = 0
        Do
            myName = Page.Request.Params.Keys.Item(CInt(i))
            If InStr(myName, "_ctl") = 1 Then
                Resultado += myName
            End If
            i = i + 1
        Loop While i < Page.Request.Params.Count And myName <> "ASP.NET_SessionId"
        Return Resultado
    End Function
    ''' <summary>
    ''' Final step for a pallet. It reads the signed-in role and the IDConjunto stored by
    ''' _ValidaConjunto, reserves the pallet for confirmation, then confirms its location. Both data
    ''' calls report through myConjuntoUbica.Err and ErrorStr, which are copied to lblErrorMsg for
    ''' cmdAceptaUbicacion to show. On success FormaActual is written before _ActivaForma, so the
    ''' next request passes _ValidaForma for frmSeleccionConjunto and the user is offered the next
    ''' pallet.
    ''' </summary>
    Private Sub _ConfirmaUbicacionConjunto()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim myVariablesRF As New VariablesRF_Class
        Dim myConjuntoUbica As New ConfirmaUbica_Class
        Dim IDConjunto As String
        Dim IDRol As Long

        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
        IDRol = CInt(myVariablesRF.Valor)
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            ' SeleccionaProceso reloads Valor and Err for each new key on the same instance, so
            ' IDRol has to be copied out before this second read.
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDConjunto")
            If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
                IDConjunto = Trim(myVariablesRF.Valor)
                myConjuntoUbica.ApartaConjuntoParaConfirmaUbica(IDConjunto, User.Identity.Name)
                If Not myConjuntoUbica.Err Then
                    Dim myConjuntoUbica2 As New ConfirmaUbica_Class
                    myConjuntoUbica.ConfirmaUbicacion(IDConjunto, User.Identity.Name, CInt(IDRol), 0)
                    If Not myConjuntoUbica.Err Then
                        ' If loading the next pallet fails, _ActivafrmSeleccionConjunto shows
                        ' frmError itself. By then _CargaConjuntoSinProcesador may have reset
                        ' FormaActual to frmSeleccionEquipo, in which case the error's accept
                        ' button resumes at equipment selection.
                        myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                        _ActivaForma("frmSeleccionConjunto")
                    Else
                        lblErrorMsg.Text = myConjuntoUbica.ErrorStr
                    End If
                Else

                    lblErrorMsg.Text = myConjuntoUbica.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "Falta valor del pallet/contenedor a arrastrar"
            End If
        Else
            lblErrorMsg.Text = "Falta valor del rol con el cual esta firmado"
        End If
        myConjuntoUbica = Nothing
        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Compares the scanned location with the IDUbicacion that _GuardaDatosUbicacion saved when the
    ''' pallet was looked up. Only an exact numeric match goes on to _ConfirmaUbicacionConjunto.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim txtIDUbicacion As TextBox = PanelConfirmaUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim myVariablesRF As New VariablesRF_Class
        Dim IDUbicacion As Long

        'Recupera la ubicacion
        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDUbicacion")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDUbicacion = CLng(myVariablesRF.Valor)
            ' Both sides are compared as Long, so spaces and leading zeros do not matter: a scan
            ' of " 01520" matches a stored 1520.
            If CLng(txtIDUbicacion.Text.Trim) = IDUbicacion Then
                _ConfirmaUbicacionConjunto()
            Else
                lblErrorMsg.Text = "La ubicación no coincide con la asignada al pallet"
            End If
        Else
            lblErrorMsg.Text = "Falta valor de la ubicación para confirmar"
        End If
        myVariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Returns True when the filter's PosX, PosY fall inside any restricted rectangle that
    ''' SeleccionaPorCoordenadas returns for it. Bounds are inclusive: with a row PosXI 10, PosXF
    ''' 20, PosYI 5, PosYF 8, the point 12,7 is restricted and 21,7 is not. The first hit writes a
    ''' message naming IDSector, IDPasillo, IDLado and X,Y, then stops the loop. A query failure
    ''' returns False but leaves ErrorStr in lblErrorMsg, so callers must check the label as well as
    ''' the result.
    ''' </summary>
    Private Function _RestriccionAccesoTipoEquipo(ByVal _NoAccesoTipoEquipo As NoAccesoTipoEquipo_Class) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim Resultado As DataSet
        Dim Tabla As DataTable

        Dim myRow As DataRow
        Dim i As Integer = 0
        Dim PosXI As Integer
        Dim PosXF As Integer
        Dim PosYI As Integer
        Dim PosYF As Integer
        Dim AccesoRestringido As Boolean = False

        Resultado = _NoAccesoTipoEquipo.Selecciona(NoAccesoTipoEquipo_Class.OpcionConsulta.SeleccionaPorCoordenadas)
        If Not _NoAccesoTipoEquipo.Err Then
            Tabla = Resultado.Tables(0)
            If Tabla.Rows.Count > 0 Then
                ' i advances in step with For Each, so Tabla.Rows(i) is always the current myRow.
                For Each myRow In Tabla.Rows
                    PosXI = Tabla.Rows(i)("PosXI")
                    PosXF = Tabla.Rows(i)("PosXF")
                    PosYI = Tabla.Rows(i)("PosYI")
                    PosYF = Tabla.Rows(i)("PosYF")
                    If _NoAccesoTipoEquipo.PosX >= PosXI And _
                    _NoAccesoTipoEquipo.PosX <= PosXF And _
                    _NoAccesoTipoEquipo.PosY >= PosYI And _
                    _NoAccesoTipoEquipo.PosY <= PosYF Then
                        AccesoRestringido = True
                        lblErrorMsg.Text = "El tipo de equipo firmado no puede acceder a las coordenadas Sector: " & _NoAccesoTipoEquipo.IDSector.ToString & _
                        " Pasillo: " & _NoAccesoTipoEquipo.IDPasillo & " Lado: " & _NoAccesoTipoEquipo.IDLado.ToString & " X,Y: " & _NoAccesoTipoEquipo.PosX.ToString & "," & _NoAccesoTipoEquipo.PosY.ToString
                        Exit For
                    Else
                        ' Clearing here also wipes any message an earlier step left in the shared
                        ' label, so a caller testing lblErrorMsg afterwards sees only the outcome
                        ' of this check.
                        lblErrorMsg.Text = Nothing
                    End If
                    i = i + 1
                Next
            Else
                lblErrorMsg.Text = Nothing
            End If
        Else
            lblErrorMsg.Text = _NoAccesoTipoEquipo.ErrorStr
        End If

        ' Both checks are needed because Tabla is only assigned when the query succeeded.
        If Not Resultado Is Nothing Then
            Resultado.Dispose()
            Resultado = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
        Return AccesoRestringido
    End Function
    ''' <summary>
    ''' Builds the restriction filter from the user's stored variables: the warehouse, the equipment
    ''' type, then the location fields written by _GuardaDatosUbicacion. That method must therefore
    ''' have run first for the same user. Only IDBodega, IDTipoEquipo and IDUbicacion are tested for
    ''' presence. Each missing one sets its own message and returns False, so callers check
    ''' lblErrorMsg too.
    ''' </summary>
    Private Function _RevisaRestriccion(ByVal _VariablesRF As VariablesRF_Class) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _NoAccesoTipoEquipo As New NoAccesoTipoEquipo_Class
        Dim IDBodega As Long
        Dim IDTipoEquipo As Integer

        Dim IDUbicacion As Integer
        Dim IDNave As Integer
        Dim IDArea As Integer
        Dim IDSector As Integer
        Dim IDPasillo As String
        Dim IDLado As Integer
        Dim PosX As Integer
        Dim PosY As Integer

        Dim AccesoRestringido As Boolean = False

        'Recupera el tipo de equipo
        _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then
            IDBodega = CLng(_VariablesRF.Valor)

            _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDTipoEquipo")
            If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then
                IDTipoEquipo = CInt(_VariablesRF.Valor)

                'Recupera la ubicacion Final asignada
                _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDUbicacion")
                If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then
                    IDUbicacion = CLng(_VariablesRF.Valor)
                    'Recupera la nave
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDNave")
                    IDNave = CInt(_VariablesRF.Valor)
                    'Recupera el area
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDArea")
                    IDArea = CInt(_VariablesRF.Valor)
                    'Recupera el sector
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDSector")
                    IDSector = CInt(_VariablesRF.Valor)
                    'Recupera el pasillo
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDPasillo")
                    IDPasillo = Trim(_VariablesRF.Valor)
                    'Recupera el lado
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDLado")
                    IDLado = CInt(_VariablesRF.Valor)
                    'Recupera el X
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "PosX")
                    PosX = CInt(_VariablesRF.Valor)
                    'Recupera el Y
                    _VariablesRF.SeleccionaProceso(User.Identity.Name, "PosY")
                    PosY = CInt(_VariablesRF.Valor)

                    ' The filter carries the full location. _RestriccionAccesoTipoEquipo queries
                    ' by these coordinates, compares PosX and PosY against each returned
                    ' rectangle, and builds its message from IDSector, IDPasillo and IDLado.
                    _NoAccesoTipoEquipo.IDTipoEquipo = IDTipoEquipo
                    _NoAccesoTipoEquipo.IDBodega = CInt(IDBodega)
                    _NoAccesoTipoEquipo.IDNave = IDNave
                    _NoAccesoTipoEquipo.IDArea = IDArea
                    _NoAccesoTipoEquipo.IDSector = IDSector
                    _NoAccesoTipoEquipo.IDPasillo = IDPasillo
                    _NoAccesoTipoEquipo.IDLado = IDLado
                    _NoAccesoTipoEquipo.PosX = PosX
                    _NoAccesoTipoEquipo.PosY = PosY
                    AccesoRestringido = _RestriccionAccesoTipoEquipo(_NoAccesoTipoEquipo)
                Else
                    lblErrorMsg.Text = "Falta valor de la ubicación asignada"
                End If
            Else
                lblErrorMsg.Text = "Falta valor del tipo de equipo"
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        _NoAccesoTipoEquipo = Nothing
        Return AccesoRestringido
    End Function
    ''' <summary>
    ''' Persists the location held by _Ubica into the user's variables under nine keys.
    ''' _RevisaRestriccion, _CargaUbicacion and _ConsultaUbicacion read these keys back on later
    ''' calls or requests, so a key renamed here must be renamed in all of them.
    ''' </summary>
    Private Sub _GuardaDatosUbicacion(ByVal _VariablesRF As VariablesRF_Class, ByVal _Ubica As Ubica_Class)
        _VariablesRF.Escribe(User.Identity.Name, "IDUbicacion", _Ubica.IDUbicacion)
        _VariablesRF.Escribe(User.Identity.Name, "IDNave", _Ubica.IDNave)
        _VariablesRF.Escribe(User.Identity.Name, "IDArea", _Ubica.IDArea)
        _VariablesRF.Escribe(User.Identity.Name, "IDSector", _Ubica.IDSector)
        _VariablesRF.Escribe(User.Identity.Name, "IDPasillo", _Ubica.IDPasillo)
        _VariablesRF.Escribe(User.Identity.Name, "IDLado", _Ubica.IDLado)
        _VariablesRF.Escribe(User.Identity.Name, "PosX", _Ubica.PosX)
        _VariablesRF.Escribe(User.Identity.Name, "PosY", _Ubica.PosY)
        _VariablesRF.Escribe(User.Identity.Name, "NombreUbicacion", _Ubica.NombreUbicacion)

    End Sub

    ''' <summary>
    ''' Handles a scanned pallet that already has a location. The location is saved first because
    ''' both branches end on frmConfirmaUbicacion, whose loader reads it from the variables. If the
    ''' scan equals the pallet the page suggested in lblIDConjunto, the restriction check is
    ''' skipped. Otherwise the equipment type must be allowed at that location and no message may be
    ''' pending. A restricted or failed check leaves its message in lblErrorMsg and the form
    ''' unchanged, and cmdAceptaConjunto then shows frmError.
    ''' </summary>
    Private Sub _ConfirmacionUbicacionConjunto(ByVal _VariablesRF As VariablesRF_Class, ByVal _Ubica As Ubica_Class)

        Dim lblIDConjunto As Label = PanelSeleccionConjunto.Content.FindControl("lblIDConjunto")
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        _GuardaDatosUbicacion(_VariablesRF, _Ubica)
        ' Example: a suggestion of " A100 " and a scan of "A100" match after Trim and go straight
        ' to confirmation.
        If lblIDConjunto.Text.Trim = txtIDConjunto.Text.Trim Then
            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
            _ActivaForma("frmConfirmaUbicacion")
        Else
            ' AndAlso runs the restriction check first, so the message it writes or clears is what
            ' the second test sees.
            If _RevisaRestriccion(_VariablesRF) = False AndAlso lblErrorMsg.Text = Nothing Then
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                _ActivaForma("frmConfirmaUbicacion")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called from each failure branch of _UbicacionConjunto that follows the reservation attempt.
    ''' It releases the pallet by the id still in the scan box.
    ''' </summary>
    Private Sub _RechazaConjunto(ByVal _Ubica As Ubica_Class)
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        'Rechaza el conjunto
        ' A fresh instance: the one that assigned the location has let go of its pallet data.
        _Ubica = New Ubica_Class
        _Ubica.RechazaConjuntoParaUbica(txtIDConjunto.Text, User.Identity.Name)
        ' The reason the pallet is handed back stays shown; a failed release is added to it.
        If _Ubica.Err Then lblErrorMsg.Text += _Ubica.ErrorStr

    End Sub
    ''' <summary>
    ''' Handles a scanned pallet with no location yet. It reserves the pallet for the user, lets
    ''' AsignaUbicacion choose a location for the signed-in role, stores that location, and checks
    ''' that the equipment type may reach it. Success writes FormaActual and opens
    ''' frmConfirmaUbicacion. Each failure after the reservation attempt calls _RechazaConjunto to
    ''' release the pallet. A missing role stops before anything is reserved.
    ''' </summary>
    Private Sub _UbicacionConjunto(ByVal _VariablesRF As VariablesRF_Class, ByVal _Ubica As Ubica_Class)
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim IDRol As Long

        _VariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
        IDRol = CLng(_VariablesRF.Valor)
        If Not _VariablesRF.Err And _VariablesRF.Valor <> Nothing Then

            'aparta el conjunto
            _Ubica.ApartaConjuntoParaUbica(txtIDConjunto.Text, User.Identity.Name)
            If Not _Ubica.Err Then

                'Asigna Ubicacion
                _Ubica.AsignaUbicacion(txtIDConjunto.Text, User.Identity.Name, CInt(IDRol))
                If Not _Ubica.Err Then
                    _GuardaDatosUbicacion(_VariablesRF, _Ubica)
                    If Not _RevisaRestriccion(_VariablesRF) Then

                        ' A False result that still leaves a message means the restriction query
                        ' itself failed, and that is handled as a rejection too.
                        If lblErrorMsg.Text = Nothing Then
                            _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                            _ActivaForma("frmConfirmaUbicacion")
                        Else
                            _RechazaConjunto(_Ubica)
                        End If
                    Else
                        _RechazaConjunto(_Ubica)
                    End If
                Else
                    _RechazaConjunto(_Ubica)
                End If
            Else
                _RechazaConjunto(_Ubica)
            End If
        Else
            lblErrorMsg.Text = "Falta valor del rol al cual se firmo"
        End If
    End Sub
    ''' <summary>
    ''' Looks the scanned pallet up once and branches on whether it already has a location.
    ''' IDUbicacion 0 means none and goes to _UbicacionConjunto; any other value goes to
    ''' _ConfirmacionUbicacionConjunto. The same VariablesRF_Class and Ubica_Class instances are
    ''' handed to the branch, so it works on this lookup's data.
    ''' </summary>
    Private Sub _ConsultaUbicacionConjunto()
        Dim lblIDConjunto As Label = PanelSeleccionConjunto.Content.FindControl("lblIDConjunto")
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim myVariablesRF As New VariablesRF_Class
        Dim myUbica As New Ubica_Class

        myUbica.ConsultaConjuntoParaUbica(txtIDConjunto.Text)
        If Not myUbica.Err Then
            If myUbica.IDUbicacion = 0 Then
                _UbicacionConjunto(myVariablesRF, myUbica)
            Else
                _ConfirmacionUbicacionConjunto(myVariablesRF, myUbica)
            End If
        Else
            lblErrorMsg.Text = myUbica.ErrorStr
        End If

        myUbica = Nothing
        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Accepts the scanned text if it is either a conjunto key or a container id. Both lookups are
    ''' only existence checks, and either success continues with the same text through
    ''' _ConsultaUbicacionConjunto. Example: an id unknown as a conjunto but known as a container
    ''' still proceeds; an id unknown to both gives the not-found message.
    ''' </summary>
    Private Sub _ConsultaConjunto()
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim myVariablesRF As New VariablesRF_Class
        Dim myConjunto As New Conjunto_Class
        Dim myPallet As New Contenedor_Class

        myConjunto.IDConjunto = Trim(txtIDConjunto.Text)
        myConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not myConjunto.Err Then
            _ConsultaUbicacionConjunto()
        Else
            myPallet.IDContenedor = Trim(txtIDConjunto.Text)
            myPallet.SeleccionaProceso()
            If Not myPallet.Err Then
                _ConsultaUbicacionConjunto()
            Else
                lblErrorMsg.Text = ("No existe ningún pallet o contenedor con la información indicada")
            End If
        End If


        myPallet = Nothing
    End Sub
    ''' <summary>
    ''' Loads the equipment by its numeric id, reserves it for the user with Aparta, and stores its
    ''' IDTipoEquipo, which every later restriction check reads. The id is converted with CInt,
    ''' relying on cmdAceptaEquipo having checked IsNumeric first. FormaActual moves on to
    ''' frmSeleccionConjunto only after both calls succeed.
    ''' </summary>
    Private Sub _ConsultaEquipo()
        Dim txtEquipoID As TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myEquipo As New Equipo_Class

        myEquipo.IDEquipo = CInt(txtEquipoID.Text.Trim)
        myEquipo.SeleccionaProceso()
        If Not myEquipo.Err Then
            'Aparta el equipo
            myEquipo.Aparta(CInt(txtEquipoID.Text.Trim), User.Identity.Name)
            If Not myEquipo.Err Then
                myVariablesRF.Escribe(User.Identity.Name, "IDTipoEquipo", CStr(myEquipo.IDTipoEquipo))
                myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                _ActivaForma("frmSeleccionConjunto")
            Else
                lblErrorMsg.Text = myEquipo.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "No existe ningún equipo con la información indicada"
        End If

        myVariablesRF = Nothing
        myEquipo = Nothing
    End Sub
    ''' <summary>
    ''' Counts pallets awaiting arrastre with CuentaPorCondicion and returns True when at least one
    ''' exists. With the dock box empty, IDAnden is left unset on myAnden, so only IDBodega is given
    ''' to the count and the empty-dock message is used. Called both after a dock lookup and
    ''' directly when the dock entry is empty.
    ''' </summary>
    Private Function _RevisaAnden() As Boolean
        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myAnden As New Anden_Class
        Dim Cantidad As Double
        Dim IDBodega As Long

        Dim Resultado As Boolean = False


        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDBodega = CLng(myVariablesRF.Valor)
            myAnden.IDBodega = CInt(IDBodega)
            If txtAndenID.Text <> Nothing Then
                myAnden.IDAnden = CInt(txtAndenID.Text.Trim)
            End If
            Cantidad = myAnden.CuentaPorCondicion(Anden_Class.OpcionCuenta.ConjuntosPorArrastre)
            If Not myAnden.Err Then
                If Cantidad > 0 Then
                    Resultado = True
                Else
                    If txtAndenID.Text <> Nothing Then
                        lblErrorMsg.Text = "No existe arrastre de pallet para el anden indicado"
                    Else
                        lblErrorMsg.Text = "No existe arrastre de pallet por el momento"
                    End If
                End If
            Else
                lblErrorMsg.Text = myAnden.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        myAnden = Nothing
        myVariablesRF = Nothing

        Return Resultado
    End Function
    ''' <summary>
    ''' Requires the typed dock to exist in the signed-in warehouse before checking that it has
    ''' pallets to drag. Only when both hold does FormaActual move to frmSeleccionEquipo. A missing
    ''' dock sets its own message, while an empty count leaves the message written by _RevisaAnden.
    ''' </summary>
    Private Sub _ConsultaAnden()

        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myAnden As New Anden_Class
        Dim IDBodega As Long

        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDBodega = CLng(myVariablesRF.Valor)

            myAnden.IDBodega = CInt(IDBodega)
            myAnden.IDAnden = CInt(txtAndenID.Text.Trim)
            myAnden.SeleccionaProceso()
            If Not myAnden.Err Then
                If _RevisaAnden() Then
                    myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                    _ActivaForma("frmSeleccionEquipo")
                End If
            Else
                lblErrorMsg.Text = "No existe ningún andén con la información indicada"
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        myAnden = Nothing
        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Presence check only, and unlike its siblings it stores nothing. Trim makes a blank scan
    ''' count as missing, since an empty String equals Nothing in a VB string comparison.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtIDUbicacion As TextBox = PanelConfirmaUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim Resultado As Boolean = False

        Resultado = False
        If Trim(txtIDUbicacion.Text) <> Nothing Then
            Resultado = True
        Else
            lblErrorMsg.Text = "Falta la ubicacion"
        End If
        myVariablesRF = Nothing
        Return Resultado
    End Function

    ''' <summary>
    ''' Besides the presence check, stores the trimmed pallet id as IDConjunto.
    ''' _ConfirmaUbicacionConjunto reads it back on the later request that confirms the location.
    ''' </summary>
    Private Function _ValidaConjunto() As Boolean
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim Resultado As Boolean = False

        Resultado = False
        If Trim(txtIDConjunto.Text) <> Nothing Then
            Resultado = True
            myVariablesRF.Escribe(User.Identity.Name, "IDConjunto", Trim(txtIDConjunto.Text))
        Else
            lblErrorMsg.Text = "Falta el pallet o contenedor"
        End If
        myVariablesRF = Nothing
        Return Resultado
    End Function
    ''' <summary>
    ''' Stores the trimmed id as IDEquipo when it is present.
    ''' </summary>
    Private Function _ValidaEquipo() As Boolean
        Dim txtEquipoID As TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Trim(txtEquipoID.Text) <> Nothing Then
            Resultado = True
            myVariablesRF.Escribe(User.Identity.Name, "IDEquipo", Trim(txtEquipoID.Text))
        Else
            lblErrorMsg.Text = "Falta el equipo"
        End If
        myVariablesRF = Nothing
        Return Resultado
    End Function
    ''' <summary>
    ''' Stores the trimmed id as IDAnden, which _CargaConjuntoSinProcesador later reads to filter
    ''' pallets by dock.
    ''' </summary>
    Private Function _ValidaAnden() As Boolean
        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Trim(txtAndenID.Text) <> Nothing Then
            Resultado = True
            myVariablesRF.Escribe(User.Identity.Name, "IDAnden", Trim(txtAndenID.Text))
        Else
            lblErrorMsg.Text = "Falta el anden"
        End If
        myVariablesRF = Nothing
        Return Resultado
    End Function
    ''' <summary>
    ''' Guards against submits from forms the user reached with browser controls. A postback is
    ''' accepted only when the stored URL is this page and the stored FormaActual names the form
    ''' whose button was pressed. Example: with FormaActual frmConfirmaUbicacion, a cached
    ''' frmSeleccionConjunto submitting its accept button returns False, and after the error
    ''' _ErrorResume shows frmConfirmaUbicacion again. Both failure cases share one message.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim myVariablesRF As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Pag As String = myVariablesRF.ObtieneValor(User.Identity.Name, "URL")
        Dim FormaActual As String
        Dim Resultado As Boolean

        If Pag = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx" Then
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            FormaActual = myVariablesRF.Valor
            If _pantalla <> FormaActual Then 'FORMA FUERA DE SECUENCIA
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Resultado = False
            Else
                Resultado = True
            End If
        Else
            'Pantalla fuera de secuencia, resume la pantalla del proceso actual
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."

            Resultado = False
        End If
        myVariablesRF = Nothing
        Return Resultado
    End Function
    ''' <summary>
    ''' Returns the user to where the stored state says they are: the stored FormaActual on this
    ''' page, or the stored URL when another page owns the process. A form name that _ActivaForma
    ''' does not know leaves the active form as it is.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim myVariablesRF As New VariablesRF_Class
        Dim Pag As String = myVariablesRF.ObtieneValor(User.Identity.Name, "URL")

        If Pag = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx" Then
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(myVariablesRF.Valor)
        Else
            RedirectToMobilePage(Pag)
        End If

        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every stored variable of the user, including URL and FormaActual, before leaving.
    ''' The next visit to this page therefore finds none of them stored for the user.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim myVariablesRF As New VariablesRF_Class
        myVariablesRF.IDUsuario = User.Identity.Name
        myVariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub
    ''' <summary>
    ''' Fills the confirmation labels from the stored location fields. Only IDUbicacion is tested
    ''' for presence, and its absence is the one case that sets an error. Example: PosX 3 and PosY
    ''' 14 show as "3, 14".
    ''' </summary>
    Private Sub _CargaUbicacion()
        Dim lblArea As Label = PanelConfirmaUbicacion.Content.FindControl("lblArea")
        Dim lblSector As Label = PanelConfirmaUbicacion.Content.FindControl("lblSector")
        Dim lblPasillo As Label = PanelConfirmaUbicacion.Content.FindControl("lblPasillo")
        Dim lblLado As Label = PanelConfirmaUbicacion.Content.FindControl("lblLado")
        Dim lblXY As Label = PanelConfirmaUbicacion.Content.FindControl("lblXY")
        Dim lblNombreUbicacion As Label = PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class

        'Recupera la ubicacion
        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDUbicacion")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            'Recupera el id de la nave
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDNave")
            Dim IDNave As Integer = CInt(myVariablesRF.Valor)
            'Recupera el id del area
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDArea")
            Dim IDArea As Integer = CInt(myVariablesRF.Valor)
            'Recupera el id del sector
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDSector")
            Dim IDSector As Integer = CInt(myVariablesRF.Valor)
            'Recupera el id del pasillo
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDPasillo")
            Dim IDPasillo As String = Trim(myVariablesRF.Valor)
            'Recupera el id del lado
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDLado")
            Dim IDLado As Integer = CInt(myVariablesRF.Valor)
            'Recupera el X,Y
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "PosX")
            Dim PosX As Integer = CInt(myVariablesRF.Valor)
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "PosY")
            Dim PosY As Integer = CInt(myVariablesRF.Valor)

            lblArea.Text = CStr(IDArea)
            lblSector.Text = CStr(IDSector)
            lblPasillo.Text = CStr(IDPasillo)
            lblLado.Text = CStr(IDLado)
            lblXY.Text = CStr(PosX) & ", " & CStr(PosY)
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "NombreUbicacion")
            lblNombreUbicacion.Text = myVariablesRF.Valor
        Else
            lblErrorMsg.Text = "Falta valor de la ubicación asignada"
        End If

        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Clears the scan box and the shared message before loading. Any text found in lblErrorMsg
    ''' afterwards therefore comes from _CargaUbicacion, and it decides between the form and
    ''' frmError.
    ''' </summary>
    Private Sub _ActivafrmConfirmaUbicacion()
        Dim txtIDUbicacion As TextBox = PanelConfirmaUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtIDUbicacion.Text = Nothing
        lblErrorMsg.Text = Nothing
        _CargaUbicacion()
        If lblErrorMsg.Text = Nothing Then
            Me.ActiveForm = Me.frmConfirmaUbicacion
        Else
            _ActivaForma("frmError")
        End If

    End Sub
    ''' <summary>
    ''' Restriction check for a pallet known only by id, used while choosing a pallet to suggest.
    ''' The final location comes from ConjuntoTarea_Class.IDUbicacionFinal and the coordinates from
    ''' Ubicacion_Class, not from the variables, so the user's stored location is left untouched. A
    ''' missing warehouse or equipment type, or a failed lookup, sets a message and returns False.
    ''' </summary>
    Private Function _RevisaRestriccion(ByVal _IDConjunto As String) As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim myVariablesRF As New VariablesRF_Class
        Dim myConjunto As New ConjuntoTarea_Class
        Dim myUbicacion As New Ubicacion_Class
        Dim NoAcceso As New NoAccesoTipoEquipo_Class
        Dim IDTipoEquipo As Integer
        Dim IDBodega As Long

        Dim AccesoRestringido As Boolean = False

        'Recupera el tipo de equipo
        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDBodega = CLng(myVariablesRF.Valor)

            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDTipoEquipo")
            If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
                IDTipoEquipo = CInt(myVariablesRF.Valor)

                'Recupera la ubicacion del conjunto 
                myConjunto.IDConjunto = _IDConjunto
                myConjunto.SeleccionaProceso()
                If Not myConjunto.Err Then
                    'Recupera coordenadas para acceder a la tarea
                    myUbicacion.IDBodega = CInt(IDBodega)
                    myUbicacion.IDUbicacion = myConjunto.IDUbicacionFinal
                    myUbicacion.SeleccionaProceso()
                    If Not myUbicacion.Err Then
                        NoAcceso.IDTipoEquipo = IDTipoEquipo
                        NoAcceso.IDBodega = CInt(IDBodega)
                        NoAcceso.IDNave = myUbicacion.IDNave
                        NoAcceso.IDArea = myUbicacion.IDArea
                        NoAcceso.IDSector = myUbicacion.IDSector
                        NoAcceso.IDPasillo = myUbicacion.IDPasillo
                        NoAcceso.IDLado = myUbicacion.IDLado
                        NoAcceso.PosX = myUbicacion.PosX
                        NoAcceso.PosY = myUbicacion.PosY
                        AccesoRestringido = _RestriccionAccesoTipoEquipo(NoAcceso)
                    Else
                        lblErrorMsg.Text = myUbicacion.ErrorStr
                    End If
                Else
                    lblErrorMsg.Text = myConjunto.ErrorStr
                End If
            Else
                lblErrorMsg.Text = "Falta valor del tipo de equipo"
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        NoAcceso = Nothing
        myUbicacion = Nothing
        myConjunto = Nothing
        myVariablesRF = Nothing
        Return AccesoRestringido
    End Function
    ''' <summary>
    ''' Picks one pallet to suggest in lblIDConjunto from the warehouse's pallets with the given
    ''' task type in state PorEjecutarPorUsuario, filtered by dock when _IDAnden is non-zero. For
    ''' PorAsignarUbicacion the first row is taken; for PorConfirmarUbicacion, the first whose final
    ''' location the user's equipment type may reach. An empty result clears lblErrorMsg so the
    ''' caller can try the next type. When no confirm-phase pallet is reachable, a message is set
    ''' and FormaActual moves back to frmSeleccionEquipo.
    ''' </summary>
    Private Sub _CargaConjuntoPorArrastrar(ByVal _IDBodega As Long, ByVal _IDAnden As Integer, ByVal _IDTipoTarea As TipoTarea)

        Dim lblIDConjunto As Label = PanelSeleccionConjunto.Content.FindControl("lblIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myConjunto As New Conjunto_Class
        Dim Resultado As DataSet
        Dim Tabla As DataTable
        Dim Restriccion As Boolean = False
        Dim myRow As DataRow
        Dim i As Integer = 0
        Dim IDConjunto As String

        myConjunto.IDBodega = CInt(_IDBodega)
        myConjunto.IDTipoTarea = _IDTipoTarea
        myConjunto.IDEstadoTarea = EstadoTarea.PorEjecutarPorUsuario

        ' For an Integer, Nothing is 0, so a dock id of 0 means no dock filter.
        If _IDAnden <> Nothing Then
            myConjunto.IDAnden = _IDAnden
        End If

        Resultado = myConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaTipoTareaConDetalleConAnden)
        If Not myConjunto.Err Then
            Tabla = Resultado.Tables(0)

            If Tabla.Rows.Count > 0 Then
                For Each myRow In Tabla.Rows
                    IDConjunto = Tabla.Rows(i)("IDConjunto")
                    If _IDTipoTarea = TipoTarea.PorAsignarUbicacion Then
                        Restriccion = False
                    Else
                        ' Each restricted row writes its message and each free row clears it. With
                        ' rows A restricted then B free, the loop ends on B with an empty message
                        ' and B suggested.
                        Restriccion = _RevisaRestriccion(IDConjunto)
                    End If

                    If Restriccion = False Then
                        lblIDConjunto.Text = IDConjunto
                        Exit For
                    Else
                        lblIDConjunto.Text = Nothing
                    End If
                    i = i + 1
                Next
                If _IDTipoTarea = TipoTarea.PorConfirmarUbicacion Then
                    If lblIDConjunto.Text = Nothing Then
                        lblErrorMsg.Text = "Existen pallets en proceso de arrastre. Pero la ubicacion de los mismos no accede el equipo con el cual esta firmado"
                        ' FormaActual is changed so that, once frmError is acknowledged,
                        ' _ErrorResume sends the user to pick another equipment unit.
                        myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                    End If
                End If
            Else
                lblErrorMsg.Text = Nothing
            End If
        Else
            lblErrorMsg.Text = myConjunto.ErrorStr
        End If

        myConjunto = Nothing
        myVariablesRF = Nothing

        If Not Resultado Is Nothing Then
            Resultado.Dispose()
            Resultado = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Tries new pallets first. Only when that yields neither a suggestion nor an error does it
    ''' search pallets already dragged that await confirmation. The stored IDAnden may be empty, in
    ''' which case IDAnden stays 0 and no dock filter applies. If neither search yields a pallet,
    ''' the user is told there is nothing to drag and FormaActual goes back to frmSeleccionEquipo.
    ''' </summary>
    Private Sub _CargaConjuntoSinProcesador()

        Dim lblIDConjunto As Label = PanelSeleccionConjunto.Content.FindControl("lblIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myConjunto As New Conjunto_Class
        Dim IDBodega As Long
        Dim IDAnden As Integer

        'Recupera la bodega
        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDBodega = CLng(myVariablesRF.Valor)
            'Recupera el anden
            myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDAnden")
            If Not myVariablesRF.Err Then
                If myVariablesRF.Valor <> Nothing Then
                    IDAnden = CInt(myVariablesRF.Valor)
                End If
                'revisa pallets a confirmar Ubicacion
                _CargaConjuntoPorArrastrar(IDBodega, IDAnden, TipoTarea.PorAsignarUbicacion)
                ' _ActivafrmSeleccionConjunto emptied lblIDConjunto beforehand, so an empty label
                ' here means the first search suggested nothing.
                If lblErrorMsg.Text = Nothing AndAlso lblIDConjunto.Text = Nothing Then
                    'Si no hay pallets a arrastrar nuevos, revisa pallets ya arrastrados a confirmar ubicacion
                    _CargaConjuntoPorArrastrar(IDBodega, IDAnden, TipoTarea.PorConfirmarUbicacion)
                    If lblErrorMsg.Text = Nothing AndAlso lblIDConjunto.Text = Nothing Then
                        lblErrorMsg.Text = "No existe arrastre de pallet por el momento"
                        myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                    End If
                End If
            Else
                lblErrorMsg.Text = "Falta valor de anden en la cual esta firmado"
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        myConjunto = Nothing
        myVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Suggests a pallet only when the warehouse setting ProcesadorEnArrastre is exactly "NO". For
    ''' any other value lblIDConjunto stays empty and the user scans a pallet without a suggestion.
    ''' </summary>
    Private Sub _CargaConjunto()
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim myConfiguracionBodega As New ConfiguracionBodega_Class
        Dim IDBodega As Long

        'Recupera la bodega
        myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDBodega")
        If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
            IDBodega = CLng(myVariablesRF.Valor)
            'Recupera la configuracion de la bodega para establecer si el procesador se arrastra desde la pantalla dirigida
            myConfiguracionBodega.IDBodega = IDBodega
            myConfiguracionBodega.SeleccionaProceso()
            If Not myConfiguracionBodega.Err Then
                If myConfiguracionBodega.ProcesadorEnArrastre = "NO" Then
                    _CargaConjuntoSinProcesador()
                End If
            Else
                lblErrorMsg.Text = myConfiguracionBodega.ErrorStr
            End If
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        myVariablesRF = Nothing
        myConfiguracionBodega = Nothing
    End Sub
    ''' <summary>
    ''' Resets the suggestion, the scan box and the message before _CargaConjunto. The message after
    ''' the load then reflects only this load and selects frmSeleccionConjunto or frmError.
    ''' </summary>
    Private Sub _ActivafrmSeleccionConjunto()
        Dim lblIDConjunto As Label = PanelSeleccionConjunto.Content.FindControl("lblIDConjunto")
        Dim txtIDConjunto As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        lblIDConjunto.Text = Nothing
        txtIDConjunto.Text = Nothing
        lblErrorMsg.Text = Nothing
        _CargaConjunto()
        If lblErrorMsg.Text = Nothing Then
            Me.ActiveForm = Me.frmSeleccionConjunto
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Clears the previous entry and message; nothing is loaded for this screen.
    ''' </summary>
    Private Sub _ActivafrmSeleccionEquipo()
        Dim txtEquipoID As TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtEquipoID.Text = Nothing
        lblErrorMsg.Text = Nothing

        Me.ActiveForm = Me.frmSeleccionEquipo

    End Sub
    ''' <summary>
    ''' Same reset as the equipment screen, applied to the dock entry.
    ''' </summary>
    Private Sub _ActivafrmSeleccionAnden()
        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        txtAndenID.Text = Nothing
        lblErrorMsg.Text = Nothing

        Me.ActiveForm = Me.frmSeleccionAnden

    End Sub

    ''' <summary>
    ''' Single dispatcher from stored form names to screens, so these strings must match the names
    ''' written to FormaActual. frmMenu leaves the page after clearing the user's variables. Any
    ''' unknown name, including an empty one, changes nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionAnden"
                _ActivafrmSeleccionAnden()
            Case "frmSeleccionEquipo"
                _ActivafrmSeleccionEquipo()
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "frmConfirmaUbicacion"
                _ActivafrmConfirmaUbicacion()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = Me.frmError
            Case "frmNoAcceso"
                Me.ActiveForm = Me.frmNoAcceso
            Case Else
                'Funcionalidad Ajena a RadioFrecuencia
        End Select
    End Sub

    ''' <summary>
    ''' Run when no FormaActual can be read. The user must be linked to exactly one warehouse, whose
    ''' IDBodega is stored for every later step. The role is then reconciled: an empty session Rol
    ''' is filled from the stored IDRol, while an existing session Rol overwrites the stored IDRol.
    ''' Any warehouse count other than one, including zero, gives the more-than-one-warehouse
    ''' message. Every failure returns False with a message.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class
        Dim UsuarioBodega As New UsuarioBodegaCompania_Class
        Dim IDUsuario As String
        Dim Resultado As Boolean = True
        Dim IDBodega As Long

        lblErrorMsg.Text = Nothing
        IDUsuario = User.Identity.Name
        UsuarioBodega.IDUsuario = IDUsuario
        Dim Datos As DataSet = UsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodega.Err Then
            If Datos.Tables(0).Rows.Count = 1 Then
                'Escribe la bodega del usuario en el proceso
                IDBodega = Datos.Tables(0).Rows(0).Item("IDBodega")
                myVariablesRF.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString)
                If Session.Item("Rol") = Nothing Then
                    myVariablesRF.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not myVariablesRF.Err Then
                        Session.Item("Rol") = CLng(myVariablesRF.Valor)
                    Else
                        'Error en la sesión del usuario, cierre su sesión y reinice el proceso
                        Resultado = False
                    End If
                Else
                    'Usuario Diferente
                    myVariablesRF.Escribe(User.Identity.Name, "IDRol", Session.Item("Rol").ToString)
                End If
                If Resultado = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                'Error en la configuración del usuario, el usuario contiene más de una bodega
                Resultado = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Resultado = False
            lblErrorMsg.Text = UsuarioBodega.ErrorStr
        End If

        UsuarioBodega = Nothing
        myVariablesRF = Nothing
        If Not Datos Is Nothing Then
            Datos.Dispose()
            Datos = Nothing
        End If
        Return Resultado
    End Function


    ''' <summary>
    ''' Asks Seguridad_Class.Valida whether the signed-in user and session role may use this module,
    ''' passing fixed numeric arguments. The answer is recorded as PermisoModulo SI or NO in the
    ''' user's variables. With InicioProceso False the denial text is extended with the role and
    ''' user. Page_Load passes True, so only the short text appears there.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        'Valida si un rol tiene acceso al menu
        Dim lblMsgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim myValidaAcceso As New Seguridad_Class
        Dim myVariablesRF As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If myValidaAcceso.Valida(User.Identity.Name, _
                                 CInt(Me.Session.Item("Rol")), _
                                   1, _
                                   8, _
                                 32, _
                                   5) _
        = False Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMsgAcceso.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            myVariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            myVariablesRF.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            Resultado = True
        End If
        myVariablesRF = Nothing
        Return Resultado

    End Function
#End Region

    ''' <summary>
    ''' Public wrapper so other code can switch this page's screen by form name.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub
    ''' <summary>
    ''' Returns to the menu without deleting the user's variables, unlike the Cancel buttons, which
    ''' go through _MenuPrincipal.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Resumes the stored step after any error shown on frmError.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Checks run in this order: sequence, numeric format, presence, then the comparison. IsNumeric
    ''' is False for an empty string, so a blank scan gets the numeric-value message rather than
    ''' "Falta la ubicacion".
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtIDUbicacion As TextBox = PanelConfirmaUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmConfirmaUbicacion") Then
            ' Checked before _ConsultaUbicacion, so the compared location is always numeric text.
            If IsNumeric(Trim(txtIDUbicacion.Text)) Then
                If _ValidaUbicacion() Then
                    _ConsultaUbicacion()
                    ' On success _ActivafrmSeleccionConjunto has already cleared the label and
                    ' reloaded, so any text here comes from the confirmation or from that reload.
                    If lblErrorMsg.Text <> Nothing Then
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
    End Sub

    ''' <summary>
    ''' Returns to pallet selection without confirming. It calls no data method, so nothing the
    ''' lookup did to the pallet is undone here.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myVariablesRF As New VariablesRF_Class
        If _ValidaForma("frmConfirmaUbicacion") Then
            myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
            _ActivaForma("frmSeleccionConjunto")
        Else
            _ActivaForma("frmError")
        End If
        myVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' _ValidaConjunto stores IDConjunto before the lookup, so it is written even when the lookup
    ''' then fails.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionConjunto") Then
            If _ValidaConjunto() Then
                _ConsultaConjunto()
                If lblErrorMsg.Text <> Nothing Then
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Leaving from pallet selection goes through frmMenu, which deletes the user's variables
    ''' before redirecting.
    ''' </summary>
    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myVariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionConjunto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
        myVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same order as the location button: sequence, numeric, presence, lookup. An empty
    ''' entry therefore gets the numeric-value message.
    ''' </summary>
    Public Sub cmdAceptaEquipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtEquipoID As TextBox = PanelSeleccionEquipo.Content.FindControl("txtEquipoID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionEquipo") Then
            If IsNumeric(Trim(txtEquipoID.Text)) Then
                If _ValidaEquipo() Then
                    _ConsultaEquipo()
                    If lblErrorMsg.Text <> Nothing Then
                        _ActivaForma("frmError")
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                lblErrorMsg.Text = "El equipo debe ser un valor numérico"
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Same exit as the other Cancel buttons, through frmMenu.
    ''' </summary>
    Public Sub cmdCancelaEquipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myVariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionEquipo") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
        myVariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Unlike equipment and location, an empty dock is accepted here. It clears IDAnden and checks
    ''' for pallets with only the warehouse set, so later pallet searches run without a dock filter.
    ''' </summary>
    Public Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim myVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionAnden") Then
            If Trim(txtAndenID.Text) <> Nothing Then
                If IsNumeric(Trim(txtAndenID.Text)) Then
                    If _ValidaAnden() Then
                        _ConsultaAnden()
                        If lblErrorMsg.Text <> Nothing Then
                            _ActivaForma("frmError")
                        End If
                    Else
                        _ActivaForma("frmError")
                    End If
                Else
                    lblErrorMsg.Text = "El anden debe ser un valor numérico"
                    _ActivaForma("frmError")
                End If
            Else
                ' IDAnden is written as Nothing so that _CargaConjuntoSinProcesador reads it as
                ' empty and keeps the dock id at 0, instead of using a dock left from an earlier
                ' pass.
                myVariablesRF.Escribe(User.Identity.Name, "IDAnden", Nothing)
                If _RevisaAnden() Then
                    myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                    _ActivaForma("frmSeleccionEquipo")
                Else
                    _ActivaForma("frmError")
                End If

            End If
        Else
            _ActivaForma("frmError")
        End If
        myVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Same exit as the other Cancel buttons, through frmMenu.
    ''' </summary>
    Public Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myVariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionAnden") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
        myVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Routing runs only on the first request, not on postbacks. A user without permission sees
    ''' frmNoAcceso. A user whose stored URL names another page is sent there. Otherwise the stored
    ''' FormaActual is resumed; when none can be read, _UsuarioBodega sets up the process and the
    ''' flow starts at frmSeleccionAnden. Postbacks skip all of this and are handled by the button
    ''' events.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim myVariablesRF As New VariablesRF_Class
        If Page.IsPostBack = False Then
            If _ValidaPermisos(True) Then
                myVariablesRF.SeleccionaProceso(User.Identity.Name, "URL")
                If Not myVariablesRF.Err And myVariablesRF.Valor <> Nothing Then
                    If myVariablesRF.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx" Then
                        RedirectToMobilePage(myVariablesRF.Valor)
                    End If
                End If
                ' URL is claimed for this page so that _ValidaForma and _ErrorResume accept later
                ' requests here.
                myVariablesRF.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreDirigido.aspx")
                myVariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not myVariablesRF.Err Then
                    _ActivaForma(myVariablesRF.Valor)
                Else
                    ' On a setup failure FormaActual becomes frmMenu. Acknowledging the error then
                    ' leaves through _MenuPrincipal, which clears the variables.
                    If Not _UsuarioBodega() Then
                        myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        myVariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                        _ActivaForma("frmSeleccionAnden")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        myVariablesRF = Nothing
        ' Runs on every request with the form that is active at load time. On a postback, the
        ' event handlers that may change the form run later in the page lifecycle.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub
    ''' <summary>
    ''' Called by the mobile page framework when the view state for a postback has expired; the
    ''' request is redirected to the timeout page instead.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
