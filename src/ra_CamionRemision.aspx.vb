' Drives a handheld mobile page that loads master-label pallets from a warehouse dock onto a truck
' and then closes the truck's load. Control moves across forms: dock selection
' (frmSeleccionAnden), master-label scan (frmSolEtiquetaMaestra), a result screen
' (frmConsultaEtiqueta), and frmError for failures. Progress is kept per user through
' VariablesRF_Class under names such as URL, FormaActual, IDAnden and the document variables.
' Because of this, a new request resumes on the form last stored rather than relying on page
' fields. Each button handler first checks its expected form name through ValidaFormaRF, then
' validates input, writes variables and picks the next ActiveForm.
Imports System.Web.UI.MobileControls

Public Class ra_CamionRemision
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Written to the URL variable on first load. Page_Load and _errorResume compare the stored
    ''' value with this path to decide whether to stay here or redirect to the page the user left
    ''' unfinished.
    ''' </summary>
    Private Const _URLActual As String = "/LORSANIX/Radio/Carga/ra_CamionRemision.aspx"

    ''' <summary>
    ''' Working values for a single request. A page field is rebuilt on every request, so anything
    ''' needed on a later postback is written through VariablesRF_Class instead. In the shown code
    ''' only IDBodega and EtiquetaMaestra are assigned.
    ''' </summary>
    Private Structure EstructuraDatosCarga
        Public URL As String
        Public IDBodega As Long
        Public IDAnden As Long
        Public IDUsuario As String
        Public IDCompania As Long
        Public IDProducto As String
        Dim NombreProducto As String
        Dim FormaActual As String
        Dim FormaSiguiente As String
        Public CantidadSistema As Double
        Public CantidadUsuario As Double
        Public CantidadUsuario2 As Double
        Public EtiquetaMaestra As String
        Public IDRol As Integer
        Public EsSupervisor As String
        Public ConPeso As String
        Public CantidadTotal As Double
        Public CantidadMerma As Double
        Public nRegistros As Integer
        Public IDDocumentoSalida As String
        Public IDDetalleSalida As String
        Public IDSubDetalleSalida As String
        Public CantidadSurtidaDocto As Double
        Public CantidadFaltanteDocto As Double
        Public FaltanteDocumento As Double
        Public IDEmbarque As String
        Public IDDetalleEmbarque As Long
        Public IDTipoCargaCamion As Integer
        Public CodigoProducto As String
    End Structure
    Private _DatosCarga As EstructuraDatosCarga

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs at Init only to call the designer's empty InitializeComponent; no page state is set
    ''' here.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Funciones Generales del Formulario"

    ''' <summary>
    ''' Writes the outcome text into lblNombreEstado on the consultation panel. Callers make
    ''' frmConsultaEtiqueta active right after, so the message is shown there.
    ''' </summary>
    Private Sub MuestraDatosEtiqueta(ByVal Mensaje As String)
        Dim lblNombreProducto As Label = PanelConsultaEtiqueta.Content.FindControl("lblNombreEstado")
        lblNombreProducto.Text = Mensaje
    End Sub

    ''' <summary>
    ''' Leaves the flow. It deletes the user's stored variables through the PorUsuario deletion and
    ''' returns to the loading submenu. It is called by both cancel buttons and by _ActivaForma for
    ''' the stored form name Menu.
    ''' </summary>
    Private Sub _goBack()

        Dim Variables As New VariablesRF_Class
        Variables.IDUsuario = Me.User.Identity.Name
        Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

    ''' <summary>
    ''' Handler behind the error form's accept button. When the stored URL is this page, the stored
    ''' FormaActual is reactivated so the user returns to the step that failed; otherwise the user
    ''' is sent to the stored URL. Example: after a rejected scan, FormaActual is still
    ''' frmSolEtiquetaMaestra, so the scan form comes back.
    ''' </summary>
    Private Sub _errorResume()
        Dim Variables As New VariablesRF_Class
        Dim _URL As String
        _URL = Variables.ObtieneValor(Me.User.Identity.Name, "URL")
        If _URL = _URLActual Then
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(Variables.Valor)
        Else
            RedirectToMobilePage(_URL)
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Public entry that routes a stored form name to _ActivaForma.
    ''' </summary>
    Public Sub ActivaPantalla(ByVal _NombreForma As String)
        _ActivaForma(_NombreForma)
    End Sub

    ''' <summary>
    ''' Clears the error label and the label box before showing the scan form, so a previous message
    ''' or label does not carry over into the next scan.
    ''' </summary>
    Private Sub _ActivafrmSolEtiquetaMaestra()
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")

        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")

        'Inicializa los valores de las variables
        lblMessage.Text = Nothing

        'Inicializa los controles
        txtEtiquetaM.Text = Nothing
        ActiveForm = frmSolEtiquetaMaestra

    End Sub

    ''' <summary>
    ''' Same reset for the dock form: it empties the error text and the dock box, then activates
    ''' frmSeleccionAnden.
    ''' </summary>
    Private Sub _ActivafrmSeleccionAnden()
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim txtAndenID As TextBox = PanelSeleccionAnden.Content.FindControl("txtAndenID")

        lblMessage.Text = Nothing
        txtAndenID.Text = Nothing

        ActiveForm = frmSeleccionAnden

    End Sub

    ''' <summary>
    ''' Maps a stored FormaActual value to a form. frmConsultaEtiqueta is shown as it is, and Menu
    ''' leaves the page through _goBack. A name not listed changes nothing, which leaves the page's
    ''' default active form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSolEtiquetaMaestra"
                _ActivafrmSolEtiquetaMaestra()
            Case "frmConsultaEtiqueta"
                ActiveForm = frmConsultaEtiqueta
            Case "Menu"
                _goBack()
            Case "frmSeleccionAnden"
                _ActivafrmSeleccionAnden()
        End Select
    End Sub

    ''' <summary>
    ''' Concatenates the request parameter keys that begin with _ctl, reading keys in order; InStr
    ''' returning 1 means the prefix starts at the first character. The exit test runs after a key
    ''' is handled, so the scan stops just after ASP.NET_SessionId or at the last key. Example: keys
    ''' _ctl0:a, x, ASP.NET_SessionId, _ctl1:b give _ctl0:a.
    ''' </summary>
    Private Function _cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim clave As String = Nothing
        Dim Cadena As String = Nothing

        Do
            clave = Me.Page.Request.Params.Keys(i)
            If InStr(clave, "_ctl") = 1 Then
                Cadena = Cadena & clave
            End If
            i = i + 1
            If i >= Me.Page.Request.Params.Count Then Exit Do
        Loop While (clave <> "ASP.NET_SessionId")

        Return Cadena
    End Function

    ''' <summary>
    ''' True when Tipo, trimmed, equals any comma-separated entry of Lista, also trimmed. Example:
    ''' Lista "3, 5" with Tipo "5" gives True, while Tipo "35" gives False, since entries are
    ''' compared whole and not as substrings.
    ''' </summary>
    Private Function _EnListaTipoSalida(ByVal Lista As String, ByVal Tipo As String) As Boolean
        Dim Elemento As String
        For Each Elemento In Split(Lista, ",")
            If Trim(Elemento) = Trim(Tipo) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks the master label on the scan form. It must not be blank and must be at most 15
    ''' characters (16 is rejected), and then ObtieneDatosCamionRemision must report no error. Each
    ''' failure leaves its reason in lblErrorMsg and returns False.
    ''' </summary>
    Private Function _ValidaEtiqueta() As Boolean
        Dim txtEtiqueta As TextBox
        txtEtiqueta = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim oRegistroSurtido As New RegistroSurtido_Class
        Dim Variables As New VariablesRF_Class
        Dim RetVal As Boolean = False

        If Trim(txtEtiqueta.Text) <> Nothing Then
            txtEtiqueta.Text.Trim()

            If txtEtiqueta.Text.Length <= 15 Then   'Valida Etiquetas Venteadas
                _DatosCarga.EtiquetaMaestra = txtEtiqueta.Text
                oRegistroSurtido.ObtieneDatosCamionRemision(_DatosCarga.EtiquetaMaestra)

                If Not oRegistroSurtido.Err Then
                    RetVal = True
                Else
                    lblMessage.Text = oRegistroSurtido.ErrorStr
                End If
            Else
                lblMessage.Text = "La longitud de la etiqueta maestra no debe exceder los 15 caracteres"
            End If
        Else
            lblMessage.Text = "No ha indicado la etiqueta de carga a validar"
        End If

        oRegistroSurtido = Nothing
        Return RetVal
    End Function

    'Valida que el andén no este siendo surtido ó no tenga documentos en proceso siendo cargados al camión
    Private Function _ValidaAndenSurtido() As Boolean
        Dim txtAndenID As TextBox
        txtAndenID = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim oDetalleEmbarque As New DetalleEmbarque_Class
        Dim _Ret As Boolean
        Dim Variables As New VariablesRF_Class

        oDetalleEmbarque.IDBodega = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        oDetalleEmbarque.IDAnden = txtAndenID.Text
        ' Counts the dock's rows under CuentaAndenEnUso for the stored warehouse. Only a count of
        ' exactly zero lets the dock be used; 1 or more marks it as busy.
        Dim _Valor As Integer = oDetalleEmbarque.CuentaPorCondicion(DetalleEmbarque_Class.OpcionCuenta.CuentaAndenEnUso)
        If _Valor = 0 Then
            _Ret = True
        Else
            _Ret = False
        End If

        Variables = Nothing

        Return _Ret
    End Function

    ''' <summary>
    ''' Validates the dock number in order: not blank, numeric, accepted by
    ''' ColaTarea.ValidaAndenSalida for this user and warehouse, and finally not in use per
    ''' _ValidaAndenSurtido. IDAnden is written to the user's variables only when every check
    ''' passes, so a rejected dock never replaces the stored one here.
    ''' </summary>
    Private Function _ValidaAnden() As Boolean
        Dim txtAndenID As TextBox
        txtAndenID = PanelSeleccionAnden.Content.FindControl("txtAndenID")
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        Dim ColaTarea As New ColaTarea_Class
        Dim RetVal As Boolean = False

        If Trim(txtAndenID.Text) <> Nothing Then
            If IsNumeric(Trim(txtAndenID.Text)) Then

                ' The warehouse comes from the user's stored variables, not from the form.
                _DatosCarga.IDBodega = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
                ColaTarea.ValidaAndenSalida(Me.User.Identity.Name, _DatosCarga.IDBodega, txtAndenID.Text)
                If Not ColaTarea.Err Then
                    If _ValidaAndenSurtido() Then
                        RetVal = True
                        Variables.Escribe(Me.User.Identity.Name, "IDAnden", txtAndenID.Text)
                    Else
                        RetVal = False
                        lblMessage.Text = "El Anden seleccionado esta en uso por otro proceso."
                    End If
                Else
                    lblMessage.Text = ColaTarea.ErrorStr
                End If
            Else
                lblMessage.Text = "El anden debe ser un valor numérico"
            End If
        Else
            lblMessage.Text = "No se ha indicado el anden"
        End If

        Variables = Nothing
        ColaTarea = Nothing
        Return RetVal
    End Function

    ''' <summary>
    ''' Accept on the dock form. After a valid dock, InicializaValores decides the next step. NO
    ''' means the dock is not closed, so the scan form becomes current. Any other value means the
    ''' load is already closed, so IDAnden is removed again and the error form tells the user to
    ''' proceed to the remission.
    ''' </summary>
    Public Sub cmdAceptaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionAnden", _URLActual, lblMessage.Text) Then

            If _ValidaAnden() Then
                If InicializaValores() = "NO" Then
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSolEtiquetaMaestra")
                    _ActivafrmSolEtiquetaMaestra()
                Else
                    Variables.Elimina(Me.User.Identity.Name, "IDAnden")
                    lblMessage.Text = "El anden ya se encuentra cerrado, proceda al remisionado."
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmError
            End If
        End If

        Variables = Nothing

    End Sub

    ''' <summary>
    ''' Leaves the flow only if ValidaFormaRF accepts frmSeleccionAnden as the expected form;
    ''' otherwise its message goes to the error form.
    ''' </summary>
    Public Sub cmdCancelaAnden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class
        If ValidaFormaRF(Me.User.Identity.Name, "frmSeleccionAnden", _URLActual, lblMessage.Text) Then
            _goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Back from the result form. When a dock is stored, the document variables and IDAnden are
    ''' removed, so the next dock selection reloads them through InicializaValores. Either way,
    ''' FormaActual returns to frmSeleccionAnden.
    ''' </summary>
    Public Sub cmdRegresar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim Variables As New VariablesRF_Class

        If ValidaFormaRF(Me.User.Identity.Name, "frmConsultaEtiqueta", _URLActual, lblMessage.Text) Then
            If Variables.ObtieneValor(Me.User.Identity.Name, "IDAnden") <> Nothing Then
                Variables.Elimina(Me.User.Identity.Name, "IDDoctoSalidaNvo")
                Variables.Elimina(Me.User.Identity.Name, "IDDocumentoSalida")
                Variables.Elimina(Me.User.Identity.Name, "IDTipoSalida")
                Variables.Elimina(Me.User.Identity.Name, "IDDestino")
                Variables.Elimina(Me.User.Identity.Name, "IDAnden")
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                _ActivafrmSeleccionAnden()
            Else
                Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                _ActivafrmSeleccionAnden()
            End If
        Else
            ActiveForm = frmError
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Reads one stored variable for the current user through Selecciona by variable name. It
    ''' returns the Valor of the first row, or Nothing when the query errs, finds no row or the
    ''' value is DBNull.
    ''' </summary>
    Public Function EvaluaVariable(ByVal _NombreVariable As String) As String
        Dim Variables As New VariablesRF_Class
        Dim Tabla As DataTable
        Dim Ds As DataSet
        Dim RetVal As String = Nothing

        Variables.NombreVariable = _NombreVariable
        Variables.IDUsuario = Me.User.Identity.Name
        Ds = Variables.Selecciona(VariablesRF_Class.TipoConsulta.PorVariable)
        If Not Variables.Err Then
            Tabla = Ds.Tables(0)
            If Tabla.Rows.Count > 0 Then
                RetVal = IIf(Tabla.Rows(0).IsNull("Valor"), Nothing, Tabla.Rows(0).Item("Valor"))
            End If
        End If
        Tabla = Nothing
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Closes the truck load. The document built while scanning, IDDoctoSalidaNvo, must exist;
    ''' SurteConjunto then runs with the user, the session role and that document. On success, five
    ''' variables are removed through the same object, with IDUsuario set once and NombreVariable
    ''' changed before each Elimina. The next dock therefore starts without document data.
    ''' </summary>
    Public Sub cmdRemisiona_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CamionRemision As New CamionRemision_Class
        Dim Rol As Integer = Session("Rol")
        Dim Variables As New VariablesRF_Class
        Dim IDDocumento As String
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblMessage.Text) Then
            IDDocumento = Variables.ObtieneValor(Me.User.Identity.Name, "IDDoctoSalidaNvo")
            ' An empty IDDoctoSalidaNvo is reported as a dock with no loaded pallets.
            If IDDocumento <> Nothing Then
                If CamionRemision.SurteConjunto(Me.User.Identity.Name, Rol, IDDocumento) Then
                    Variables.NombreVariable = "IDDoctoSalidaNvo"
                    Variables.IDUsuario = Me.User.Identity.Name
                    Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variables.NombreVariable = "IDDocumentoSalida"
                    Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variables.NombreVariable = "IDTipoSalida"
                    Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variables.NombreVariable = "IDDestino"
                    Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    Variables.NombreVariable = "IDAnden"
                    Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    MuestraDatosEtiqueta("Se Cerró la Carga del Camión")
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaEtiqueta")
                    ActiveForm = frmConsultaEtiqueta
                Else
                    lblMessage.Text = CamionRemision.ErrorStr & "(Error al Cierre)"
                    ActiveForm = frmError
                End If
            Else
                lblMessage.Text = "El andén no puede remisionarse por que no contiene tarimas cargadas"
                ActiveForm = frmError
            End If
        Else
            ActiveForm = frmError
        End If

        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Reads the stored IDAnden and asks SeleccionaAndenCargaRemision for its status. If the first
    ''' row's CargaCamion is DBNull or NO, that row's document id, exit type, destination and
    ''' reference are added as IDDoctoSalidaNvo, IDTipoSalida, IDDestino and IDDocumentoSalida, and
    ''' NO is returned. A query error or an empty result also returns NO without adding them. Any
    ''' other CargaCamion value is returned as it is, and callers treat that as a closed dock.
    ''' </summary>
    Public Function InicializaValores() As String
        Dim Camion As New DocumentoSalida_Class
        Dim Variables As New VariablesRF_Class
        Dim Tabla As DataTable
        Dim Ds As DataSet
        Dim IDAnden As Long
        Dim RetVal As String = "NO"

        'Obtiene la variable de sesion
        IDAnden = CLng(EvaluaVariable("IDAnden"))

        'Consulta el estatus del andén
        Ds = Camion.SeleccionaAndenCargaRemision(IDAnden)

        If Not Camion.Err Then
            Tabla = Ds.Tables(0)

            If Tabla.Rows.Count > 0 Then
                RetVal = IIf(Tabla.Rows(0).IsNull("CargaCamion"), "NO", Tabla.Rows(0).Item("CargaCamion"))
                If RetVal = "NO" Then
                    Variables.Agrega(Me.User.Identity.Name, "IDDoctoSalidaNvo", Tabla.Rows(0).Item("IdDocumentoSalida"))
                    Variables.Agrega(Me.User.Identity.Name, "IDTipoSalida", Tabla.Rows(0).Item("IDTipoSalida"))
                    Variables.Agrega(Me.User.Identity.Name, "IDDestino", Tabla.Rows(0).Item("IDDestino"))
                    Variables.Agrega(Me.User.Identity.Name, "IDDocumentoSalida", Tabla.Rows(0).Item("DocumentoReferencia"))
                End If
            End If
        End If

        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If

        Return RetVal
    End Function

    ''' <summary>
    ''' Accepts a label only when CuentaEnAndenEsperaDeCarga finds exactly one match for the stored
    ''' warehouse, the session's company (Cia) and the label. A count of 0 and a count of 2 both
    ''' return False.
    ''' </summary>
    Public Function ValidaEtiquetaMaestra(ByVal EtiquetaMaestra As String) As Boolean
        Dim Surtido As New RegistroSurtido_Class
        Dim Variables As New VariablesRF_Class

        Surtido.IDBodega = CLng(Variables.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
        Surtido.IDCompania = CLng(Me.Session.Item("Cia"))
        Surtido.EtiquetaMaestra = EtiquetaMaestra

        If Surtido.CuentaPorCondicion(RegistroSurtido_Class.OpcionCuenta.CuentaEnAndenEsperaDeCarga) = 1 Then
            ValidaEtiquetaMaestra = True
        Else
            ValidaEtiquetaMaestra = False
        End If
        Variables = Nothing

    End Function

    ''' <summary>
    ''' Loads one scanned pallet onto the truck at the stored dock. The label must be waiting at a
    ''' dock and the dock must still be open. ConsultaDocto is then called with the locals for exit
    ''' type, destination and document reference that the checks below compare against the stored
    ''' ones. The first pallet stores them, later pallets must match, LiberaConjunto attaches the
    ''' pallet to the document, and GuardaAnden records the document and dock.
    ''' </summary>
    Public Sub cmdAceptaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtEtiquetaM As TextBox = PanelSolEtiquetaMaestra.Content.FindControl("txtEtiquetaM")
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        ' Only the first value under the TipoSalida app setting is read; it is the comma list
        ' tested by _EnListaTipoSalida.
        Dim TipoSalida As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("TipoSalida").GetValue(0)
        Dim Variables As New VariablesRF_Class
        Dim IDDoctoSalida As String = Nothing
        Dim CamionRemision As New CamionRemision_Class
        Dim Destino As String
        Dim IDDocumentoSalida As String
        Dim IDTipoSalida As String
        Dim IDAnden As Long
        Dim IDBodega As String

        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblMessage.Text) Then

            If ValidaEtiquetaMaestra(txtEtiquetaM.Text) Then
                ' A closed dock, meaning any value other than NO, blocks loading and asks for the
                ' remission instead.
                If InicializaValores() = "NO" Then

                    CamionRemision.ConsultaDocto(IDTipoSalida, Destino, IDDocumentoSalida, txtEtiquetaM.Text)
                    If Not CamionRemision.Err Then
                        IDAnden = CLng(EvaluaVariable("IDAnden"))
                        ' The matching branch runs only when an exit type is already stored and
                        ' the scanned type is above 0; otherwise the scan takes the first-pallet
                        ' branch below. VB's And evaluates both sides here.
                        If EvaluaVariable("IDTipoSalida") <> Nothing And IDTipoSalida > 0 Then
                            Dim InTS As Boolean
                            ' TipoSalida is the first AppSettings value, tested entry by entry.
                            ' Listed types load by document, so the scan must match the stored
                            ' type exactly. An unlisted type may join only a stored type that is
                            ' also unlisted. Example with TipoSalida "3,5": stored 3 and scanned 3
                            ' pass, stored 3 and scanned 4 fail, stored 4 and scanned 6 pass.
                            If _EnListaTipoSalida(TipoSalida, IDTipoSalida.ToString) Then
                                If EvaluaVariable("IDTipoSalida") = IDTipoSalida.ToString Then
                                    InTS = True
                                Else
                                    InTS = False
                                End If
                            Else
                                InTS = True
                                If _EnListaTipoSalida(TipoSalida, EvaluaVariable("IDTipoSalida")) Then
                                    InTS = False
                                Else
                                    InTS = True
                                End If
                            End If

                            If InTS Then
                                ' Starts from the stored document so LiberaConjunto adds this
                                ' pallet to it; a non-empty return replaces IDDoctoSalidaNvo.
                                IDDoctoSalida = EvaluaVariable("IDDoctoSalidaNvo")
                                ' Listed exit types must share the document reference, and
                                ' unlisted ones must share the destination. When either compared
                                ' value is empty, no message is set and IDDoctoSalida keeps the
                                ' stored document, so the save step below still runs with it.
                                If _EnListaTipoSalida(TipoSalida, IDTipoSalida) Then
                                    If EvaluaVariable("IDDocumentoSalida") <> Nothing And IDDocumentoSalida <> Nothing Then
                                        If EvaluaVariable("IDDocumentoSalida") = IDDocumentoSalida Then
                                            IDDoctoSalida = CamionRemision.LiberaConjunto(txtEtiquetaM.Text, IDDoctoSalida, IDAnden)
                                            If IDDoctoSalida <> Nothing Then
                                                Variables.Escribe(Me.User.Identity.Name, "IDDoctoSalidaNvo", IDDoctoSalida)
                                            End If
                                        Else
                                            lblMessage.Text = "El documento no corresponde"
                                        End If
                                    End If
                                Else
                                    If EvaluaVariable("IDDestino") <> Nothing And Destino <> Nothing Then
                                        If EvaluaVariable("IDDestino") = Destino Then
                                            'Si el destino es el mismo, asigna la tarima al documento.
                                            IDDoctoSalida = CamionRemision.LiberaConjunto(txtEtiquetaM.Text, IDDoctoSalida, IDAnden)
                                            If IDDoctoSalida <> Nothing Then
                                                Variables.Escribe(Me.User.Identity.Name, "IDDoctoSalidaNvo", IDDoctoSalida)
                                            End If
                                        Else
                                            lblMessage.Text = "El destino no corresponde"
                                        End If
                                    End If
                                End If

                            Else
                                lblMessage.Text = "No se puede cargar por que son de tipos de salida diferentes"
                            End If
                        Else

                            ' First pallet on this dock. The scanned exit type (when above 0),
                            ' reference and destination become the stored values that later scans
                            ' are compared with. LiberaConjunto then runs with IDDoctoSalida still
                            ' Nothing, and its return becomes the document.
                            If IDTipoSalida > 0 Then
                                Variables.Escribe(Me.User.Identity.Name, "IDTipoSalida", IDTipoSalida.ToString)
                            End If
                            If IDDocumentoSalida <> Nothing Then
                                Variables.Escribe(Me.User.Identity.Name, "IDDocumentoSalida", IDDocumentoSalida)
                            End If
                            If Destino <> Nothing Then
                                Variables.Escribe(Me.User.Identity.Name, "IDDestino", Destino)
                            End If
                            IDDoctoSalida = CamionRemision.LiberaConjunto(txtEtiquetaM.Text, IDDoctoSalida, IDAnden)
                            If IDDoctoSalida <> Nothing Then
                                Variables.Escribe(Me.User.Identity.Name, "IDDoctoSalidaNvo", IDDoctoSalida)
                            Else
                                lblMessage.Text = "El valor proporcinado no es una etiqueta maestra de surtida valida, verifique."
                            End If
                        End If
                    Else
                        lblMessage.Text = CamionRemision.ErrorStr
                    End If
                Else
                    lblMessage.Text = "Es necesario Remisionar la carga"
                End If

                ' GuardaAnden runs only with a document and an empty error label. Any message set
                ' above, or a missing document, sends the user to the error form with that text.
                If IDDoctoSalida <> Nothing And lblMessage.Text = Nothing Then
                    IDBodega = EvaluaVariable("IDBodega")
                    If CamionRemision.GuardaAnden(IDDoctoSalida, IDAnden, IDBodega) Then
                        Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaEtiqueta")
                        MuestraDatosEtiqueta("Se registro la Carga del Contenedor al Camión")
                        ActiveForm = frmConsultaEtiqueta
                    Else
                        ActiveForm = frmError
                    End If
                Else
                    ActiveForm = frmError
                End If
            Else
                lblMessage.Text = "La etiqueta proporcionada no es valida o no se encuentra en el anden es espera de ser cargada."
                ActiveForm = frmError
            End If
        End If
        Variables = Nothing
    End Sub

    ''' <summary>
    ''' Leaves through _goBack after the same ValidaFormaRF check the other buttons use.
    ''' </summary>
    Public Sub cmdCancelaEtiquetaM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        If ValidaFormaRF(Me.User.Identity.Name, "frmSolEtiquetaMaestra", _URLActual, lblMessage.Text) Then
            _goBack()
        Else
            ActiveForm = frmError
        End If

    End Sub

#End Region

#Region "Error"

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

#End Region

#Region "NoAcceso"

    ''' <summary>
    ''' Goes straight to the loading submenu, without deleting the user's stored variables as
    ''' _goBack does.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Carga")
    End Sub

