' Mobile page for handheld lookup of a pallet (conjunto) or a container by the ID the user types.
' Screen state is kept per user in VariablesRF_Class, keyed by User.Identity.Name: "URL" holds the
' page the user belongs on and "FormaActual" holds the form to restore. Page_Load runs only on the
' first request: it checks permission, redirects if the stored URL points elsewhere, then restores
' the stored form or starts at frmSeleccionConjunto. Button handlers first confirm the stored form
' matches the screen that raised the event, and they signal failure by leaving text in
' lblErrorMsg, which routes to frmError.
Imports System.Data.SqlClient
Imports Mobile = System.Web.UI.MobileControls


Public Class ra_ConsultaPallet
    Inherits System.Web.UI.MobileControls.MobilePage


#Region "Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following procedure is required by the Web Form Designer
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region " Subs y Funciones"

    ''' <summary>
    ''' Builds a string by joining every request parameter name that begins with "_ctl" (InStr
    ''' returns 1 only for a match at the start). The loop condition is tested after each key, so
    ''' the "ASP.NET_SessionId" key is examined and then scanning stops. Returns Nothing when no
    ''' name matches.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim j As Double = 0
        Dim nombre As String = Nothing
        Dim qs As String = Nothing

        ' A Do...Loop While body runs once before the condition is checked, so Keys(0) is read
        ' even before the count is compared.
        Do
            nombre = Page.Request.Params.Keys(j)
            If InStr(nombre, "_ctl") = 1 Then
                qs = qs & nombre
            End If
            j += 1
        Loop While (j < Page.Request.Params.Count) And (nombre <> "ASP.NET_SessionId")

        Return qs
    End Function

    ''' <summary>
    ''' Expects a Conjunto_Class already loaded by SeleccionaProceso and copies its fields into the
    ''' labels of frmDatosPallet.
    ''' </summary>
    Private Sub _ConsultaPallet(ByVal _Conjunto As Conjunto_Class)
        Dim lblProductoID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblProductoID"), Mobile.Label)
        Dim lblProductoDesc As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblProductoDesc"), Mobile.Label)
        Dim lblCantidad As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblCantidad"), Mobile.Label)
        Dim lblEstadoCalidadID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblEstadoCalidadID"), Mobile.Label)
        Dim lblDoctoIngresoID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblDoctoIngresoID"), Mobile.Label)
        Dim lblUbicacionID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblUbicacionID"), Mobile.Label)
        Dim lblAreaID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblAreaID"), Mobile.Label)
        Dim lblSectorID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblSectorID"), Mobile.Label)
        Dim lblPasilloID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblPasilloID"), Mobile.Label)
        Dim lblLadoID As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblLadoID"), Mobile.Label)
        Dim lblPosX As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblPosX"), Mobile.Label)
        Dim lblPosY As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblPosY"), Mobile.Label)
        Dim lblNombreUbicacion As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblNombreUbicacion"), Mobile.Label)

        Dim _Variable As New VariablesRF_Class

        lblProductoID.Text = _Conjunto.IDProducto
        lblProductoDesc.Text = _Conjunto.NombreProducto
        lblCantidad.Text = _Conjunto.Cantidad
        lblEstadoCalidadID.Text = _Conjunto.IDEstadoCalidad
        lblDoctoIngresoID.Text = _Conjunto.IDDocumentoIngreso
        lblUbicacionID.Text = _Conjunto.IDUbicacion
        lblAreaID.Text = _Conjunto.IDArea
        lblSectorID.Text = _Conjunto.IDSector
        lblPasilloID.Text = _Conjunto.IDPasillo
        lblLadoID.Text = _Conjunto.IDLado
        lblPosX.Text = _Conjunto.PosX
        lblPosY.Text = _Conjunto.PosY
        lblNombreUbicacion.Text = _Conjunto.NombreUbicacion

        ' FormaActual is stored before the form is activated, so a later first-time load or
        ' _ErrorResume brings the user back to these pallet details.
        _Variable.Escribe(User.Identity.Name, "FormaActual", "frmDatosPallet")
        _ActivaForma("frmDatosPallet")

        _Variable = Nothing
    End Sub

    ''' <summary>
    ''' Fills lblImpresoraOrigen with the printer recorded for the typed ID. It runs after
    ''' _ConsultaConjunto whether that lookup found a pallet, a container or nothing. With an empty
    ''' text box the label is left unchanged.
    ''' </summary>
    Private Sub _ConsultaImpresora()

        Dim txtIDConjunto As Mobile.TextBox = DirectCast(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Mobile.TextBox)
        Dim lblImpresoraOrigen As Mobile.Label = DirectCast(PanelDatosPallet.Content.FindControl("lblImpresoraOrigen"), Mobile.Label)

        Dim _Conjunto As New Conjunto_Class
        Dim _DataSet As New DataSet

        If txtIDConjunto.Text <> Nothing Then
            _DataSet = _Conjunto.BuscaImpresoraPallet(txtIDConjunto.Text)
            If _DataSet.Tables(0).Rows.Count > 0 Then
                ' If several rows come back, the loop overwrites the label each time, so the last
                ' row's value is the one shown.
                For Each myRow As DataRow In _DataSet.Tables(0).Rows
                    lblImpresoraOrigen.Text = myRow("impresora").ToString
                Next
                _DataSet = Nothing
                _Conjunto = Nothing
            Else
                lblImpresoraOrigen.Text = "Sin Registro"
                _DataSet = Nothing
                _Conjunto = Nothing
            End If
        End If


    End Sub

    ''' <summary>
    ''' Tries the trimmed ID first as a pallet key and, only if that lookup reports Err, as a
    ''' container ID. On the container path _ActivaForma calls _CargaConjuntos, which reads the same
    ''' text box again.
    ''' </summary>
    Private Sub _ConsultaConjunto()

        Dim txtIDConjunto As Mobile.TextBox = DirectCast(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Mobile.TextBox)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)
        Dim _Variable As New VariablesRF_Class

        Dim _Conjunto As New Conjunto_Class
        Dim _Contenedor As New Contenedor_Class

        _Conjunto.IDConjunto = Trim(txtIDConjunto.Text)
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conjunto.Err = False Then 'No hubo algun error
            'Cargar datos en pantalla
            _ConsultaPallet(_Conjunto)
        Else
            _Contenedor.IDContenedor = Trim(txtIDConjunto.Text)
            _Contenedor.SeleccionaProceso()
            If _Contenedor.Err = False Then
                _Variable.Escribe(User.Identity.Name, "FormaActual", "frmConjuntosContenedor")
                _ActivaForma("frmConjuntosContenedor")
            Else
                ' FormaActual is not changed here, so it stays frmSeleccionConjunto and
                ' _ErrorResume later returns the user to the entry screen.
                lblErrorMsg.Text = "No existe ningún pallet o contenedor con la información indicada"
            End If
        End If

        _Contenedor = Nothing
        _Conjunto = Nothing
        _Variable = Nothing
    End Sub

    ''' <summary>
    ''' Procedimiento que valida el ingreso del ID del Pallet
    ''' </summary>
    Private Function _ValidaConjunto() As Boolean
        'Objetos
        Dim txtIDConjunto As Mobile.TextBox = DirectCast(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Mobile.TextBox)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)
        Dim _Variable As New VariablesRF_Class
        Dim valida As Boolean = False

        ' Comparing a String with Nothing in VB treats Nothing as an empty string, so input made
        ' only of spaces trims to "" and fails this check.
        If Trim(txtIDConjunto.Text) <> Nothing Then
            valida = True
            ' The trimmed ID is saved as the user's "IDConjunto" variable whenever validation
            ' passes.
            _Variable.Escribe(User.Identity.Name, "IDConjunto", Trim(txtIDConjunto.Text))
        Else
            lblErrorMsg.Text = "Falta el pallet o contenedor"
        End If

        _Variable = Nothing

        Return valida
    End Function

    ''' <summary>
    ''' Verifica la secuencia de la pantalla en que se encuentra el usuario
    ''' </summary>
    ''' <param name="_pantalla">Nombre de la pantalla a validar</param>
    ''' <returns>Retorna True si la pantalla y la secuencia coinciden, de lo contrario retorna False</returns>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _variable As New VariablesRF_Class
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)
        Dim retorna As Boolean
        Dim msg As String = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."

        ' Both checks must hold: the stored URL must be this page, and the stored FormaActual must
        ' equal the form that raised the event. For example, a back-button postback from
        ' frmSeleccionConjunto while FormaActual is "frmDatosPallet" fails the check and shows
        ' msg.
        If _variable.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx" Then
            _variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> _variable.Valor Then
                lblErrorMsg.Text = msg
                retorna = False
            Else
                retorna = True
            End If
        Else
            lblErrorMsg.Text = msg
            retorna = False
        End If

        _variable = Nothing

        Return retorna
    End Function

    ''' <summary>
    ''' Runs when the user accepts frmError. If the stored URL is this page, it re-shows the stored
    ''' FormaActual; otherwise it redirects to that URL. An unknown or empty form name falls to
    ''' frmSeleccionConjunto through _ActivaForma's Case Else.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim _Variable As New VariablesRF_Class
        Dim _URL As String

        _URL = _Variable.ObtieneValor(User.Identity.Name, "URL")

        If _URL = "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx" Then
            _Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(_Variable.Valor)
        Else
            RedirectToMobilePage(_URL)
        End If

        _Variable = Nothing
    End Sub

    Private Sub _MenuPrincipal()
        Dim _Variable As New VariablesRF_Class
        _Variable.IDUsuario = User.Identity.Name
        ' Deletes every stored variable for the user, including URL and FormaActual, so the next
        ' entry to this page starts fresh at the warehouse check in Page_Load.
        _Variable.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    ''' <summary>
    ''' Binds olConjuntos to the conjuntos of the container whose ID is in txtIDConjunto. Every
    ''' failure (lookup error, no rows or an exception) is reported only through lblErrorMsg.
    ''' </summary>
    Private Sub _CargaConjuntos()

        Dim olConjuntos As Mobile.ObjectList = DirectCast(PanelConjuntosContenedor.Content.FindControl("olConjuntos"), Mobile.ObjectList)
        Dim txtIDConjunto As Mobile.TextBox = DirectCast(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Mobile.TextBox)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)

        'Objetos
        Dim _Variable As New VariablesRF_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _DataSet As DataSet
        Dim _IDContenedor As String

        _IDContenedor = Trim(txtIDConjunto.Text)
        _Conjunto.IDContenedor = _IDContenedor

        Try
            _DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

            If _Conjunto.Err = False Then
                If _DataSet.Tables(0).Rows.Count > 0 Then
                    olConjuntos.DataSource = _DataSet
                    olConjuntos.DataBind()
                Else
                    lblErrorMsg.Text = "No existen conjuntos asociados al contenedor indicado"
                End If
            Else
                lblErrorMsg.Text = _Conjunto.ErrorStr
            End If
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
        End Try

        _Conjunto = Nothing
        ' _DataSet stays Nothing if Selecciona throws, so it is disposed only when it was
        ' assigned.
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
    End Sub

    Private Sub _ActivafrmConjuntosContenedor()
        Dim olConjuntos As Mobile.ObjectList = DirectCast(PanelConjuntosContenedor.Content.FindControl("olConjuntos"), Mobile.ObjectList)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)
        Dim _Variable As New VariablesRF_Class
        ' The label is cleared first so that any text present after _CargaConjuntos means the load
        ' failed.
        lblErrorMsg.Text = Nothing

        _CargaConjuntos()

        If lblErrorMsg.Text = Nothing Then
            ActiveForm = frmConjuntosContenedor
        Else
            ' On failure the form is not switched; FormaActual is reset so that, once frmError is
            ' accepted, _ErrorResume returns to the entry screen.
            _Variable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
        End If
        _Variable = Nothing
    End Sub

    Private Sub _ActivafrmDatosPallet()
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)

        ' Clearing the label here matters in cmdAceptaConjunto: a pallet found on this path leaves
        ' no text, so the error form is not shown.
        lblErrorMsg.Text = Nothing
        ActiveForm = frmDatosPallet
    End Sub

    Private Sub _ActivafrmSeleccionConjunto()
        Dim txtIDConjunto As Mobile.TextBox = DirectCast(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Mobile.TextBox)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)

        txtIDConjunto.Text = Nothing
        lblErrorMsg.Text = Nothing
        ActiveForm = frmSeleccionConjunto
    End Sub

    ''' <summary>
    ''' Single dispatch point that maps stored form names to their activation routines. Any unknown
    ''' name, including Nothing, goes to the entry screen.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "frmDatosPallet"
                _ActivafrmDatosPallet()
            Case "frmConjuntosContenedor"
                _ActivafrmConjuntosContenedor()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                ActiveForm = frmError
            Case "frmNoAcceso"
                ActiveForm = frmNoAcceso
            Case Else
                _ActivafrmSeleccionConjunto()
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the user has exactly one warehouse and a role can be settled. Any
    ''' other row count, including zero, takes the "more than one warehouse" branch.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean

        Dim retorna As Boolean = True
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)

        Dim _Variable As New VariablesRF_Class
        Dim _UsuarioBodegaCompania As New UsuarioBodegaCompania_Class

        Dim _IDUsuario As String
        Dim _IDBodega As Long
        Dim _DataSet As DataSet

        _IDUsuario = User.Identity.Name

        lblErrorMsg.Text = Nothing

        'Carga bodega
        _UsuarioBodegaCompania.IDUsuario = _IDUsuario
        _DataSet = _UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If _UsuarioBodegaCompania.Err = False Then
            If _DataSet.Tables(0).Rows.Count = 1 Then
                _IDBodega = CLng(_DataSet.Tables(0).Rows(0)("IDBodega"))
                _Variable.Escribe(User.Identity.Name, "IDBodega", _IDBodega.ToString)
                ' Keeps the session role and the stored "IDRol" variable in step. With an empty
                ' session, the role is read from storage and cached in the session; otherwise the
                ' session value is written to storage.
                If Session("Rol") = Nothing Then
                    _Variable.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not _Variable.Err Then
                        Session("Rol") = CLng(_Variable.Valor)
                    Else
                        retorna = False
                    End If
                Else
                    _Variable.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If Not retorna Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If

            Else
                retorna = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            retorna = False
            lblErrorMsg.Text = _UsuarioBodegaCompania.ErrorStr
        End If

        _UsuarioBodegaCompania = Nothing
        _Variable = Nothing
        If Not _DataSet Is Nothing Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If

        Return retorna
    End Function

    ''' <summary>
    ''' Checks the session role against fixed arguments to Seguridad_Class.Valida and stores the
    ''' result as "PermisoModulo" SI or NO. The longer message is added only when InicioProceso is
    ''' False; Page_Load passes True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean

        Dim lblMsgAcceso As Mobile.Label = DirectCast(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Mobile.Label)
        Dim _Seguridad As New Seguridad_Class
        Dim _Variable As New VariablesRF_Class
        Dim tienePermiso As Boolean = False

        If Not _Seguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 30, 1) Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            _Variable.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            _Variable.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            tienePermiso = True
        End If

        _Variable = Nothing

        Return tienePermiso
    End Function
#End Region

#Region " Botones "

    ''' <summary>
    ''' Public wrapper that lets callers outside the class activate a form by name.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaves the stored user variables in place, unlike _MenuPrincipal, which deletes them.
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Resets FormaActual before activating the entry screen, so the next postback passes the
    ''' _ValidaForma("frmSeleccionConjunto") check.
    ''' </summary>
    Public Sub cmdContinuar_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _Variable As New VariablesRF_Class
        _Variable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
        _ActivaForma("frmSeleccionConjunto")
        _Variable = Nothing
    End Sub

    ''' <summary>
    ''' Behaves the same as cmdContinuar_Click: it stores and shows frmSeleccionConjunto for a new
    ''' lookup.
    ''' </summary>
    Public Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim _Variable As New VariablesRF_Class
        _Variable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
        _ActivaForma("frmSeleccionConjunto")
        _Variable = Nothing
    End Sub

    'Botones de la pantalla frmSeleccionConjunto
    Public Sub cmdAceptaConjunto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lblErrorMsg As Mobile.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Mobile.Label)

        ' The order matters: sequence check, input check, lookup, then printer lookup. Each
        ' failing step leaves text in lblErrorMsg that frmError displays.
        If _ValidaForma("frmSeleccionConjunto") Then
            If _ValidaConjunto() Then
                _ConsultaConjunto()
                _ConsultaImpresora()
                ' After a successful lookup the label is empty, because _ActivafrmDatosPallet or
                ' _ActivafrmConjuntosContenedor cleared it. Any text left means the lookup or list
                ' load failed.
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

    Public Sub cmdCancelaConjunto_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Cancelling passes through _MenuPrincipal, which clears all of the user's variables
        ' before leaving.
        If _ValidaForma("frmSeleccionConjunto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

#End Region

#Region "Page_Load, Page_Init, Render "  ' NO MODIFICAR

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Variable As New VariablesRF_Class

        ' Postbacks skip this block, since their form state comes from the button handlers.
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                _Variable.SeleccionaProceso(User.Identity.Name, "URL")
                'Si no hubo error y la url es diferente de la pantalla en que estoy, redirecciona a donde debe estar
                If Not _Variable.Err And _Variable.Valor <> Nothing Then
                    If _Variable.Valor <> "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx" Then
                        RedirectToMobilePage(_Variable.Valor)
                    End If
                End If
                ' The URL is recorded as this page before the form is restored, which _ValidaForma
                ' and _ErrorResume rely on.
                _Variable.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Consultas/ra_ConsultaPallet.aspx")
                _Variable.SeleccionaProceso(User.Identity.Name, "FormaActual")
                If Not _Variable.Err Then 'No hubo error
                    _ActivaForma(_Variable.Valor)
                Else  'Hubo error (no existe url y pantalla) se redirecciona al menu del modulo
                    ' No stored FormaActual means a new session. If the warehouse or role check
                    ' fails, FormaActual is set to "frmMenu", so accepting the error leads to
                    ' _MenuPrincipal through _ErrorResume.
                    If Not _UsuarioBodega() Then
                        _Variable.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        _Variable.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionConjunto")
                        _ActivaForma("frmSeleccionConjunto")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        _Variable = Nothing
        ' Applied on every request, postbacks included, to whichever form ended up active.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' An expired view state sends the user to the timeout page rather than processing the stale
    ''' postback.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

#End Region

End Class
