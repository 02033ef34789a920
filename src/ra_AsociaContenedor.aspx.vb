Imports System.Web.UI

Public Class ra_AsociaContenedor
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    Protected WithEvents Devicespecific6 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionaPallet As System.Web.UI.MobileControls.Panel
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionaUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionaUbicacion As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific5 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelfrmOtra As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmOtra As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSeleccionaPallet As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionContenedor As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionContenedor As System.Web.UI.MobileControls.Form
    Protected WithEvents frmSeleccionaConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelSeleccionConjunto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific9 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelVerDetalle As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmVerDetalle As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Collects, in request order, every request key that starts with "_ctl", and stops at the end
    ''' of the keys or once the "ASP.NET_SessionId" key has been read. For example, keys "_ctl0",
    ''' "__VIEWSTATE", "_ctl1" give "_ctl0_ctl1".
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double
        Dim callerName As String
        Dim path As String
        i = 0
        Do
            callerName = Page.Request.Params.Keys(i)
            If InStr(callerName, "_ctl") = 1 Then
                path &= callerName
            End If
            i = i + 1
        Loop While (i < Page.Request.Params.Count And callerName <> "ASP.NET_SessionId")
        Return path
    End Function

#End Region

#Region " Modificación "

    Private Function _AsociaConjunto() As Boolean
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class
        Dim objAsociaContenedor As New AsociaContenedor_Class
        Dim Resultado As Boolean = False
        Dim IDContenedor As String
        Dim IDConjunto As String
        Dim IDRol As Integer

        IDConjunto = Trim(txtIDConjunto.Text())
        ' The container and role come from the per-user variables. _ValidaContenedor saved the
        ' container and _usuarioBodega saved the role, so these values hold only when those steps
        ' ran before this one.
        IDContenedor = CStr(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDContenedor"))
        IDRol = CInt(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDRol"))

        'Asociamos el conjunto al contenedor
        objAsociaContenedor.AsociarConjunto(IDContenedor, IDConjunto, Me.User.Identity.Name, IDRol)

        If Not objAsociaContenedor.Err Then
            'Todo va bien
            Resultado = True
        Else
            lblError.Text = objAsociaContenedor.ErrorStr
        End If

        objAsociaContenedor = Nothing
        Return Resultado

    End Function

    Private Function _ValidaConjunto() As Boolean
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim Resultado As Boolean = False
        'Verificamos que exista algo en el textbox...
        If Trim(txtIDConjunto.Text) <> Nothing Then
            'Todo bien hay texto
            Resultado = True
        Else

            'No ha indicado el pallet
            lblError.Text = "No ha indicado el pallet a asociar al contenedor"
        End If
        Return Resultado

    End Function


    Private Sub _ActivafrmSeleccionConjunto()
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Web.UI.MobileControls.TextBox)
        Dim lblIDContenedor As System.Web.UI.MobileControls.Label = CType(PanelSeleccionConjunto.Content.FindControl("lblIDContenedor"), Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class

        'Limpiamos el textbox txtIDConjunto
        txtIDConjunto.Text = vbNullString

        'Mostramos el contenedor actual.
        lblIDContenedor.Text = CStr(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDContenedor"))

        Me.ActiveForm = frmSeleccionConjunto
        objVariablesRF = Nothing
    End Sub


    Private Function _ValidaContenedor() As Boolean
        Dim txtIDContenedor As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionContenedor.Content.FindControl("txtIDContenedor"), Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim Resultado As Boolean
        Dim objAsociaContenedor As New AsociaContenedor_Class
        Dim objVariablesRF As New VariablesRF_Class

        Resultado = False

        'Verificamos que exista algo en el textbox...
        If Trim(txtIDContenedor.Text) <> Nothing Then

            'Consultaremos que el contenedor exista o que no se este usando por otro usuario.
            objAsociaContenedor.ConsultaContenedor(Trim(txtIDContenedor.Text))

            If Not objAsociaContenedor.Err Then
                'Guardamos la variable del contenedor
                objVariablesRF.Escribe(Me.User.Identity.Name, "IDContenedor", Trim(txtIDContenedor.Text))

                'Todo bien hay texto
                Resultado = True
            Else
                lblError.Text = objAsociaContenedor.ErrorStr
            End If
        Else
            lblError.Text = "No ha indicado el contenedor"
        End If

        objAsociaContenedor = Nothing
        objVariablesRF = Nothing
        Return Resultado
    End Function

    Private Sub _ActivafrmSeleccionContenedor()
        Dim txtIDContenedor As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionContenedor.Content.FindControl("txtIDContenedor"), Web.UI.MobileControls.TextBox)

        'Limpiamos el textbox txtIDContenedor
        txtIDContenedor.Text = vbNullString
        Me.ActiveForm = frmSeleccionContenedor
    End Sub


    'Consulta al usuario para revisar que sólo este asociado a una bodega
    Private Function _usuarioBodega() As Boolean
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim IDUsuario As String = Me.User.Identity.Name
        Dim Resultado As Boolean = True
        Dim ds As Data.DataSet
        Dim objUsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim objVariablesRF As New VariablesRF_Class

        ' The label is cleared first, so any text left in it afterwards comes from this check.
        lblError.Text = Nothing
        objUsuarioBodegaCompania.IDUsuario = IDUsuario
        ds = objUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not objUsuarioBodegaCompania.Err Then
            ' Exactly one warehouse row is required. Zero rows also fail here and show the same
            ' message.
            If ds.Tables(0).Rows.Count = 1 Then
                Dim IDBodega As Long = CLng(ds.Tables(0).Rows(0).Item("IDBodega"))
                objVariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)

                ' The role is kept both in the session and in the per-user variables. When the
                ' session has none, it is loaded from the stored IDRol. Otherwise the session
                ' value is written to IDRol, which _AsociaConjunto reads later.
                If Me.Session("Rol") = Nothing Then

                    objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")

                    If Not objVariablesRF.Err Then
                        Me.Session.Item("Rol") = CLng(objVariablesRF.Valor)
                    Else
                        Resultado = False
                    End If
                Else
                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session.Item("Rol").ToString)
                End If

                If Resultado = False Then
                    lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                Resultado = False
                lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Resultado = False
            lblError.Text = objUsuarioBodegaCompania.ErrorStr
        End If

        objUsuarioBodegaCompania = Nothing
        objVariablesRF = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        Return Resultado
    End Function

    Private Sub _goBack()
        Dim objVariables As VariablesRF_Class

        'Eliminamos todas las variables del usuario, ya que el menu principal es una interfase de flujo.
        objVariables = New VariablesRF_Class
        objVariables.IDUsuario = Me.User.Identity.Name
        objVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        objVariables = Nothing

        'Llamamos al menu principal.

        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    'Metodo utilizado para validar que controles de la forma 
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim objVariables As New VariablesRF_Class
        Dim FormaActual As String
        Dim resultado As Boolean

        'Verificamos que aplicación o modulo es el que invoca la operación actual.
        If CStr(objVariables.ObtieneValor(Me.User.Identity.Name, "URL")) = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx" Then

            'Es la ruta correcta, conitnuamos.
            objVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

            'Verificamos la ultima forma activa.
            If _pantalla = objVariables.Valor Then

                'Es la forma en la que se debe mandar a llamar este proceso.
                resultado = True
            Else

                'Enviamos el error de que se izquieron llamar los eliminar asignaciones desde una forma diferente.
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                    "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                resultado = False
            End If
        Else

            'Enviamos el error de que se izquieron llamar los eliminar asignaciones desde una forma diferente.
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            resultado = False
        End If

        objVariables = Nothing
        Return resultado

    End Function