#End Region

#Region "Page_Load"

    ''' <summary>
    ''' Only the first request resolves state. If URL names another page, the user is redirected
    ''' there; URL is then set to this page, and a stored FormaActual resumes that form. With no
    ''' FormaActual, usuarioBodegaRF chooses between dock selection and the error form. The error
    ''' path sets FormaActual to Menu, so accepting the error leaves the page through _goBack.
    ''' </summary>
    Public Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblMessage As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim msgAcceso As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim Variables As New VariablesRF_Class
        Dim _URLOrigen As String

        If Not Page.IsPostBack Then

            _URLOrigen = Variables.ObtieneValor(Me.User.Identity.Name, "URL")

            If _URLOrigen <> Nothing AndAlso _URLOrigen <> _URLActual Then
                RedirectToMobilePage(Variables.Valor)
            End If
            Variables.Escribe(Me.User.Identity.Name, "URL", _URLActual)

            'Verifica la forma en la cual se encuantra el usuario
            Variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

            'Verifica si está en proceso
            If Not Variables.Err Then
                _ActivaForma(Variables.Valor)
            Else
                If Not usuarioBodegaRF(Me.User.Identity.Name, Session("Rol"), lblMessage.Text) Then
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                Else
                    Variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                    _ActivafrmSeleccionAnden()
                End If
            End If
        End If

        Variables = Nothing

        ' Applies to whatever form is active at this point on every request, postbacks included.
        AsignaEstiloRF(ActiveForm)

    End Sub

#End Region

#Region "Expiracion de la sesion"

    ''' <summary>
    ''' Called when the page's stored view state can no longer be found; the user goes to the
    ''' timeout page instead of the postback being processed.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

#End Region

    ''' <summary>
    ''' Controls declared in the page markup. Handlers reach text boxes and labels through each
    ''' panel's Content.FindControl, so a renamed control id returns Nothing there and the following
    ''' Text access fails.
    ''' </summary>
    Protected WithEvents Devicespecific7 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSolEtiquetaMaestra As System.Web.UI.MobileControls.Panel
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents Devicespecific11 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelConsultaEtiqueta As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConsultaEtiqueta As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific8 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionAnden As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionAnden As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSolEtiquetaMaestra As System.Web.UI.MobileControls.Form

End Class
