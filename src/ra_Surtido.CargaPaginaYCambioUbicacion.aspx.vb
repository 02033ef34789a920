' Handles a mobile picking page's first load and the confirmation of a new origin location for the
' current task. On first load, Page_Load checks permissions and redirects to any other page stored
' for the user. It then records this page, and either resumes the stored current form or picks a
' starting form from the tipoEmb query value. cmdAceptaCambioUbicacion_Click validates the typed
' location, changes its lock and makes it the task detail's origin, then changes the lock of the
' old origin and moves on to product selection. Per-user values read and written through
' VariablesRF_Class, keyed by user name, carry state such as FormaActual, IDTarea and IDBodega
' between requests. Any failure writes lblErrorMsg and switches to frmError.
Option Strict Off
Imports System.Web.UI
Imports System.Web.UI.MobileControls

Partial Public Class ra_Surtido
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Each step runs only if the one before it succeeded, and the first failure shows its message
    ''' on frmError and skips the rest.
    ''' </summary>
    Sub cmdAceptaCambioUbicacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The controls sit inside panel templates, so they are located by ID through each panel's
        ' Content.
        Dim txtIDUbicacionCambia As MobileControls.TextBox = CType(PanelCambiaUbicacion.Content.FindControl("txtIDUbicacionCambia"), MobileControls.TextBox)
        Dim lblErrorMsg As MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), MobileControls.Label)
        Dim Ubicacion As New Ubicacion_Class
        Dim VariablesRF_Class As New VariablesRF_Class
        Dim DetalleTareaSurtidoCambia As New DetalleTareaSurtido_Class
        Dim ControlName As String = txtIDUbicacionCambia.UniqueID


        ' IsNumeric also accepts values such as "1.5"; values with a fractional part are refused so
        ' the Long conversion below never rounds to another location number.
        If IsNumeric(txtIDUbicacionCambia.Text) AndAlso CDbl(txtIDUbicacionCambia.Text) = Fix(CDbl(txtIDUbicacionCambia.Text)) Then
            ' The warehouse comes from the user's stored values, not from the form, so the
            ' location lookup is scoped to the warehouse the user is working in.
            Ubicacion.IDBodega = CType(VariablesRF_Class.ObtieneValor(User.Identity.Name, "IDBodega"), Integer)
            Ubicacion.IDUbicacion = CType(txtIDUbicacionCambia.Text.Trim, Long)
            Ubicacion.SeleccionaProceso()
            If Not Ubicacion.Err Then
                ' Only IDUsoUbicacion 1 or 2 passes, matching the message below. A location with
                ' 3, for example, goes straight to the error form and nothing is changed.
                If Ubicacion.IDUsoUbicacion = 1 Or Ubicacion.IDUsoUbicacion = 2 Then
                    ' The task is identified by the stored IDTarea, and its detail is loaded to
                    ' learn the current origin location and warehouse.
                    DetalleTareaSurtidoCambia.IDTarea = VariablesRF_Class.ObtieneValor(User.Identity.Name, "IDTarea")
                    DetalleTareaSurtidoCambia.SeleccionaProceso()
                    If Not DetalleTareaSurtidoCambia.Err Then


                        'Actualizamos el actual bloqueo de la ubicacion
                        Dim BloqueoAnterior As Object = Ubicacion.IDBloqueo
                        Ubicacion.IDBloqueo = 2
                        Ubicacion.Modifica()
                        If Ubicacion.Err Then
                            lblErrorMsg.Text = Ubicacion.ErrorStr
                            ActiveForm = frmError
                        Else

                            ' The same Ubicacion object is reused for the old origin, read from
                            ' the detail before its origin is overwritten. Example: origin 500,
                            ' typed 750 gives 750 lock 2, then 500 is reloaded and given lock 1.
                            Ubicacion.IDUbicacion = DetalleTareaSurtidoCambia.IDUbicacionOrigen
                            Ubicacion.IDBodega = CType(DetalleTareaSurtidoCambia.IDBodega, Int32)

                            'Actualizamos el detalle
                            DetalleTareaSurtidoCambia.IDUbicacionOrigen = CType(txtIDUbicacionCambia.Text, Long)
                            DetalleTareaSurtidoCambia.Modifica()
                            If Not DetalleTareaSurtidoCambia.Err Then
                                ' Reloading fetches the old origin's record, so Modifica writes it
                                ' back with only the lock changed.
                                Ubicacion.SeleccionaProceso()
                                If Not Ubicacion.Err Then
                                    'Actualizamos el bloqueo de la ubicacion
                                    Ubicacion.IDBloqueo = 1
                                    Ubicacion.Modifica()
                                End If

                                ' Err here reflects either the reload or the lock update of the
                                ' old origin.
                                If Ubicacion.Err Then
                                    lblErrorMsg.Text = Ubicacion.ErrorStr
                                    ActiveForm = frmError
                                Else
                                    ' The typed location becomes the stored IDUbicacion, and
                                    ' FormaActual is set so a later first load resumes at product
                                    ' selection.
                                    VariablesRF_Class.Escribe(User.Identity.Name, "IDUbicacion", txtIDUbicacionCambia.Text)
                                    VariablesRF_Class.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                                    _ActivafrmSeleccionProducto()
                                End If
                            Else
                                lblErrorMsg.Text = DetalleTareaSurtidoCambia.ErrorStr
                                ActiveForm = frmError
                                ' Restore the entered location's previous lock.
                                Ubicacion.IDBodega = CType(VariablesRF_Class.ObtieneValor(User.Identity.Name, "IDBodega"), Integer)
                                Ubicacion.IDUbicacion = CType(txtIDUbicacionCambia.Text.Trim, Long)
                                Ubicacion.SeleccionaProceso()
                                Ubicacion.IDBloqueo = BloqueoAnterior
                                Ubicacion.Modifica()
                            End If
                        End If
                    Else
                        lblErrorMsg.Text = DetalleTareaSurtidoCambia.ErrorStr
                        ActiveForm = frmError
                    End If
                Else
                    lblErrorMsg.Text = "El UsoUbicacion de la ubicacion debe ser de Almacen general o Surtido fijo"
                    ActiveForm = frmError
                End If
            Else
                lblErrorMsg.Text = Ubicacion.ErrorStr
                ActiveForm = frmError
            End If
        Else
            lblErrorMsg.Text = "La ubicacion debe ser numerica."
            ActiveForm = frmError
        End If

        ' Runs on every path, so the text box is empty whether the change succeeded or failed.
        txtIDUbicacionCambia.Text = Nothing
        Ubicacion = Nothing
        DetalleTareaSurtidoCambia = Nothing
        VariablesRF_Class = Nothing
    End Sub

    Private Sub Page_Load(ByVal Source As Object, ByVal E As EventArgs) Handles Me.Load
        Dim lblErrorMsg As MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), MobileControls.Label)
        Dim lblMsgAcceso As MobileControls.Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), MobileControls.Label)
        Dim VariablesRF_Class As New VariablesRF_Class

        'Valida Timeout de session 
        If Me.Session("Rol") = Nothing Then
            MyBase.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If


        ' The four commands are created on every request, postbacks included.
        cmdSelDestinos = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelDestinosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelEstacionVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelVistaDocumento = New ObjectListCommand("Seleccionar", "Seleccionar")

        Dim cmdAceptaSurtido As MobileControls.Command = CType(PanelSeleccionProducto.Content.FindControl("cmdAceptaSurtido"), MobileControls.Command)

        ' The rest runs only on the first request. Later actions arrive as postback events such as
        ' the click handler above.
        If Not Page.IsPostBack Then
            If _ValidaPermisos() Then
                'Buscamos que tipo de pantalla activar
                VariablesRF_Class.SeleccionaProceso(User.Identity.Name, "URL")
                'remendando, Si carga el pocket neutralizar esto que sigue 
                If Not VariablesRF_Class.Err And VariablesRF_Class.Valor <> Nothing Then
                    If VariablesRF_Class.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx" Then
                        MyBase.RedirectToMobilePage(VariablesRF_Class.Valor)
                    End If
                End If

                ' This page is then recorded as the user's URL so a later first load comes back
                ' here, together with the submenu taken from the query string.
                VariablesRF_Class.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_Surtido.aspx")
                VariablesRF_Class.Escribe(User.Identity.Name, "FormaSubMenu", Page.Request.QueryString.Get("FormaSubMenu"))
                VariablesRF_Class.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' A readable FormaActual resumes the saved form. Otherwise a new picking run
                ' starts after the user's warehouse is checked.
                If Not VariablesRF_Class.Err Then
                    _ActivaForma(VariablesRF_Class.Valor())
                Else
                    ' If the check fails, FormaActual is set to Menu and the error form is shown.
                    If Not usuarioBodegaRF(User.Identity.Name, Session("Rol"), lblErrorMsg.Text) Then
                        VariablesRF_Class.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        ActiveForm = frmError
                    Else
                        VariablesRF_Class.Escribe(User.Identity.Name, "YaSurtio", "NO")
                        ' A tipoEmb of Emb leads to dock selection and Doc leads to the document
                        ' request. Any other value, including none, leads to equipment selection
                        ' with SurtidoXEmbarque NO. Each branch stores TipoProceso,
                        ' SurtidoXEmbarque and FormaActual before activating its form.
                        If Page.Request.QueryString.Get("tipoEmb") = "Emb" Then
                            VariablesRF_Class.Escribe(User.Identity.Name, "TipoProceso", "Emb")
                            VariablesRF_Class.Escribe(User.Identity.Name, "SurtidoXEmbarque", "SI")
                            _DatosSurtir.SurtidoXEmbarque = "SI"
                            VariablesRF_Class.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                            'Activar la forma de la seleccion del Anden
                            _ActivafrmSeleccionAnden()
                        ElseIf Page.Request.QueryString.Get("tipoEmb") = "Doc" Then
                            VariablesRF_Class.Escribe(User.Identity.Name, "TipoProceso", "Doc")
                            VariablesRF_Class.Escribe(User.Identity.Name, "SurtidoXEmbarque", "SI")
                            _DatosSurtir.SurtidoXEmbarque = "SI"
                            VariablesRF_Class.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaDocumento")
                            'Activar la forma de la solicitud del Documento
                            _ActivafrmSolicitaDocumento()
                        Else
                            VariablesRF_Class.Escribe(User.Identity.Name, "TipoProceso", "EmbGral")
                            VariablesRF_Class.Escribe(User.Identity.Name, "SurtidoXEmbarque", "NO")
                            _DatosSurtir.SurtidoXEmbarque = "NO"
                            VariablesRF_Class.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionEquipo")
                            'Activar la forma de la seleccion del Equipo
                            _ActivafrmSeleccionEquipo()
                        End If
                    End If
                End If
            Else
                ' Users without permission see only the no-access form.
                ActiveForm = frmNoAcceso
            End If

        End If
        VariablesRF_Class = Nothing
        ' Styling is applied to whichever form ends up active, on first loads and postbacks alike.
        AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Expired view state is treated like a lost session and sends the user to the same timeout
    ''' page.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        MyBase.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
