Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

#Region "Variables"

#End Region

#Region "Funciones"
    ''' <summary>
    ''' The device is valid only when the query succeeds and returns at least one configuration row
    ''' for normal movement on transfer tasks.
    ''' </summary>
    Private Function _ValidaConfiguracionEquipo() As Boolean
        Dim txtEquipoID As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSeleccionEquipo.Content.FindControl("txtEquipoID"), System.Web.UI.MobileControls.TextBox)
        Dim dtsConfiguracionEquipo As DataSet
        Dim objConfiguracionEquipo As New ConfiguracionEquipo_Class
        Dim _Valido As Boolean = False

        ' Empty or non-numeric text in the device box makes the validation return False.
        If Not IsNumeric(txtEquipoID.Text) Then
            Return False
        End If
        objConfiguracionEquipo.IDEquipo = CType(txtEquipoID.Text, Integer)
        objConfiguracionEquipo.IDTipoMovimiento = TipoMovimiento_Enum.Normal
        objConfiguracionEquipo.IDTipoTarea = TipoTarea_Enum.Traslado

        dtsConfiguracionEquipo = objConfiguracionEquipo.Selecciona(ConfiguracionEquipo_Class.TipoConsulta.PorTipoDeMovimiento)
        If Not objConfiguracionEquipo.Err Then
            If dtsConfiguracionEquipo.Tables(0).Rows.Count > 0 Then
                _Valido = True
            End If
        End If

        Return _Valido

    End Function

    ''' <summary>
    ''' Convierte las cantidades a Pzas en el caso de las tareas de traslado y reabastecimiento
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _ConvierteCantidadAPzas()
        ' This changes both quantities in place. Calling it twice multiplies by the factor twice,
        ' so it must run once per capture.
        Dim objVariablesRF As New VariablesRF_Class
        Dim nFactorConversion As Double

        ' The factor is read per user. An empty or non-numeric value makes the cast fail.
        nFactorConversion = CType(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "FactorConversionCantidad"), Double)
        ' Only the taken quantity has its fraction dropped before converting; the quantity to take
        ' keeps it. Example: 3.7 taken with a factor of 12 becomes 3, then 36.
        _DatosSurtir.CantidadTomada = Fix(_DatosSurtir.CantidadTomada)

        ' Both results are rounded to nDECIMALES places after multiplying.
        _DatosSurtir.CantidadTomada = Math.Round(_DatosSurtir.CantidadTomada * nFactorConversion, nDECIMALES)
        _DatosSurtir.CantidadATomar = Math.Round(_DatosSurtir.CantidadATomar * nFactorConversion, nDECIMALES)
    End Sub

    ''' <summary>
    ''' Valida el ID del Pallet a surtir
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _ValidaPallet() As Boolean
        Dim txtIDConjuntoSP As System.Web.UI.MobileControls.TextBox = CType(Me.PanelSolicitaPallet.Content.FindControl("txtIDConjuntoSP"), System.Web.UI.MobileControls.TextBox)
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class
        Dim objColaTarea As New ColaTarea_Class
        Dim bValido As Boolean = True

        ' When the pallet box is hidden, the result is True without reading the task or setting
        ' IDConjunto.
        If txtIDConjuntoSP.Visible Then
            ' Comparing with Nothing treats blank or all-space input as missing.
            If Trim(txtIDConjuntoSP.Text) <> Nothing Then
                ' The task is read from the user's RF variables before validation, so the check is
                ' against the task currently assigned.
                _DatosSurtir.IDTarea = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTarea")

                'Se ajusta para que se puedan leer etiquetas que contengan de 9 a 12 dígitos
                If Common_Class.ObtieneSubProyecto(CType(Me.Session("cia"), String)) = "smartbox" Then
                    If Len(txtIDConjuntoSP.Text) > 12 And Len(txtIDConjuntoSP.Text) <> 15 Then
                        ' Only lengths of 13, 14 or 16 and more are rewritten; exactly 15 passes
                        ' through unchanged. A 14-character scan keeps its last 9 characters and
                        ' gets three zeros appended to reach 12. If trimming removes spaces, more
                        ' zeros are added.
                        txtIDConjuntoSP.Text = Right(txtIDConjuntoSP.Text, 9).ToString.Trim.PadRight(12, "0"c)
                    End If
                End If

                ' Both the check and the stored value use the trimmed text, so surrounding spaces
                ' never reach the task queue.
                If objColaTarea.ValidaConjuntoSurtido(_DatosSurtir.IDTarea, Trim(txtIDConjuntoSP.Text)) Then
                    _DatosSurtir.IDConjunto = Trim(txtIDConjuntoSP.Text)
                    ' Keeps the selected pallet in the user's RF variables so later steps can read
                    ' it.
                    objVariablesRF.Escribe(Me.User.Identity.Name, "IDConjuntoSel", _DatosSurtir.IDConjunto)
                Else
                    bValido = False
                    ' The reason for the rejection comes from the task queue itself.
                    lblErrorMsg.Text = objColaTarea.ErrorStr
                End If
            Else
                bValido = False
                lblErrorMsg.Text = "No ha indicado el pallet a surtir"
            End If
        End If

        Return bValido
    End Function


    ''' <summary>
    ''' Valida el Volumen y el Peso de la Fibra para el Charolon
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaVolumenOPesoEtiqueta()

        'Objeto que muestra los mensajes de error en la captura de datos
        Dim lblErrorMsg As System.Web.UI.MobileControls.Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim objVariablesRF As New VariablesRF_Class
        Dim objTipoEtiquetaMaestra As New TipoEtiquetaMaestra_Class
        Dim objReg As New RegistroSurtido_Class
        Dim nPesoTotal, nVolumenTotal As Double
        Dim nPesoFibra As Double
        Dim nVolumenFibra As Double
        Dim sValidaVol As String
        Dim sValidaPes As String
        Dim bVolumenOk As Boolean = True
        Dim bPesoOk As Boolean = True
        Dim sEtiqMtra As String


        'Verifica que los parámetros de Volumen y Peso en la configuración de la bodega esten activos
        sValidaVol = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "ValidaVolumenEnEtiqMtra")
        sValidaPes = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "ValidaPesoEnEtiqMtra")
        sEtiqMtra = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "EtiquetaMaestra")
        objTipoEtiquetaMaestra.IDTipoEtiquetaMaestra = CType(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDTipoEtiquetaMaestra"), Integer)
        objTipoEtiquetaMaestra.SeleccionaProceso()

        ' If either lookup reports an error, both results stay True. The pallet is then accepted
        ' with no warning.
        If Not objTipoEtiquetaMaestra.Err Then
            objReg.TotalPesoVolumenEtiqueta(sEtiqMtra, nVolumenTotal, nPesoTotal)
            If Not objReg.Err Then
                'Si el peso de la fibra mas el peso de las cajas es mayor que el Peso del pallet muestra el mensaje
                nPesoFibra = objTipoEtiquetaMaestra.Peso
                ' A configured volume takes precedence over the one calculated from the
                ' dimensions.
                If objTipoEtiquetaMaestra.Volumen <> 0 Then
                    nVolumenFibra = objTipoEtiquetaMaestra.Volumen
                Else
                    ' When no volume is configured, the capacity comes from the dimensions. If any
                    ' dimension is zero, the capacity is zero and the volume check is skipped.
                    nVolumenFibra = objTipoEtiquetaMaestra.Largo * objTipoEtiquetaMaestra.Alto * objTipoEtiquetaMaestra.Ancho
                End If
                If sValidaVol = "SI" Then
                    ' Flags the pallet as full when the total is over capacity, or when the free
                    ' share left is below the tolerance percentage. Example: capacity 2.0, total
                    ' 1.9, tolerance 10 gives 100 - 95 = 5 free, and 5 < 10, so it is full. The >
                    ' 0 guard keeps a zero capacity from dividing by zero and skips the check.
                    If nVolumenFibra > 0 AndAlso (nVolumenTotal > nVolumenFibra Or ((100 - (nVolumenTotal / nVolumenFibra * 100)) < objTipoEtiquetaMaestra.Tolerancia)) Then
                        bVolumenOk = False
                        lblErrorMsg.Text = "El pallet de surtido se encuentra completo en volumen para llevarse al andén"
                    End If
                End If
                If sValidaPes = "SI" Then
                    ' Same rule as the volume check, applied to weight. If both checks fail, this
                    ' message replaces the volume message, so only the weight warning is shown.
                    If nPesoFibra > 0 AndAlso (nPesoTotal > nPesoFibra Or ((100 - (nPesoTotal / nPesoFibra * 100)) < objTipoEtiquetaMaestra.Tolerancia)) Then
                        bPesoOk = False
                        lblErrorMsg.Text = "El pallet de surtido se encuentra completo en peso para llevarse al andén"
                    End If
                End If
            End If

        End If

        objTipoEtiquetaMaestra = Nothing
        objReg = Nothing
        objVariablesRF = Nothing

        'Si entra en esta condicion significa que ubo un error y no se acumulo alguno de los dos.
        Return (bPesoOk And bVolumenOk)


    End Function

    ''' <summary>
    ''' Valida el Volumen y el Peso de la Bodega
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidaVolumenOPesoBodega() As Boolean
        Dim objVariablesRF As New VariablesRF_Class
        Dim objConfiguracionBodega As New ConfiguracionBodega_Class
        Dim sVolumen As String
        Dim sPeso As String
        Dim ValidaVolumenPeso As Boolean = False

        sVolumen = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "ValidaVolumenEnEtiqMtra")
        sPeso = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "ValidaPesoEnEtiqMtra")

        'Si las propiedades están vacias significa que no ha seleccionado la bodega y se deben de tomar los datos de la base
        If sVolumen = Nothing Or sPeso = Nothing Then
            objConfiguracionBodega.IDBodega = CLng(objVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDBodega"))
            objConfiguracionBodega.SeleccionaProceso()

            ' If the warehouse query fails, both values stay empty, the function returns False and
            ' no validation runs.
            If Not objConfiguracionBodega.Err Then
                sVolumen = objConfiguracionBodega.ValidaVolumenEnEtiqMtra
                sPeso = objConfiguracionBodega.ValidaPesoEnEtiqMtra
                objVariablesRF.Escribe(Me.User.Identity.Name, "ValidaVolumenEnEtiqMtra", sVolumen)
                objVariablesRF.Escribe(Me.User.Identity.Name, "ValidaPesoEnEtiqMtra", sPeso)
            End If
        End If

        'Si cualquiera de las dos validaciones está habilitada entonces se ejecuta la validacion
        If sVolumen = "SI" Or sPeso = "SI" Then
            ValidaVolumenPeso = True
        End If

        objVariablesRF = Nothing
        objConfiguracionBodega = Nothing
        Return ValidaVolumenPeso

    End Function

    ''' <summary>
    ''' Valida si el usuario tiene permiso para accesar al modulo
    ''' </summary>
    ''' <remarks></remarks>
    Private Function _ValidaPermisos() As Boolean
        Dim objSeguridad As New Seguridad_Class
        Dim lblMsgAcceso As System.Web.UI.MobileControls.Label = CType(Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso"), System.Web.UI.MobileControls.Label)
        Dim bValido As Boolean
        Dim sTipoEmb As String
        Dim objVariablesRF As New VariablesRF_Class

        ' A tipoEmb value in the query string takes precedence over the process type saved for the
        ' user.
        If Me.Page.Request.QueryString.Get("tipoEmb") <> Nothing Then
            sTipoEmb = Me.Page.Request.QueryString.Get("tipoEmb")
        Else
            sTipoEmb = objVariablesRF.ObtieneValor(Me.User.Identity.Name, "TipoProceso")
        End If

        'Verifica que tipo de embarque se va a realizar
        If sTipoEmb = "Emb" Then
            'Verifica los permisos en las tarea de surtido para embarque
            bValido = objSeguridad.Valida(User.Identity.Name, CType(Me.Session("Rol"), Integer), enumAplicaciones.RF, enumModulosRF.Empaque, enumTareasRF.Surtido, enumOpcionesMenu.Acceso)
        ElseIf sTipoEmb = "Doc" Then
            'Verifica los permisos en las tarea de surtido para documento
            bValido = objSeguridad.Valida(User.Identity.Name, CType(Me.Session("Rol"), Integer), enumAplicaciones.RF, enumModulosRF.Empaque, enumTareasRF.SurtidoConsolida, enumOpcionesMenu.Acceso)
        ElseIf sTipoEmb = "EmbGral" Then
            'Verifica los permisos en la opcion 'Otro' de surtido, para utilizar cuando el sorter no esta disponible
            bValido = objSeguridad.Valida(User.Identity.Name, CType(Me.Session("Rol"), Integer), enumAplicaciones.RF, enumModulosRF.Empaque, enumTareasRF.SurtidoOtro, enumOpcionesMenu.Acceso)
        End If

        If Not bValido Then
            lblMsgAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            'Muestra el sitio al cual se redireccionará
            objVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
            ' The administrator instructions are added only when a URL variable exists for the
            ' user. And evaluates both sides, so Valor is read even after an error.
            If Not objVariablesRF.Err And objVariablesRF.Valor <> Nothing Then
                lblMsgAcceso.Text &= "Solicite con el administrador del sistema que restablezcan los permisos para el rol "
                lblMsgAcceso.Text &= Me.Session("IDRol") & " y el usuario " & Me.User.Identity.Name & " para el módulo de reabasto automático, "
                lblMsgAcceso.Text &= " para que se termine el proceso y se restablezca la funcionalidad de la terminal"
            End If
        End If

        objVariablesRF = Nothing
        objSeguridad = Nothing
        Return bValido
    End Function
#End Region

End Class
