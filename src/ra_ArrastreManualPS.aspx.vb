Imports System.Web.UI
Imports System.Web.UI.MobileControls

Public Class ra_ArrastreManualPS
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Forms and panels of the page. No control inside a form is a field: every method reaches
    ''' controls through the owning panel's Content.FindControl by ID. A control ID changed in the
    ''' markup therefore makes the lookup return Nothing, and the failure shows at run time when
    ''' .Text is used.
    ''' </summary>
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents frmDetallePallets As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelDetallePallets As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionConjunto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConfirmaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConfirmaUbicacionPS As System.Web.UI.MobileControls.Form
    Protected WithEvents frmConfirmaUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Panel1 As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelConfirmaUbicacionPS As System.Web.UI.MobileControls.Panel
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents frmCapacidadUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelCapacidadUbicacion As System.Web.UI.MobileControls.Panel

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Command offered on each row of olConjuntos. Page_Load recreates it on every request, and
    ''' addCommand attaches it to the list when the list shows a row's commands.
    ''' </summary>
    Public cmdSelConjunto As ObjectListCommand

    'NOTA: el Diseñador de Web Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Web Forms.
    'No lo modifique con el editor de código.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    Dim valorFormulario As Integer = 0

    ''' <summary>
    ''' Builds one string from every request parameter key that begins with "_ctl", in key order.
    ''' Do...Loop While tests after the body, so the key at the current index is always examined
    ''' before the stop test. The loop ends once the "ASP.NET_SessionId" key has been examined or
    ''' all keys are used. For keys "_ctl0", "x", "_ctl1:btn" the result is "_ctl0_ctl1:btn", and
    ''' with no match it stays Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim Cadena As String = Nothing

        Dim CadenaQueryString As String

        Dim pos As Integer


        Do

            CadenaQueryString = Me.Page.Request.Params.Keys(CInt(i))
            pos = InStr(CadenaQueryString, "_ctl")
            If pos = 1 Then Cadena += CadenaQueryString
            i += 1

        Loop While i < Me.Page.Request.Params.Count And CadenaQueryString <> "ASP.NET_SessionId"

        Return Cadena
    End Function



    ''' <summary>
    ''' Decides whether the head pallet of IDConjunto should go to a picking-aisle location. It
    ''' loads the pallet's Conjunto record, then the CriterioSurtido of its company and product, and
    ''' only lists PasilloSurtido rows when AplicaCaducidad is "NO". It returns True at the first
    ''' row for which Resurtido_Class.RequiereResurtido reports True, after writing that row's
    ''' location under the keys ending in "PS", which _ActivafrmConfirmaUbicacionPS and
    ''' cmdAceptaUbicacionPS_Click read. Any lookup error yields False.
    ''' </summary>
    Private Function _ValidaPasilloSurtido() As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim CriterioSurtido As New CriterioSurtido_Class
        Dim PasilloSurtido As New PasilloSurtido_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim ds As New DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim i, c As Integer
        Dim RequiereAsignacion As Boolean = False
        Dim _IDConjunto As String

        _IDConjunto = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))

        ' A missing value becomes "" so that Split still returns one element and index 0 exists.
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        Conjunto.IDConjunto = arrStrIdconjunto(0)
        Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not Conjunto.Err Then
            CriterioSurtido.IDCompania = Conjunto.IDCompania
            CriterioSurtido.IDProducto = Conjunto.IDProducto
            CriterioSurtido.SeleccionaProceso()
            If Not CriterioSurtido.Err Then
                If CriterioSurtido.AplicaCaducidad = "NO" Then
                    PasilloSurtido.IDBodega = Conjunto.IDBodega
                    PasilloSurtido.IDCompania = Conjunto.IDCompania
                    PasilloSurtido.IDProducto = Conjunto.IDProducto
                    PasilloSurtido.IDTipoReposicion = 2
                    ds = PasilloSurtido.Selecciona(PasilloSurtido_Class.TipoConsulta.ProductoTipoReposicion)
                    If Not PasilloSurtido.Err Then
                        dt = ds.Tables(0)
                        If dt.Rows.Count > 0 Then
                            '/// Valida si hay reserva para el proceso de surtido    
                            i = 0
                            c = dt.Rows.Count
                            ' The loop condition stops at the first row that needs restocking, so
                            ' the stored PS location is that of the first qualifying row in query
                            ' order. When no row qualifies nothing is written, and any PS values
                            ' stored earlier stay as they were.
                            Do While i < c And RequiereAsignacion = False
                                dr = dt.Rows(i)
                                Dim objResurtido As New Resurtido_Class
                                objResurtido.RellenaPS = "NO"
                                If objResurtido.RequiereResurtido(CLng(dr("IDBodega")), CLng(dr("IDUbicacion")), CLng(dr("IDCompania")), CStr(dr("IDProducto"))) Then
                                    RequiereAsignacion = True
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacionPS", CStr(dr("IDUbicacion")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDAreaPS", CStr(dr("IDArea")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDSectorPS", CStr(dr("IDSector")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDPasilloPS", CStr(dr("IDPasillo")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "IDLadoPS", CStr(dr("IDLado")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "PosXPS", CStr(dr("PosX")))
                                    VariablesRF.Escribe(Me.User.Identity.Name, "PosYPS", CStr(dr("PosY")))
                                    ' A null NombreUbicacion is passed on as Nothing instead of
                                    ' DBNull, because CStr of DBNull would throw.
                                    VariablesRF.Escribe(Me.User.Identity.Name, "NombreUbicacionPS", CStr(IIf(dr.IsNull("NombreUbicacion"), Nothing, dr("NombreUbicacion"))))
                                End If
                                i += 1
                            Loop
                        End If
                    End If
                End If
            End If
        End If
        ' ds starts as a new empty DataSet, while dt stays unassigned unless the aisle query ran;
        ' that is why dt is checked for Nothing before it is disposed.
        If Not ds Is Nothing Then
            ds.Dispose()
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
        End If
        CriterioSurtido = Nothing
        ds = Nothing
        dt = Nothing
        Conjunto = Nothing
        PasilloSurtido = Nothing
        VariablesRF = Nothing
        Return RequiereAsignacion

    End Function

    ''' <summary>
    ''' Undoes ApartaConjuntoParaConfirmaUbica for the head pallet after a failed confirmation. It
    ''' returns the error text, or Nothing on success, and also leaves that value in the shared
    ''' error label, so callers append the result to their own message.
    ''' </summary>
    Private Function _RechazaConjuntoConfirma() As String
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")

        Dim _ConfirmaUbica As ConfirmaUbica_Class
        Dim VariablesRF As VariablesRF_Class
        Dim _IDConjunto As String

        _ConfirmaUbica = New ConfirmaUbica_Class
        VariablesRF = New VariablesRF_Class

        _IDConjunto = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _ConfirmaUbica.RechazaConjuntoParaConfirmaUbica(_IDConjunto.Split(",")(0), Me.User.Identity.Name)
        If Not _ConfirmaUbica.Err Then
            lblerror.Text = Nothing
        Else
            lblerror.Text = _ConfirmaUbica.ErrorStr
        End If
        _ConfirmaUbica = Nothing
        Return lblerror.Text

    End Function


    ''' <summary>
    ''' Confirms the location of the head pallet: it reserves the pallet for confirmation, then
    ''' calls ConfirmaUbicacion with the stored IDRol. After success it moves the head of IDConjunto
    ''' to PalletSaved. It records in ValorFormulario whether the list is now empty ("1") or not
    ''' ("2") for cmdAceptarCapacidadUbicacion_Click, and shows the remaining-capacity form. On
    ''' failure the confirmation reservation is released and both messages are joined in the error
    ''' label; callers detect failure only through that label.
    ''' </summary>
    Private Sub _ConfirmaUbicacionConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblPallet As Label = PanelSeleccionUbicacion.Content.FindControl("lblPallet")
        Dim txtUbicacion As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim _VariablesRF As VariablesRF_Class
        Dim _ConfirmaUbica As ConfirmaUbica_Class
        Dim _Pallet As String
        Dim _IDConjunto As String
        Dim _IDRol As Long

        _VariablesRF = New VariablesRF_Class
        _ConfirmaUbica = New ConfirmaUbica_Class

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        _Pallet = arrStrIdconjunto(0)
        ' CInt throws when IDRol is empty or not numeric; _UsuarioBodega stores it when a new
        ' process starts.
        _IDRol = CInt(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        Dim Palletsave As String = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "PalletSaved")
        Palletsave = IIf(Palletsave = Nothing, "", Palletsave)
        _ConfirmaUbica.ApartaConjuntoParaConfirmaUbica(_Pallet, Me.User.Identity.Name)
        If Not _ConfirmaUbica.Err Then
            Dim _ConfirmaUbicaNueva As New ConfirmaUbica_Class
            _ConfirmaUbica.ConfirmaUbicacion(_Pallet, Me.User.Identity.Name, _IDRol, 0)
            If Not _ConfirmaUbica.Err Then
                ' Length 2 means one pending pallet, because "A," splits to {"A",""}. The list is
                ' emptied, and IDUbicacion is taken from the location text box so the capacity
                ' form reads the location just used.
                If arrStrIdconjunto.Length = 2 Then
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", "")
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", txtUbicacion.Text)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "ValorFormulario", "1")
                    _VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmCapacidadUbicacion")
                    ' The capacity form is built inside this call, before the Elimina calls below
                    ' remove IDUbicacion and NombreUbicacion, so confirmaCapaciadadUbicacion still
                    ' reads the confirmed location. Moving that clean-up above this call would
                    ' leave the capacity form without a location.
                    _ActivaForma("frmCapacidadUbicacion")
                Else
                    ' Drops the head: "B,A," becomes "A,". "B" is prepended to PalletSaved, so ""
                    ' becomes "B,", and then "A,B," after the next pallet.
                    _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "PalletSaved", _Pallet & "," & Palletsave)
                    _VariablesRF.Escribe(Me.User.Identity.Name, "ValorFormulario", "2")
                    _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmCapacidadUbicacion")
                    _ActivaForma("frmCapacidadUbicacion")
                End If
                ' The chosen location is cleared, so the next head pallet starts with no location
                ' stored and an empty text box.
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDArea")
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDLado")
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDNave")
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDPasillo")
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDSector")
                _VariablesRF.Elimina(Me.User.Identity.Name, "IDUbicacion")
                _VariablesRF.Elimina(Me.User.Identity.Name, "NombreUbicacion")
                _VariablesRF.Elimina(Me.User.Identity.Name, "PosX")
                _VariablesRF.Elimina(Me.User.Identity.Name, "PosY")
                txtUbicacion.Text = Nothing
            Else
                ' Releases the confirmation reservation taken above and puts its error text, if
                ' any, after the confirmation error.
                lblerror.Text = _ConfirmaUbica.ErrorStr & _RechazaConjuntoConfirma()
            End If
        Else
            lblerror.Text = _ConfirmaUbica.ErrorStr
        End If
        _ConfirmaUbica = Nothing
        _VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Entry point of cmdAceptaConfirmaUbicacion_Click. The confirmation itself is done by
    ''' _ConfirmaUbicacionConjunto, which reports problems only through the shared error label.
    ''' </summary>
    Private Sub _ConsultaUbicacion()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim _Bodega As Long
        Dim _IDUbicacion As Long

        _Bodega = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        '// Confirmar la ubicación del conjunto
        _ConfirmaUbicacionConjunto()

    End Sub
    ''' <summary>
    ''' Copies every field of a Localidad into the per-user variables that _CargaUbicacion reads to
    ''' fill frmConfirmaUbicacion. The structure arrives by value and is only read here.
    ''' </summary>
    Private Sub _GuardaDatosUbicacion(ByVal _VariablesRF As VariablesRF_Class, ByVal _DatosUbicacion As Localidad)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", CStr(_DatosUbicacion.IDUbicacion))
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDNave", CStr(_DatosUbicacion.IDNave))
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDArea", CStr(_DatosUbicacion.IDArea))
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDSector", CStr(_DatosUbicacion.IDSector))
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDPasillo", _DatosUbicacion.IDPasillo)
        _VariablesRF.Escribe(Me.User.Identity.Name, "IDLado", CStr(_DatosUbicacion.IDLado))
        _VariablesRF.Escribe(Me.User.Identity.Name, "PosX", CStr(_DatosUbicacion.PosX))
        _VariablesRF.Escribe(Me.User.Identity.Name, "PosY", CStr(_DatosUbicacion.PosY))
        _VariablesRF.Escribe(Me.User.Identity.Name, "NombreUbicacion", _DatosUbicacion.NombreUbicacion)
    End Sub
    ''' <summary>
    ''' Loads the location for the stored IDBodega and IDUbicacion, saves its fields through
    ''' _GuardaDatosUbicacion, then sets FormaActual and shows frmConfirmaUbicacion. A lookup error
    ''' only sets the error label and leaves FormaActual unchanged.
    ''' </summary>
    Private Sub _ConfirmacionUbicacionConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubicacion As New Ubicacion_Class
        Dim _DatosUbicacion As Localidad
        Dim _Bodega As Long
        Dim _IDUbicacion As Long

        _Bodega = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _IDUbicacion = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _Ubicacion.IDBodega = _Bodega
        _Ubicacion.IDUbicacion = _IDUbicacion
        _Ubicacion.SeleccionaProceso()
        If Not _Ubicacion.Err Then
            _DatosUbicacion.Reinicia()
            _Ubicacion.IDUsuario = Me.User.Identity.Name
            _DatosUbicacion.AsignaUbicacion(_Ubicacion)
            _GuardaDatosUbicacion(_VariablesRF, _DatosUbicacion)
            _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
            _ActivaForma("frmConfirmaUbicacion")
        Else
            lblerror.Text = _Ubicacion.ErrorStr
        End If
        _Ubicacion = Nothing
        _VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Assigns the head pallet to the stored IDUbicacion, which _ValidaUbicacion has just written
    ''' from the typed value, through UbicaManual_Class.AsignaUbicacion. The location fields it
    ''' returns are saved for the confirmation form. The form changes only while the error label is
    ''' still empty; otherwise the label takes UbicaManual's error text.
    ''' </summary>
    Private Sub _UbicacionConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _UbicaManual As New UbicaManual_Class
        Dim _DatosUbicacion As Localidad
        Dim _Bodega As Long
        Dim _IDUbicacion As Long
        Dim _Pallet As String
        Dim _IDConjunto As String
        Dim _IDRol As Long

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        _Bodega = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
        _IDRol = CInt(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))
        _Pallet = arrStrIdconjunto(0)
        _IDUbicacion = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion")
        _UbicaManual.AsignaUbicacion(_Pallet, Me.User.Identity.Name, _IDRol, _Bodega, _IDUbicacion)
        If Not _UbicaManual.Err Then
            _DatosUbicacion.Reinicia()
            _DatosUbicacion.AsignaUbicaManual(_UbicaManual)
            _GuardaDatosUbicacion(_VariablesRF, _DatosUbicacion)
            If lblerror.Text = Nothing Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                _ActivaForma("frmConfirmaUbicacion")
            Else
                lblerror.Text = _UbicaManual.ErrorStr
            End If
        Else
            lblerror.Text = _UbicaManual.ErrorStr
        End If

        _UbicaManual = Nothing
        _VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Chooses the path after a location is typed. A pallet whose location query returns
    ''' IDUbicacion 0 is assigned with _UbicacionConjunto; any other pallet goes through
    ''' _ConfirmacionUbicacionConjunto with the typed location. Both paths end with FormaActual set
    ''' to frmConfirmaUbicacion on success, which cmdAceptaUbicacion_Click relies on.
    ''' </summary>
    Private Sub _ConsultaConfirmaUbicacionConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubica As New Ubica_Class
        Dim _Pallet As String
        Dim _IDConjunto As String

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        _Pallet = arrStrIdconjunto(0)
        _Ubica.ConsultaConjuntoParaUbica(_Pallet)
        If Not _Ubica.Err Then
            If _Ubica.IDUbicacion = 0 Then
                _UbicacionConjunto()
            Else
                _ConfirmacionUbicacionConjunto()
            End If
        Else
            lblerror.Text = _Ubica.ErrorStr
        End If
        _Ubica = Nothing

    End Sub
    ''' <summary>
    ''' Releases every pending pallet in IDConjunto. The loop stops at Length - 2 to skip the empty
    ''' element after the trailing comma, so "B,A," releases "B" and then "A". A failure does not
    ''' stop the loop: each one is appended as "Conjunto: &lt;code&gt; &lt;error&gt;. ", and the
    ''' returned text is Nothing only when all releases succeed. Pallets already moved to
    ''' PalletSaved are not included.
    ''' </summary>
    Private Function _RechazaConjunto() As String
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubica As New Ubica_Class
        Dim _Pallet As String
        Dim _IDConjunto As String

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrid() As String = _IDConjunto.Split(",")
        lblerror.Text = Nothing
        For i As Integer = 0 To arrid.Length - 2
            _Pallet = arrid(i)
            _Ubica = New Ubica_Class
            _Ubica.RechazaConjuntoParaUbica(_Pallet, Me.User.Identity.Name)
            If _Ubica.Err Then
                lblerror.Text += "Conjunto: " & arrid(i) & " " & _Ubica.ErrorStr & ". "
            End If
        Next
        _Ubica = Nothing
        Return lblerror.Text

    End Function

    ''' <summary>
    ''' Reserves the head pallet for placement, then picks the next form. frmConfirmaUbicacionPS is
    ''' shown when _ValidaPasilloSurtido found a picking-aisle location; otherwise
    ''' frmSeleccionUbicacion is shown for a typed location. A failed reservation only sets the
    ''' error label.
    ''' </summary>
    Private Sub _ApartaUbicacionConjunto(ByVal _Ubica As Ubica_Class)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Pallet As String
        Dim _IDConjunto As String

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrid() As String = _IDConjunto.Split(",")
        _Pallet = arrid(0)
        _Ubica.ApartaConjuntoParaUbica(_Pallet, Me.User.Identity.Name)
        If Not _Ubica.Err Then
            If _ValidaPasilloSurtido() Then
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacionPS")
                _ActivaForma("frmConfirmaUbicacionPS")
            Else
                _VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                _ActivaForma("frmSeleccionUbicacion")
            End If
        Else
            lblerror.Text = _Ubica.ErrorStr
        End If

        _VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Queries the head pallet's current location. IDUbicacion 0 means none is assigned, so the
    ''' pallet is reserved and routed by _ApartaUbicacionConjunto. Otherwise the existing location
    ''' is stored as IDUbicacion and the confirmation form is prepared from it.
    ''' </summary>
    Private Sub _ConsultaUbicacionConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Ubica As New Ubica_Class
        Dim _Pallet As String
        Dim _IDConjunto As String

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        _Pallet = arrStrIdconjunto(0)
        _Ubica.ConsultaConjuntoParaUbica(_Pallet)
        If Not _Ubica.Err Then
            If _Ubica.IDUbicacion = 0 Then
                _ApartaUbicacionConjunto(_Ubica)
            Else
                _VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", CStr(_Ubica.IDUbicacion))
                _ConfirmacionUbicacionConjunto()
            End If
        Else
            lblerror.Text = _Ubica.ErrorStr
        End If
        _Ubica = Nothing
        _VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Checks that the head code exists, first as a Conjunto key and then as a Contenedor. In
    ''' either case it continues with _ConsultaUbicacionConjunto, which may reserve the pallet,
    ''' write variables and change the active form. Callers see the outcome only through the error
    ''' label.
    ''' </summary>
    Private Sub _ConsultaConjunto()
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As New VariablesRF_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _Contenedor As New Contenedor_Class
        Dim _IDConjunto As String
        Dim _Pallet As String

        _IDConjunto = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
        Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
        _Pallet = arrStrIdconjunto(0)

        _Conjunto.IDConjunto = _Pallet
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not _Conjunto.Err Then
            _ConsultaUbicacionConjunto()
        Else
            _Contenedor.IDContenedor = _Pallet
            _Contenedor.SeleccionaProceso()
            If Not _Contenedor.Err Then
                _ConsultaUbicacionConjunto()

            Else
                ' Neither record exists, so the error is set and the caller removes the unknown
                ' code from the head of the list.
                lblerror.Text = "No existe ningún pallet o contenedor con la información indicada"
            End If
        End If
        _Conjunto = Nothing
        _Contenedor = Nothing
        _VariablesRF = Nothing

    End Sub

    ''' <summary>
    ''' Accepts any non-blank typed location: it stores the text as IDUbicacion together with the
    ''' name the query returns, and returns True. cmdAceptaUbicacion_Click has already rejected
    ''' non-numeric text before calling this.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean
        Dim txtId As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegreso As Boolean = False
        Dim nombre As String = Nothing

        Dim db As New DBNew_Class
        bRegreso = False
        If Trim(txtId.Text) <> Nothing Then

            bRegreso = True
            ' Single quotes in the typed text are doubled so that the text stays inside the SQL
            ' string literal.
            nombre = db.ObtienePrimerDato("Select NombreUbicacion from Ubicacion Where IDUbicacion = '" & Replace(txtId.Text, "'", "''") & "'")
            VariablesRF.Escribe(Me.User.Identity.Name, "NombreUbicacion", nombre)
            VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", Trim(txtId.Text))

        Else
            lblerror.Text = "Falta la ubicación"
        End If

        VariablesRF = Nothing
        Return bRegreso
    End Function

    ''' <summary>
    ''' Adds the scanned code to the front of IDConjunto, which ends in a comma whenever it is not
    ''' empty: "" becomes "A,", then "B,A,". The head element is therefore always the newest code,
    ''' and the one every later step processes. Returns False, with the error label set, for a blank
    ''' or repeated code.
    ''' </summary>
    Private Function _ValidaConjunto() As Boolean
        Dim txtPallet As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegreso As Boolean = False
        Dim IDConjunto As String

        bRegreso = False
        If Trim(txtPallet.Text) <> Nothing Then

            IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
            IDConjunto = IIf(IDConjunto = Nothing, "", IDConjunto)
            ' Prefixing a comma to the list and wrapping the code in commas makes only whole
            ' entries match. With "AB," stored, code "A" looks for ",A," in ",AB," and is
            ' accepted, while code "AB" finds ",AB," and is rejected.
            If Not ("," & IDConjunto).Contains("," & Trim(txtPallet.Text) & ",") Then
                bRegreso = True
                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", Trim(txtPallet.Text) & "," & IDConjunto)
            Else
                lblerror.Text = "El pallet fue agregado previamente"
            End If
        Else
            lblerror.Text = "Falta el pallet o contenedor"
        End If

        VariablesRF = Nothing
        Return bRegreso
    End Function
    ''' <summary>
    ''' Guards button actions against stale or out-of-order posts. It returns True only while the
    ''' stored URL is this page and the stored FormaActual equals the form the caller expects. On
    ''' False it writes the out-of-sequence message; the caller then shows frmError, whose accept
    ''' button returns the user to FormaActual.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim VariablesRF As New VariablesRF_Class
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")

        _ValidaForma = False

        If VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> VariablesRF.Valor Then
                lblerror.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                _ValidaForma = False
            Else
                _ValidaForma = True
            End If
        Else
            lblerror.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ValidaForma = False
        End If

        VariablesRF = Nothing
    End Function

    ''' <summary>
    ''' Resumes after an error. On this page it reactivates the form named by FormaActual, so
    ''' whatever a handler stored there before showing frmError is where the user lands. If the
    ''' stored URL names another page, the user is sent there.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim VariablesRF As New VariablesRF_Class
        Dim URL As String

        URL = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If URL = "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(VariablesRF.Valor)
        Else
            Me.RedirectToMobilePage(URL)
        End If

        VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Ends the process. FormaSubMenu is read before the per-user Elimina call, so its value
    ''' survives for the redirect. The user goes to the index page for that submenu, or for
    ''' "TareaAutomatica" when none was stored.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim VariablesRF As New VariablesRF_Class
        Dim Submenu As String = Nothing

        VariablesRF.IDUsuario = Me.User.Identity.Name
        Submenu = VariablesRF.ObtieneValor(Me.User.Identity.Name, "FormaSubMenu")
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        If Submenu = Nothing Then Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica") Else Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & Submenu)
    End Sub

    ''' <summary>
    ''' Fills the confirmation labels from the location variables saved by _GuardaDatosUbicacion.
    ''' The numeric fields are converted implicitly from the stored strings, so an empty or
    ''' non-numeric value throws here.
    ''' </summary>
    Private Sub _CargaUbicacion()

        Dim _lblUbicacion As Label = PanelConfirmaUbicacion.Content.FindControl("lblUbicacion")
        Dim _lblArea As Label = PanelConfirmaUbicacion.Content.FindControl("lblArea")
        Dim _lblSector As Label = PanelConfirmaUbicacion.Content.FindControl("lblSector")
        Dim _lblPasillo As Label = PanelConfirmaUbicacion.Content.FindControl("lblPasillo")
        Dim _lblLado As Label = PanelConfirmaUbicacion.Content.FindControl("lblLado")
        Dim _lblXY As Label = PanelConfirmaUbicacion.Content.FindControl("lblXY")
        Dim _lblNombreUbicacion As Label = PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim _VariablesRF As VariablesRF_Class
        Dim _IDNave As Integer
        Dim _IDArea As Integer
        Dim _IDSector As Integer
        Dim _IDPasillo As String
        Dim _IDUbicacion As Integer
        Dim _IDLado As Integer
        Dim _PosX As Integer
        Dim _PosY As Integer


        _VariablesRF = New VariablesRF_Class

        _IDNave = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDNave")
        _IDArea = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArea")
        _IDSector = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDSector")
        _IDPasillo = Trim(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDPasillo"))
        _IDLado = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDLado")
        _PosX = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosX")
        _PosY = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosY")
        _IDUbicacion = CLng(_VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))


        _lblArea.Text = CStr(_IDArea)
        _lblSector.Text = CStr(_IDSector)
        _lblPasillo.Text = _IDPasillo
        _lblLado.Text = CStr(_IDLado)
        _lblXY.Text = CStr(_PosX) & ", " & CStr(_PosY)
        _lblUbicacion.Text = CStr(_IDUbicacion)
        _lblNombreUbicacion.Text = _VariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion")


        _VariablesRF = Nothing
    End Sub


    ''' <summary>
    ''' Blanks the labels and the error label before loading. frmConfirmaUbicacion is shown only if
    ''' the error label is still empty after _CargaUbicacion; otherwise frmError is shown.
    ''' </summary>
    Private Sub _ActivafrmConfirmaUbicacion()
        Dim _lblUbicacion As Label = PanelConfirmaUbicacion.Content.FindControl("lblUbicacion")
        Dim _lblArea As Label = PanelConfirmaUbicacion.Content.FindControl("lblArea")
        Dim _lblSector As Label = PanelConfirmaUbicacion.Content.FindControl("lblSector")
        Dim _lblPasillo As Label = PanelConfirmaUbicacion.Content.FindControl("lblPasillo")
        Dim _lblLado As Label = PanelConfirmaUbicacion.Content.FindControl("lblLado")
        Dim _lblXY As Label = PanelConfirmaUbicacion.Content.FindControl("lblXY")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")


        _lblArea.Text = Nothing
        _lblSector.Text = Nothing
        _lblPasillo.Text = Nothing
        _lblLado.Text = Nothing
        _lblXY.Text = Nothing
        _lblUbicacion.Text = Nothing
        lblerror.Text = Nothing


        _CargaUbicacion()

        If lblerror.Text = Nothing Then
            Me.ActiveForm = frmConfirmaUbicacion
        Else
            _ActivaForma("frmError")
        End If

    End Sub

    ''' <summary>
    ''' Shows the picking-aisle location found by _ValidaPasilloSurtido, read from the PS variables.
    ''' It also empties the confirmation box, so the operator types the location afresh and
    ''' ValidaUbicacionPS can compare that entry with IDUbicacionPS.
    ''' </summary>
    Private Sub _ActivafrmConfirmaUbicacionPS()
        Dim _lblAreaPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblAreaPS")
        Dim _lblSectorPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblSectorPS")
        Dim _lblPasilloPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblPasilloPS")
        Dim _lblLadoPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblLadoPS")
        Dim _lblXYPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblXYPS")
        Dim _lblNombreUbicacionPS As Label = PanelConfirmaUbicacionPS.Content.FindControl("lblNombreUbicacionPS")
        Dim _txtidUbicacionPS As TextBox = PanelConfirmaUbicacionPS.Content.FindControl("txtIDUbicacionPS")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As VariablesRF_Class
        VariablesRF = New VariablesRF_Class

        '//Datos del pasillo para surtir
        _lblAreaPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDAreaPS")
        _lblSectorPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDSectorPS")
        _lblPasilloPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDPasilloPS")
        _lblLadoPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDLadoPS")
        _lblNombreUbicacionPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreUbicacionPS")
        _lblXYPS.Text = VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosXPS") & "," & VariablesRF.ObtieneValor(Me.User.Identity.Name, "PosYPS")
        _txtidUbicacionPS.Text = Nothing

        Me.ActiveForm = frmConfirmaUbicacionPS

    End Sub

    ''' <summary>
    ''' Records frmSeleccionUbicacion as FormaActual itself, then shows the head of IDConjunto, the
    ''' pallet now waiting for a location, and clears the location box and the error label.
    ''' </summary>
    Private Sub _ActivafrmSeleccionUbicacion()
        Dim txtId As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblPallet As Label = PanelSeleccionUbicacion.Content.FindControl("lblPallet")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Conjunto As String
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        Conjunto = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
        Conjunto = IIf(Conjunto = Nothing, "", Conjunto)

        Dim arrStrIdconjunto() As String = Conjunto.Split(",")
        '// imprime el último conjunto agregado.
        lblPallet.Text = arrStrIdconjunto(0)
        txtId.Text = Nothing
        lblerror.Text = Nothing

        Me.ActiveForm = frmSeleccionUbicacion

    End Sub
    ''' <summary>
    ''' Clears the code box and the error label; the callers set FormaActual.
    ''' </summary>
    Private Sub _ActivafrmSeleccionConjunto()
        Dim namelist As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")

        namelist.Text = Nothing
        lblerror.Text = Nothing
        Me.ActiveForm = frmSeleccionConjunto

    End Sub
    ''' <summary>
    ''' Maps a form name to its setup routine. _ErrorResume and Page_Load pass stored FormaActual
    ''' values straight in, so each name stored there must appear in this list, and an unknown name
    ''' leaves the active form unchanged. "frmDetallePallets" maps to location selection, so
    ''' resuming from the detail list returns to frmSeleccionUbicacion. "frmMenu" ends the process
    ''' through _MenuPrincipal.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        ' //// Activa la forma que se envia como parametro
        '//// Tambien tiene la finalidad de asignar informacion para cada una de las formas
        Select Case NombreForma
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "frmSeleccionUbicacion"
                _ActivafrmSeleccionUbicacion()
            Case "frmDetallePallets"
                _ActivafrmSeleccionUbicacion()
            Case "frmConfirmaUbicacion"
                _ActivafrmConfirmaUbicacion()
            Case "frmConfirmaUbicacionPS"
                _ActivafrmConfirmaUbicacionPS()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = frmError
            Case "frmNoAcceso"
                Me.ActiveForm = frmNoAcceso
            Case "frmCapacidadUbicacion"
                confirmaCapaciadadUbicacion()
        End Select
    End Sub

    ''' <summary>
    ''' Shows how many more pallets the confirmed location can take: its Capacidad minus the pallets
    ''' that Conjunto.CuentaPorCondicion counts at the same bodega and location. For a capacity of 4
    ''' with 3 pallets counted, the label shows 1. When called from _ConfirmaUbicacionConjunto, it
    ''' reads IDBodega, IDUbicacion and NombreUbicacion before they are deleted there. It ends on
    ''' frmCapacidadUbicacion even when the location lookup failed.
    ''' </summary>
    Private Sub confirmaCapaciadadUbicacion()
        Dim TxtPallet As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDConjunto")
        Dim TxtIDUbicacion As TextBox = PanelSeleccionConjunto.Content.FindControl("txtIDUbicacion")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblCapacidadDisponible As Label = PanelCapacidadUbicacion.Content.FindControl("lblCapacidadDisponible")
        Dim ubicacion As New Ubicacion_Class
        Dim Conjunto As New Conjunto_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim db As New DBNew_Class
        Dim NombreUbicacion As String
        NombreUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreUbicacion")
        ubicacion.IDBodega = CLng(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        ubicacion.IDUbicacion = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacion"))
        ubicacion.SeleccionaProceso()
        If Not ubicacion.Err Then
            Conjunto.IDBodega = ubicacion.IDBodega
            Conjunto.IDUbicacion = ubicacion.IDUbicacion()
            Dim sal As Double
            Dim cantidad As Double
            cantidad = ubicacion.Capacidad.ToString()
            sal = Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorUbicacionPosicion, Conjunto_Class.TipoCuenta.CuentaPallet)
            ' Val returns Doubles, and their difference is converted implicitly to the label text;
            ' a count above the capacity shows a negative number.
            lblCapacidadDisponible.Text = Val(cantidad) - Val(sal)
            lblerror.Text = Nothing
        Else
            lblerror.Text = ubicacion.ErrorStr
        End If
        TxtPallet.Text = Nothing
        Me.ActiveForm = frmCapacidadUbicacion
    End Sub

    ''' <summary>
    ''' Continues after the capacity screen using ValorFormulario from _ConfirmaUbicacionConjunto. A
    ''' value of 1 means the pending list was emptied, so a new scan starts. Any other value,
    ''' including the 2 written while pallets remain, goes to location selection for the next head
    ''' pallet. The flag is then removed.
    ''' </summary>
    Public Sub cmdAceptarCapacidadUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        Dim val As Integer = VariablesRF.ObtieneValor(Me.User.Identity.Name, "ValorFormulario")
        If val = 1 Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
            _ActivaForma("frmSeleccionConjunto")
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        End If
        VariablesRF.Elimina(Me.User.Identity.Name, "ValorFormulario")
    End Sub

    ''' <summary>
    ''' Prepares a new process. The user must have exactly one bodega, which is stored as IDBodega.
    ''' When the session has no role, the role is loaded from IDRol; otherwise the session role
    ''' overwrites IDRol. Any other bodega count, a query error, or a missing IDRol returns False
    ''' with a message in the error label.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim UsuarioBodega As New UsuarioBodegaCompania_Class
        Dim _IDUsuario As String
        Dim _Bodega As Long
        Dim ds As DataSet
        Dim bRegreso As Boolean = True

        _IDUsuario = Me.User.Identity.Name
        lblerror.Text = Nothing

        UsuarioBodega.IDUsuario = _IDUsuario
        ds = UsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not UsuarioBodega.Err Then
            If ds.Tables(0).Rows.Count = 1 Then
                _Bodega = ds.Tables(0).Rows(0)("IDBodega")
                VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", _Bodega.ToString)
                If Me.Session("Rol") = Nothing Then
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not VariablesRF.Err Then
                        Me.Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        bRegreso = False
                    End If
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString())
                End If
                If bRegreso = False Then
                    lblerror.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                bRegreso = False
                lblerror.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If

        Else
            bRegreso = False
            lblerror.Text = UsuarioBodega.ErrorStr
        End If

        UsuarioBodega = Nothing
        VariablesRF = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return bRegreso
    End Function

    ''' <summary>
    ''' Checks module access for the user and Session("Rol") with Seguridad_Class.Valida. It stores
    ''' the answer as PermisoModulo "SI" or "NO", and on refusal writes the message shown on
    ''' frmNoAcceso. InicioProceso False adds a longer text about an unfinished process; Page_Load
    ''' passes True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean

        Dim lblerror As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim Seguridad As New Seguridad_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim _regreso As Boolean = False

        If Not Seguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 8, 10, 5) Then  'Seguridad para retiros automaticos

            lblerror.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblerror.Text += " Verifique los permisos con el administrador del sistema para el rol " & Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name + " porque se quedo el proceso del modulo sin terminar"
            End If
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            _regreso = True
        End If

        VariablesRF = Nothing

        Return _regreso


    End Function

    ''' <summary>
    ''' Validates the location typed on frmConfirmaUbicacionPS. It must be non-blank, numeric, and
    ''' equal to the stored IDUbicacionPS once both are converted with CLng, so "0042" matches 42.
    ''' Each failure sets its own message in the error label.
    ''' </summary>
    Private Function ValidaUbicacionPS() As Boolean
        Dim txtIDUbicacionPS As TextBox = PanelConfirmaUbicacionPS.Content.FindControl("txtIDUbicacionPS")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim bRegreso As Boolean = False

        If Trim(txtIDUbicacionPS.Text) <> Nothing Then
            If IsNumeric(txtIDUbicacionPS.Text) Then

                If CLng(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionPS")) = CLng(Trim(txtIDUbicacionPS.Text)) Then
                    bRegreso = True
                Else
                    lblerror.Text = "La ubicación confirmada no corresponde con la ubicación indicada "
                End If
            Else
                lblerror.Text = "El IDUbicación debe ser un valor númerico"
            End If
        Else
            lblerror.Text = "No ha indicado la ubicación"
        End If

        VariablesRF = Nothing
        Return bRegreso
    End Function

    ''' <summary>
    ''' Places the head pallet at the picking-aisle location. After the form and the typed location
    ''' are checked, UbicaManual_Class.AsignaUbicacion assigns IDUbicacionPS; then the pallet is
    ''' reserved for confirmation and ConfirmaUbicacion is called. On success the list advances as
    ''' in _ConfirmaUbicacionConjunto but without the capacity screen.
    ''' </summary>
    Public Sub cmdAceptaUbicacionPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim _ConfirmaUbica As New ConfirmaUbica_Class
        Dim _Pallet, _IDConjunto As String
        Dim _IDRol As Long
        Dim _UbicaManual As New UbicaManual_Class

        If _ValidaForma("frmConfirmaUbicacionPS") Then
            If ValidaUbicacionPS() Then

                Dim bodega As Long = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega")
                _IDRol = CInt(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))


                _IDConjunto = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
                _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
                Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")
                _Pallet = arrStrIdconjunto(0)
                Dim Palletsave As String = VariablesRF.ObtieneValor(Me.User.Identity.Name, "PalletSaved")
                Palletsave = IIf(Palletsave = Nothing, "", Palletsave)
                Dim _IDUbicacion As Long
                _IDUbicacion = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDUbicacionPS")
                _UbicaManual.AsignaUbicacion(_Pallet, Me.User.Identity.Name, _IDRol, bodega, _IDUbicacion)
                If Not _UbicaManual.Err Then
                    _ConfirmaUbica.ApartaConjuntoParaConfirmaUbica(_Pallet, Me.User.Identity.Name)
                    If Not _ConfirmaUbica.Err Then
                        Dim _ConfirmaUbicaNueva As New ConfirmaUbica_Class
                        _ConfirmaUbica.ConfirmaUbicacion(_Pallet, Me.User.Identity.Name, _IDRol, 0)
                        If Not _ConfirmaUbica.Err Then
                            ' Length 2 is the single-pallet case, because the list keeps its
                            ' trailing comma. Here everything is cleared and scanning starts over;
                            ' otherwise the head moves to PalletSaved and the next pallet gets
                            ' location selection.
                            If arrStrIdconjunto.Length = 2 Then
                                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", "")
                                VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                                _ActivaForma("frmSeleccionConjunto")
                            Else
                                _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)
                                VariablesRF.Escribe(Me.User.Identity.Name, "PalletSaved", _Pallet & "," & Palletsave)
                                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
                                _ActivaForma("frmSeleccionUbicacion")
                            End If
                        Else
                            ' Confirmation failed after the assignment. The confirmation
                            ' reservation is released, and IDUbicacion plus FormaActual are set so
                            ' that accepting the error opens frmConfirmaUbicacion for the PS
                            ' location instead of the PS form.
                            lblerror.Text = _ConfirmaUbica.ErrorStr & _RechazaConjuntoConfirma()
                            VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", CStr(_IDUbicacion))
                            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                            _ActivaForma("frmError")
                        End If
                    Else
                        ' The reservation failed: same resume point as the confirmation failure,
                        ' frmConfirmaUbicacion with the assigned PS location.
                        VariablesRF.Escribe(Me.User.Identity.Name, "IDUbicacion", CStr(_IDUbicacion))
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                        lblerror.Text = _ConfirmaUbica.ErrorStr
                        _ActivaForma("frmError")
                    End If
                Else
                    lblerror.Text = _UbicaManual.ErrorStr
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If

        _ConfirmaUbica = Nothing
        _UbicaManual = Nothing
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Abandons every pending pallet from the PS form. The lists are cleared only when
    ''' _RechazaConjunto released them all. Otherwise the per-pallet errors are shown, and
    ''' FormaActual still names the PS form, so accepting the error returns there.
    ''' </summary>
    Public Sub cmdCancelaUbicacionPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmConfirmaUbicacionPS") Then
            lblerror.Text = _RechazaConjunto()
            If lblerror.Text = Nothing Then
                VariablesRF.Elimina(Me.User.Identity.Name, "IDConjunto")
                VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                _ActivaForma("frmSeleccionConjunto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Lets the operator set aside the proposed picking-aisle location and type a different one.
    ''' IDConjunto and the reservation of the head pallet are left as they are.
    ''' </summary>
    Public Sub cmdOtraUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmConfirmaUbicacionPS") Then
            VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
            _ActivaForma("frmSeleccionUbicacion")
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Leaves the module for the default submenu without touching any per-user variable.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Delegates to _ErrorResume, so the next form is whatever FormaActual names.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Confirms the location prepared on frmConfirmaUbicacion. cmdAceptaUbicacion_Click also calls
    ''' it directly, and that call passes _ValidaForma only because the preceding step already wrote
    ''' frmConfirmaUbicacion to FormaActual. Success is judged only by an empty error label; in that
    ''' case _ConfirmaUbicacionConjunto has already shown the capacity form.
    ''' </summary>
    Public Sub cmdAceptaConfirmaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmConfirmaUbicacion") Then
            _ConsultaUbicacion()
            If lblerror.Text <> Nothing Then
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Handles a typed location in order: numeric check, then _ValidaUbicacion stores it, then
    ''' _ConsultaConfirmaUbicacionConjunto assigns the pallet or reloads the location. If no error
    ''' was reported, control goes straight on to cmdAceptaConfirmaUbicacion_Click, so assignment
    ''' and confirmation happen in one post. frmConfirmaUbicacion is prepared and then replaced
    ''' within the same request.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtId As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtIDUbicacion")
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionUbicacion") Then
            If IsNumeric(Trim(txtId.Text)) Then
                If _ValidaUbicacion() Then
                    _ConsultaConfirmaUbicacionConjunto()
                    If lblerror.Text <> Nothing Then
                        _ActivaForma("frmError")
                    Else
                        cmdAceptaConfirmaUbicacion_Click(sender, e)
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                lblerror.Text = "La ubicación debe ser un valor numérico"
                _ActivaForma("frmError")
            End If

        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Same release-all logic as cmdCancelaUbicacionPS_Click, here started from the
    ''' location-selection form.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionUbicacion") Then
            lblerror.Text = _RechazaConjunto()
            If lblerror.Text = Nothing Then
                VariablesRF.Elimina(Me.User.Identity.Name, "IDConjunto")
                VariablesRF.Elimina(Me.User.Identity.Name, "PalletSaved")
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                _ActivaForma("frmSeleccionConjunto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Adds one more code to the batch. _ValidaConjunto prepends the code, and _ConsultaConjunto
    ''' checks and routes it, which may reserve the pallet and write the PS variables. On success
    ''' the form is forced back to frmSeleccionConjunto so more codes can be scanned, replacing
    ''' whatever form the routing chose.
    ''' </summary>
    Public Sub cmdAgregarPallet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim VariablesRF As New VariablesRF_Class
        Dim _IDConjunto As String

        If _ValidaForma("frmSeleccionConjunto") Then
            If _ValidaConjunto() Then
                _ConsultaConjunto()
                If lblerror.Text <> Nothing Then
                    _IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
                    ' Removes the head that was just added for an unknown code: "X,B,A," becomes
                    ' "B,A,".
                    _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)
                    _ActivaForma("frmError")
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                    _ActivaForma("frmSeleccionConjunto")
                End If
            Else
                _IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
                ' A missing or empty list is replaced with ",", so the Substring step never runs
                ' on Nothing; "," then gives "".
                _IDConjunto = IIf(_IDConjunto = Nothing, ",", _IDConjunto)
                _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Finishes scanning. The last code is validated and routed as in cmdAgregarPallet_Click, but
    ''' here the form chosen by _ConsultaConjunto stays active and the head code is shown on the
    ''' location-selection label. Earlier codes in the list are handled afterwards, one at a time,
    ''' as each head is confirmed and removed.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim lblPallet As Label = PanelSeleccionUbicacion.Content.FindControl("lblPallet")
        Dim VariablesRF As New VariablesRF_Class
        Dim _IDConjunto As String
        If _ValidaForma("frmSeleccionConjunto") Then
            If _ValidaConjunto() Then
                _ConsultaConjunto()
                If lblerror.Text <> Nothing Then
                    _IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
                    _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)

                    _ActivaForma("frmError")
                Else
                    _IDConjunto = Trim(VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto"))
                    _IDConjunto = IIf(_IDConjunto = Nothing, "", _IDConjunto)
                    Dim arrStrIdconjunto() As String = _IDConjunto.Split(",")

                    lblPallet.Text = arrStrIdconjunto(0)

                End If
            Else
                _IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "IDConjunto")
                _IDConjunto = IIf(_IDConjunto = Nothing, ",", _IDConjunto)
                _IDConjunto = _IDConjunto.Substring(_IDConjunto.IndexOf(",") + 1)
                VariablesRF.Escribe(Me.User.Identity.Name, "IDConjunto", _IDConjunto)
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        VariablesRF = Nothing

    End Sub

    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        If _ValidaForma("frmSeleccionConjunto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If

    End Sub

    ''' <summary>
    ''' Lists the pallets already confirmed in this batch. PalletSaved is formatted by
    ''' GeneralRF_Module.DarFormatoSQLCadenaConComas and passed as IDConjunto to
    ''' SeleccionaLlaveContenedor, and the result is bound to olConjuntos. A missing list is treated
    ''' as "," and reported as nothing selected.
    ''' </summary>
    Public Sub cmdVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblerror As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim olConjuntos As ObjectList = PanelDetallePallets.Content.FindControl("olConjuntos")
        Dim _Conjunto As New Conjunto_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim dsGeneral As DataSet
        Dim _IDConjunto As String
        _IDConjunto = VariablesRF.ObtieneValor(Me.User.Identity.Name, "PalletSaved")
        _IDConjunto = IIf(_IDConjunto = Nothing, ",", _IDConjunto)
        _Conjunto.IDConjunto = Trim(GeneralRF_Module.DarFormatoSQLCadenaConComas(_IDConjunto))
        If _IDConjunto <> "," Then

            dsGeneral = _Conjunto.SeleccionaLlaveContenedor
            If Not _Conjunto.Err Then

                olConjuntos.DataSource = dsGeneral
                olConjuntos.MoreText = "Ver"
                olConjuntos.DataBind()
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmDetallePallets")
                Me.ActiveForm = frmDetallePallets
            Else
                lblerror.Text = _Conjunto.ErrorStr
                Me.ActiveForm = frmError
            End If
        Else
            lblerror.Text = "No se selecciono ningun Contenedor"
            Me.ActiveForm = frmError
        End If
        VariablesRF = Nothing
        _Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Any row command returns to location selection and records it as FormaActual.
    ''' </summary>
    Public Sub olConjuntos_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        Me.ActiveForm = frmSeleccionUbicacion

    End Sub

    ''' <summary>
    ''' Runs when the list shows a row's commands, and adds the "Seleccionar" command created in
    ''' Page_Load.
    ''' </summary>
    Public Sub addCommand(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olConjuntos As ObjectList = PanelDetallePallets.Content.FindControl("olConjuntos")
        olConjuntos.Commands.Add(cmdSelConjunto)
    End Sub
    Public Sub cmdCancelarTipoSalida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class

        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        Me.ActiveForm = frmSeleccionUbicacion

    End Sub

    ''' <summary>
    ''' Sets up each request. cmdSelConjunto is created on every request, before postback event
    ''' handlers run, so addCommand always has it. Only on a non-postback request does this method
    ''' check permissions, follow a stored URL that names another page, and claim the URL for this
    ''' page; it then either starts a new process or resumes the form stored in FormaActual. The
    ''' mobile style is applied last to whichever form ended up active.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VariablesRF As New VariablesRF_Class

        cmdSelConjunto = New ObjectListCommand("Seleccionar", "Seleccionar")
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' A stored URL for another page sends the user there; an empty or missing URL lets
                ' this page take over.
                If (VariablesRF.Err = False And VariablesRF.Valor <> Nothing) AndAlso VariablesRF.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx" Then
                    Me.RedirectToMobilePage(VariablesRF.Valor)
                End If
                ' Claiming the URL lets _ValidaForma and _ErrorResume recognise this page.
                ' FormaSubMenu from the query string is kept for the return redirect in
                ' _MenuPrincipal.
                VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreManualPS.aspx")
                VariablesRF.Escribe(Me.User.Identity.Name, "FormaSubMenu", Me.Page.Request.QueryString.Get("FormaSubMenu"))
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' Err on reading FormaActual means no form was stored, so a new process starts. If
                ' the bodega check fails, FormaActual is set to frmMenu, so accepting the error
                ' ends the process through _MenuPrincipal.
                If VariablesRF.Err = True Then
                    If _UsuarioBodega() Then
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                        _ActivaForma("frmSeleccionConjunto")
                    Else
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    End If
                Else
                    ' Resumes the stored form through _ActivaForma. For example,
                    ' "frmConfirmaUbicacionPS" refills the PS labels from the stored variables.
                    _ActivaForma(VariablesRF.Valor)
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        VariablesRF = Nothing
        GeneralRF_Module.AsignaEstiloRF(Me.ActiveForm)
    End Sub
    ''' <summary>
    ''' Posts that arrive after the page's view state has expired go to the timeout page instead of
    ''' being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

    ''' <summary>
    ''' Value type holding one location's fields while they are copied from a Ubicacion_Class or
    ''' UbicaManual_Class into per-user variables. Locals of this type need no New. Reinicia sets
    ''' the numbers to 0 and the strings to Nothing, and each Asigna method copies every field from
    ''' its source.
    ''' </summary>
    Protected Structure Localidad
        Public IDUbicacion As Integer
        Public IDNave As Integer
        Public IDArea As Integer
        Public IDSector As Integer
        Public IDPasillo As String
        Public IDLado As Integer
        Public PosX As Integer
        Public PosY As Integer
        Public NombreUbicacion As String

        Public Sub Reinicia()
            IDUbicacion = 0
            IDNave = 0
            IDArea = 0
            IDSector = 0
            IDPasillo = Nothing
            IDLado = 0
            PosX = 0
            PosY = 0
            NombreUbicacion = Nothing

        End Sub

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

End Class
