Partial Public Class ra_ConversionProducto
    Inherits System.Web.UI.MobileControls.MobilePage
    'Variables
    Private _Err As Boolean
    Private _ErrorStr As String
    Private Enum TipoAjuste
        Mas = 1
        Cero = 0
        Menos = -1
    End Enum

    Public cmdSelTipoConversion As System.Web.UI.MobileControls.ObjectListCommand


    Private Enum estatusLogIn 'EstatusModulo
        okPassword = 1
    End Enum

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim _varReaderSharedFiel As New VariablesRF_Class
        cmdSelTipoConversion = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Not (Page.IsPostBack) Then
            If ValidaPermisos(True) Then
                'obtener URL
                _varReaderSharedFiel.SeleccionaProceso(Me.User.Identity.Name, "URL")

                If Not (_varReaderSharedFiel.Err) Then

                    If _varReaderSharedFiel.Valor <> Nothing Then
                        If _varReaderSharedFiel.Valor <> "/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx" Then

                            'redireccion
                            RedirectToMobilePage(_varReaderSharedFiel.Valor)

                        End If
                    End If

                End If
                'update URL
                _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx")

                ' obtiene el nombre de la ultima forma activa
                _varReaderSharedFiel.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                If Not (_varReaderSharedFiel.Err) Then
                    ' activar la última forma activa
                    _ActivaForma(_varReaderSharedFiel.Valor)
                Else
                    ' activar forma inicial, si tiene permiso de bodega pasa al siguiente sino,  manda un error
                    ' verifica si el usuario tiene acceso a solo una bodega y 
                    If Not _usuarioBodega() Then
                        'si ocurrio algun error manda la forma de error
                        _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = Me.frmError
                    Else
                        _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelPermiso")
                        Me.ActiveForm = Me.frmSelPermiso
                    End If
                End If
            Else
                Me.ActiveForm = Me.frmNoAcceso
            End If
        End If

        _varReaderSharedFiel = Nothing
        Dim frm As System.Web.UI.MobileControls.Form = Me.ActiveForm
        GeneralRF_Module.AsignaEstiloRF(frm)
        Me.ActiveForm = frm
    End Sub

    Sub cmdAceptaPermiso_Click(sender As Object, e As EventArgs)
        Dim _Usr, _pass As System.Web.UI.MobileControls.TextBox
        Dim _usuario, _Password As String

        'Usuario y Password 
        _Usr = CType(panelSelPermiso.Content.FindControl("txtUsuario"), System.Web.UI.MobileControls.TextBox)
        _pass = CType(panelSelPermiso.Content.FindControl("txtContrasena"), System.Web.UI.MobileControls.TextBox)

        _usuario = UCase(_Usr.Text)
        _Password = _pass.Text

        ra_LogIn(_usuario, _Password)
    End Sub

    Sub cmdCancelaPermiso_Click(sender As Object, e As EventArgs)


        _goBack()
    End Sub

    Private Function _ValidaUsuarioAdmin() As Boolean 'OPCIONAL
        Dim lobjGeneral As Object
        Dim lstrsql As String
        Dim lintInstruccion As Integer

        lobjGeneral = TipoDB("strConnSQL")

        'hace los inserts en la tabla ProcesoSubModulo
        lstrsql = "INSERT INTO ProcesoSubModulo(IDProceso, IDSistema, IDModulo, IDSubModulo, IDEstadoSeguridad)"
        lstrsql = lstrsql & " VALUES ("

        lobjGeneral.EjecutaDB(lstrsql)

        _Err = lobjGeneral.Err
        _ErrorStr = lobjGeneral.ErrorStr

    End Function


    ''' <summary>
    ''' funcion que valida el usuario y password y redirecciona la pagina a la forma inicial
    ''' </summary>
    ''' <param name="_Usr"></param>
    ''' <param name="_Password"></param>
    ''' <remarks></remarks>
    Private Sub ra_LogIn(_Usr As String, _Password As String)
        Dim _lblErrorMsg As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _varReaderSharedFiel As New VariablesRF_Class
        Dim objUsuario As Usuario_Class
        Dim objUsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim ds As DataSet

        If _LogIn(_Usr, _Password) = estatusLogIn.okPassword Then
            'objeto usuario
            objUsuario = New Usuario_Class
            objUsuario.IDUsuario = _Usr
            objUsuario.Password = _Password
            objUsuario.SeleccionaProceso()
            objUsuarioBodegaCompania = New UsuarioBodegaCompania_Class
            objUsuarioBodegaCompania.IDUsuario = objUsuario.IDUsuario
            Try

                ds = objUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Companias)
                Me.Session("Cia") = CType(ds.Tables(0).Rows(0).Item(0), Long)
                Me.Session("CiaDesc") = ds.Tables(0).Rows(0).Item(1)

                'OBTIENE EL ROL DEL USUARIO
                'En la funcion SELECCIONA_BUSCAGENERAL se trae el rol asignado al usuario 

                Dim objRolUsuario As New UsuarioRol_Class
                objRolUsuario.IDUsuario = _Usr
                Dim dsRol As DataSet = objRolUsuario.SeleccionaBuscaGeneral()

                'Asignacion de Rol
                If dsRol.Tables(0).Rows(0).Item("IDRol") <> 1 Then
                    _lblErrorMsg.Text = "No Cuenta con permiso para Conversion de Producto. Consulte a su supervisor"

                    Me.ActiveForm = Me.frmError
                Else
                    _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelProducto")
                    Me.ActiveForm = Me.frmSelProducto
                End If

                If Not (dsRol Is Nothing) Then
                    'destroy objects.
                    ds.Dispose()
                End If

            Catch exc As Exception
                objUsuario.LogOut(_Usr)
                Me.Session("Rol") = Nothing
                Me.Session("Cia") = Nothing
                Me.Session("CiaDesc") = Nothing
                _lblErrorMsg.Text = "Usuario con perfil incompleto, consulte a su administrador."
                Me.ActiveForm = Me.frmError

            End Try


            'destroy objects.
            If Not (ds Is Nothing) Then
                ds.Dispose()
                ds = Nothing
                Exit Sub
            End If
        Else
            _lblErrorMsg.Text = "Ocurrió un problema con su password, consulte a su administrador."
            Me.ActiveForm = Me.frmError
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' funcion que valida si el usuario y el password son correctos.
    ''' </summary>
    ''' <param name="Usuario"></param>
    ''' <param name="pass"></param>
    ''' <returns> Integer</returns>
    ''' <remarks></remarks>
    Private Function _LogIn(ByRef Usuario As String, ByRef pass As String) As Integer
        Dim objGeneral As Usuario_Class
        Dim objVariablesPC As VariablesPC_Class

        objGeneral = New Usuario_Class
        objVariablesPC = New VariablesPC_Class

        Dim _PasswordActual As String
        Dim _PasswordAcceso As String

        objGeneral.IDUsuario = Usuario
        objGeneral.SeleccionaProceso()

        If Not (objGeneral.Err) Then
            If objGeneral.IDEstadoUsuario = 1 Or objGeneral.IDEstadoUsuario = 2 Then

                _PasswordActual = objGeneral.Password

                _PasswordAcceso = System.Web.Security.FormsAuthentication.HashPasswordForStoringInConfigFile(pass, "MD5")
                If _PasswordActual = _PasswordAcceso Then

                    'validar vigencia del password
                    If Date.Today <= CType(objGeneral.FechaCaducidad, Date) Then

                        _Err = False 'paso todas las validaciones
                        _LogIn = estatusLogIn.okPassword

                    Else
                        _LogIn = -1
                        _Err = True
                        _ErrorStr = "El password esta vencido."
                    End If

                Else
                    _LogIn = 0
                    _Err = True
                    _ErrorStr = "El password es incorrecto"

                End If
            Else
                Select Case objGeneral.IDEstadoUsuario
                    Case 3 ' es el 3 por que la tabla objGeneral es la tabla de Usuario
                        _ErrorStr = "El usuario esta bloqueado"
                End Select

                _Err = True
                _LogIn = 0

            End If
        Else
            _Err = objGeneral.Err
            _ErrorStr = objGeneral.ErrorStr
            _LogIn = 0
        End If

    End Function

    Sub cmdAceptaProducto_Click(sender As Object, e As EventArgs)
        Dim _lblErrorMsg As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _txtIDProducto As System.Web.UI.MobileControls.TextBox = CType(panelSelProducto.Content.FindControl("txtIDProducto"), System.Web.UI.MobileControls.TextBox)
        Dim _lstTipoConversion As System.Web.UI.MobileControls.ObjectList = CType(PanelTipoConversion.Content.FindControl("olTipoConversion"), System.Web.UI.MobileControls.ObjectList)
        Dim _varReaderSharedFiel As New VariablesRF_Class

        Dim objProducto As New Producto_Class
        Dim RazonReproceso As String

        ' Aqui va el coigo del producto ingresado para comprobar la bodega y la compañia
        Dim _lRFIDBodega, _RFIDCompania As Long

        RazonReproceso = Nothing 'Se inicializa la RazonReproceso

        _RFIDCompania = CType(Me.Session("Cia"), Long)

        'Se valida la forma de texto del producto  del producto, se envia el nombre de la pagina ya que es la parte de la secuencia del programa anterior a esta:
        ' Valida si el producto existe y pertenece a alguna bodega 
        If _ValidaForma("frmSelProducto") Then
            ' obtiene la bodega
            _lRFIDBodega = CType(_varReaderSharedFiel.ObtieneValor(Me.User.Identity.Name, "IDBodega"), Long)


            If objProducto.ValidaProducto(CType(Me.Session("Cia"), Long), _txtIDProducto.Text.Replace("'", ""), RazonReproceso, False) Then

                Dim dsConversionProducto As DataSet

                ' Asigna los tipos de producto 
                dsConversionProducto = _BuscaConversionProducto(CType(Me.Session("Cia"), Long), _txtIDProducto.Text.Replace("'", ""))

                If Not _Err Then
                    If dsConversionProducto.Tables.Count > 0 Then
                        If dsConversionProducto.Tables(0).Rows.Count > 0 Then
                            _lstTipoConversion.DataSource = dsConversionProducto
                            _lstTipoConversion.DataBind()
                            _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelTipoConversion")
                            Me.ActiveForm = Me.frmSelTipoConversion
                        Else
                            _lblErrorMsg.Text = "No existen opciones de conversion producto"
                            Me.ActiveForm = Me.frmError
                        End If
                    Else
                        _lblErrorMsg.Text = "No existen opciones de conversion producto"
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    _lblErrorMsg.Text = _ErrorStr
                    Me.ActiveForm = Me.frmError
                End If

            Else
                _lblErrorMsg.Text = "El producto no existe"
                Me.ActiveForm = Me.frmError
            End If
        Else
            ' pantilla fuera de secuencia
            Me.ActiveForm = Me.frmError
        End If


        'Regresa a null el valor de la variable y destruye la variable del producto

        _txtIDProducto.Text = Nothing
        _varReaderSharedFiel = Nothing
    End Sub

    ''' <summary>
    '''  se ejecuta cuando el usuario da click en seleccionar de la lista de productos destino
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub olTipoConversion_command(sender As Object, e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)

        Dim _varReaderSharedFiel As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then

            _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "IDProductoDestino", Trim(e.ListItem(1)))
            _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelTipoConversion")
            Me.ActiveForm = frmSelTipoConversion
        End If

        _varReaderSharedFiel = Nothing
    End Sub

    ''' <summary>
    '''  se ejecuta cuando el usuario da click en Cancelar de la lista de productos destino
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub cmdCancelaProducto_Click(sender As Object, e As EventArgs)

        Dim _varReaderSharedFiel As New VariablesRF_Class

        _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelPermiso")
        Me.ActiveForm = Me.frmSelPermiso
    End Sub
    Private Function _BuscaConversionProducto(IDCompania As Integer, IDProducto As String) As DataSet

        'Creación de Objetos para la captura de datos y componente para acceso a datos DB
        Dim strSQL, strmsg As String
        Dim blnError As Boolean
        Dim objGeneral As Object

        objGeneral = TipoDB("strConnSQL")

        'Instruccion SQL Requerida para la seleccion de Tipos de productos

        strSQL = "SELECT IDBodega,IDCompania,IDProductoOrigen,IDProductoDestino,Prioridad,FactorConversion,Cantidad "
        strSQL = strSQL & "from ProductoConversion "

        strSQL = strSQL & "where IDCompania = " & IDCompania.ToString() & " and IDProductoOrigen='" & Replace(IDProducto, "'", "''") & "'"

        'Regresa Dataset de resultados
        _BuscaConversionProducto = objGeneral.SeleccionaDB(strSQL, "ConversionProducto")
        _Err = objGeneral.Err
        _ErrorStr = objGeneral.ErrorStr
    End Function
    Sub addCommandTipoConversion(sender As Object, e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim _lstProductos As System.Web.UI.MobileControls.ObjectList = CType(PanelTipoConversion.Content.FindControl("olTipoConversion"), System.Web.UI.MobileControls.ObjectList)
        _lstProductos.Commands.Add(cmdSelTipoConversion)

    End Sub
    Sub cmdCancelarTipoConversion_Click(sender As Object, e As EventArgs)

        Dim _varReaderSharedFiel As New VariablesRF_Class

        _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "FormaActual", "frmSelProducto")

        Me.ActiveForm = frmSelProducto
    End Sub

    ''' <summary>
    ''' Esta funcion revisa que el usuario en turno tenga una sola bodega.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _usuarioBodega() As Boolean

        Dim _lblErrorMsg As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim _UsuarioTurnoActual As String = Me.User.Identity.Name
        Dim _BodegaActual As Long = 0
        Dim _ok As Boolean = True
        Dim objUsuarioBodegaCompania As UsuarioBodegaCompania_Class
        Dim ds As DataSet
        Dim _varReaderSharedFiel As VariablesRF_Class

        objUsuarioBodegaCompania = New UsuarioBodegaCompania_Class
        _varReaderSharedFiel = New VariablesRF_Class
        _lblErrorMsg.Text = Nothing ' se limpia el error

        objUsuarioBodegaCompania.IDUsuario = _UsuarioTurnoActual

        ' Se obtiene el usuario con solo una bodega

        ds = objUsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not objUsuarioBodegaCompania.Err Then
            If ds.Tables(0).Rows.Count = 1 Then
                _BodegaActual = CType(ds.Tables(0).Rows(0).Item("IDBodega"), Long)
                _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "IDBodega", _BodegaActual.ToString)
                ' obtiene el rol
                If Me.Session("Rol") = Nothing Then
                    _varReaderSharedFiel.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not _varReaderSharedFiel.Err Then
                        Me.Session("Rol") = CType(_varReaderSharedFiel.Valor, Long)
                    Else
                        _ok = False
                    End If
                Else
                    _varReaderSharedFiel.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If

                If Not _ok Then
                    _lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                _ok = False
                _lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _ok = False
            _lblErrorMsg.Text = objUsuarioBodegaCompania.ErrorStr
        End If

        objUsuarioBodegaCompania = Nothing
        _varReaderSharedFiel = Nothing

        If Not (ds Is Nothing) Then
            'destroy objects.
            ds.Dispose()
            ds = Nothing
        End If

        Return _ok
    End Function


    Private Sub _goBack()
        Dim _varReaderSharedFiel As New VariablesRF_Class

        _varReaderSharedFiel.IDUsuario = Me.User.Identity.Name
        _varReaderSharedFiel.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
    End Sub


    ''' <summary>
    ''' funcion que activa el formulario anterior para seguir con la secuencia. segun la secuencia obtenida
    '''  la forma puede ser la actual o la anterior a la actual
    '''  esto se hace para el caso en que el usuario en dispositivo de movil puede dar un click atras, entonces
    '''  se tiene que evitar que vaya hacia atras  y recuperar la informacion que ingreso en ese momento. Las secuencias
    '''  son las siguientes:
    '''  frmSelPermiso => frmSelProducto => frmSelTipoConversion
    ''' Cada vez que se escuchen los botones en la barra del movil se debe de actualizar 
    ''' </summary>
    ''' <param name="NombreForma"></param>
    ''' <remarks></remarks>
    Private Sub _ActivaForma(NombreForma As String)

        Select Case NombreForma
            Case "frmSelPermiso"
                Me.ActiveForm = Me.frmSelPermiso
            Case "frmSelProducto"
                Me.ActiveForm = Me.frmSelProducto
            Case "frmSelTipoConversion"
                Me.ActiveForm = Me.frmSelTipoConversion
            Case "Menu"
                _goBack()
            Case "frmError"
                Me.ActiveForm = Me.frmError
        End Select

    End Sub
    ''' <summary>
    ''' funcion que valida si el usuario en turno tiene acceso al módulo
    ''' </summary>
    ''' <param name="InicioProceso"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaPermisos(InicioProceso As Boolean) As Boolean
        Dim objSeguridad As Seguridad_Class
        objSeguridad = New Seguridad_Class
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), System.Web.UI.MobileControls.Label)

        Dim varReaderSharedFiel As New VariablesRF_Class

        ValidaPermisos = False

        If Not (objSeguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), 1, 2, 11, 5)) Then

            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "

            If Not InicioProceso Then
                lblMsgAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"

            End If

            varReaderSharedFiel.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")

        Else 'si existe 
            varReaderSharedFiel.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            ValidaPermisos = True
        End If

        varReaderSharedFiel = Nothing
    End Function

    Private Function _ConversionProducto() As Boolean

    End Function

    ''' <summary>
    ''' funcion que valida si la pantalla que se esta utilizando es la que corresponde de acuerdo a la seciencia
    ''' </summary>
    ''' <param name="_pantalla"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _ValidaForma(_pantalla As String) As Boolean
        Dim _varReaderSharedFiel As New VariablesRF_Class
        Dim _lblErrorMsg As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        If _varReaderSharedFiel.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx" Then
            _varReaderSharedFiel.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = _varReaderSharedFiel.Valor Then
                _ValidaForma = True
            Else
                _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."

                _ValidaForma = False

            End If
        Else
            _lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."

            _ValidaForma = False
        End If

        _varReaderSharedFiel = Nothing
    End Function


    Sub cmdErrorAceptar_Click(sender As Object, e As EventArgs)

        _errorResume()
    End Sub

    Sub cmdAceptaNoAcceso_Click(sender As Object, e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
    End Sub
    Private Sub _errorResume()
        Dim _varReaderSharedFiel As New VariablesRF_Class
        Dim _URL As String = _varReaderSharedFiel.ObtieneValor(Me.User.Identity.Name, "URL")

        If _URL = "/LORSANIX/Radio/MovimientoInterno/ra_ConversionProducto.aspx" Then
            _varReaderSharedFiel.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(_varReaderSharedFiel.Valor)
        Else
            RedirectToMobilePage(_URL)
        End If

        _varReaderSharedFiel = Nothing
    End Sub
End Class