#End Region

#Region "Rutinas de navegación"



    'Metodo que determina que forma o panel activaremos.
    Private Sub _ActivaForma(ByVal NombreForma As String)

        'Activaremos directamente a la forma que se hubiera indicado.
        Select Case NombreForma

            Case "frmSeleccionContenedor"
                _ActivafrmSeleccionContenedor()
            Case "frmSeleccionConjunto"
                _ActivafrmSeleccionConjunto()
            Case "frmVerDetalle"
                _ActivafrmVerDetalle()
            Case "Menu"
                _goBack()
        End Select

    End Sub

    Private Sub _errorResume()
        Dim objVariables As New VariablesRF_Class
        Dim ruta As String
        Dim FormaActual As String

        'Activaremos el siguiente panel que viene en el proceso.
        ruta = CStr(objVariables.ObtieneValor(Me.User.Identity.Name, "URL"))

        If ruta = "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx" Then

            'Obtenemos la forma activa.
            objVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

            'Activamos la forma 
            _ActivaForma(objVariables.Valor)
        Else

            'Mandamos a la pantalla que manda la nueva variable URL.
            Me.RedirectToMobilePage(ruta)
        End If


        objVariables = Nothing
    End Sub


    Private Sub _CargaConjuntos()

        Dim olConjuntos As System.Web.UI.MobileControls.ObjectList = CType(PanelVerDetalle.Content.FindControl("olConjuntos"), Web.UI.MobileControls.ObjectList)
        Dim ds As Data.DataSet
        Dim objVariablesRF As New VariablesRF_Class
        Dim objConjunto As New Conjunto_Class

        Dim IDContenedor As String

        IDContenedor = CStr(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDContenedor"))

        objConjunto.IDContenedor = IDContenedor

        ds = objConjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

        ' When the query reports an error, the list is not bound.
        If Not objConjunto.Err Then
            olConjuntos.DataSource = ds
            olConjuntos.DataBind()
        End If

        objVariablesRF = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub _ActivafrmVerDetalle()

        _CargaConjuntos()

        Me.ActiveForm = frmVerDetalle

    End Sub

    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim objSeguridad As New Seguridad_Class
        Dim lblNoAcceso As System.Web.UI.MobileControls.Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class
        Dim IDUsuario As String
        Dim Acceso As Boolean
        ' CInt of an empty session item gives 0, so a user with no role in the session is checked
        ' as role 0.
        Dim IDRol As Integer = CInt(Me.Session.Item("Rol"))

        Acceso = False

        If Not objSeguridad.Valida(Me.User.Identity.Name, IDRol, 1, 8, 16, 5) Then

            lblNoAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            ' The longer message is added only when the process was left unfinished, which is when
            ' InicioProceso is False.
            If Not InicioProceso Then
                lblNoAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblNoAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblNoAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If

            ' PermisoModulo is written on both outcomes, so the stored value always matches the
            ' result of the latest check.
            objVariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            objVariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Acceso = True
        End If

        objVariablesRF = Nothing
        Return Acceso
    End Function


#End Region


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objVariables As New VariablesRF_Class
        Dim frm As System.Web.UI.MobileControls.Form

        ' The permission and sequence checks run only on the first request. Postbacks are checked
        ' by each button through _ValidaForma.
        If Not Page.IsPostBack Then

            'Verificaremos el indice de seguridad del modulo
            If ValidaPermisos(True) Then
                'Si tiene permisos para tomar el monitoreo, cargaremos la información acerca del producto
                'Lo primero que haremos, es validar que si este no es el proceso
                objVariables.SeleccionaProceso(Me.User.Identity.Name, "URL")

                'Validamos que la URL exista, en caso que exista, y que no sea la URL de éste proceso, lo redireccionamos a la dirección que trajo
                'éste dato...
                If Not objVariables.Err And objVariables.Valor <> vbNullString Then

                    'Validamos que sea la dirección del proceso actual.
                    If objVariables.Valor <> "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx" Then

                        'Redireccionamos, porque se supone que estamos en otra aplicación.
                        Me.RedirectToMobilePage(CStr(objVariables.Valor))
                    End If
                End If

                'Guardamos la ruta del proceso actual.
                objVariables.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Contenedor/ra_AsociaContenedor.aspx")


                'Mostramos los datos del formulario.
                'Verificamos la variable de proceso actual.
                objVariables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                ' A stored FormaActual means the process was left midway, so the user resumes at
                ' that screen. Without one, this is a fresh start and the warehouse setup is
                ' checked first.
                If Not objVariables.Err Then

                    'Activamos el proceso...
                    _ActivaForma(CStr(objVariables.Valor))
                Else

                    'Verificamos que lo primero que haremos será validar que cuando el usuario solo
                    If _usuarioBodega() Then

                        'Si sólo tiene una bodega, podemos continuar, si no, mostraremos una pantalla de error y se debe cerrar sesión
                        objVariables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionContenedor")
                        _ActivafrmSeleccionContenedor()
                    Else

                        'Si contiene más de una bodega, error en el login del usuario.
                        objVariables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = frmError
                    End If
                End If

            Else
                Me.ActiveForm = frmNoAcceso
            End If

        End If

        objVariables = Nothing
        ' Runs on every request, postbacks included, so the style is applied to whichever form
        ' ends up active.
        frm = Me.ActiveForm
        AsignaEstiloRF(frm)
        Me.ActiveForm = frm
    End Sub
#Region "Botones"

    Public Sub cmdContinuar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmVerDetalle") = True Then
            'Continuaremos con la opcion de capturar código de barras
            'La primer acción es reemplazar el valor de la forma actual.
            objVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")

            _ActivafrmSeleccionConjunto()
        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub


    Public Sub cmdVerDetalle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmSeleccionConjunto") = True Then
            'Continuaremos con la opcion de capturar código de barras
            'La primer acción es reemplazar el valor de la forma actual.
            objVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerDetalle")

            'Activaremos la pantalla de ver detalle
            _ActivafrmVerDetalle()
        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub


    Public Sub cmdAceptaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmSeleccionConjunto") = True Then

            ' Each step fills lblErrorMsg when it fails, so the error screen shows the reason from
            ' the step that stopped.
            If _ValidaConjunto() Then

                'Aplicamos el movimiento y mandamos a la pantalla correspondiente.
                If _AsociaConjunto() Then

                    'Mandamos a pedir la nueva pantalla.
                    _ActivafrmSeleccionConjunto()
                Else
                    Me.ActiveForm = frmError
                End If
            Else
                Me.ActiveForm = frmError
            End If

        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmSeleccionConjunto") = True Then

            ' Leaves the process and deletes the user's variables, so pallets already attached
            ' stay attached.
            _goBack()
        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub

    Public Sub cmdAgrupaConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtIDConjunto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionConjunto.Content.FindControl("txtIDConjunto"), Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class
        Dim objAsociaContenedor As New AsociaContenedor_Class
        Dim IDContenedor As String

        IDContenedor = CStr(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDContenedor"))

        ' On success the active form is left unchanged. On failure the error screen shows the
        ' message.
        objAsociaContenedor.AgrupaContenedor(IDContenedor, Me.User.Identity.Name)

        If objAsociaContenedor.Err Then
            lblError.Text = objAsociaContenedor.ErrorStr
            Me.ActiveForm = frmError
        End If
        objAsociaContenedor = Nothing
    End Sub


    Public Sub cmdAceptaContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmSeleccionContenedor") = True Then

            'Valida contenedor, esta es otra validación especial, ya que se consulta a la base para revisar
            ' si el pallet que se escribe, no exista en el sistema.
            If _ValidaContenedor() Then

                'Mandamos a la siguiente pantalla y también guardamos la pantalla actual
                objVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionConjunto")

                'Activamos forma.
                _ActivafrmSeleccionConjunto()
            Else
                Me.ActiveForm = frmError
            End If
        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub

    'Metodo que llama al menu principal sin terminar la asociación del contenedor
    Public Sub cmdCancelaContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objVariablesRF As New VariablesRF_Class

        'Iniciaremos el proceso de Aceptar, validando que no tengamos ningun tipo de error
        If _ValidaForma("frmSeleccionContenedor") = True Then

            _goBack()
        Else
            Me.ActiveForm = frmError
        End If

        objVariablesRF = Nothing
    End Sub

    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _errorResume()
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The user's variables are not deleted here.
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub


#End Region

    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        ' When the view state has expired, the user is sent to the timeout page.
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
