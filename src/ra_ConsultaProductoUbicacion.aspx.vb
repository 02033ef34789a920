' Runs a mobile lookup of a product's warehouse locations as a sequence of forms. Page_Load checks
' module permission and the per-user URL and FormaActual values kept through VariablesRF_Class. It
' then either resumes the stored form or, on a first entry, resolves the user's single warehouse
' and starts at product entry. Button handlers write FormaActual before each switch, and
' _ValidaForma compares that value with the form a button belongs to, so out-of-sequence posts
' land on frmError. The error form's accept button resumes whatever FormaActual names, and leaving
' for the menu deletes all of the user's stored variables.
Option Explicit On 

Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Drawing

Imports System.Web.UI
Imports System.Web.UI.MobileControls

Public Class ra_ConsultaProductoUbicacion
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


#Region "Controles de Pantalla"
    Protected WithEvents frmConsultaConjunto As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConsultaProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents PanelSeleccionUbicacion As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionUbicacion As System.Web.UI.MobileControls.Form
#End Region

    ''' <summary>
    ''' Walks Request.Params in order and concatenates every key that starts with "_ctl" (InStr
    ''' returns 1 only for a match at the start). The walk stops at the end of the collection or
    ''' right after the key "ASP.NET_SessionId" has been read. When no key matches, the result is
    ''' Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String

        Dim o As Double = 0
        Dim s1 As String = Nothing
        Dim s2 As String = Nothing

        Do
            s1 = Page.Request.Params.Keys(CInt(o))
            If InStr(s1, "_ctl") = 1 Then s2 = s2 & s1
            o += 1
        Loop While o < Page.Request.Params.Count And s1 <> "ASP.NET_SessionId"

        Return s2
    End Function
    ''' <summary>
    ''' Reads the signed-in warehouse from the stored IDBodega, queries Conjunto_Class for the
    ''' location typed in txtUbicacionID, and binds the rows to olConjuntos. It returns True only
    ''' when at least one row was bound. Every other path leaves a message in lblErrorMsg.
    ''' </summary>
    Private Function _ConsultaPallet() As Boolean

        Dim tbUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim oblConjuntos As ObjectList = PanelConsultaProducto.Content.FindControl("olConjuntos")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim dsDatos As System.Data.DataSet
        Dim newVar As New VariablesRF_Class
        Dim newSurtido As New Conjunto_Class
        Dim idBodega As Long
        Dim band As Boolean = False

        newVar.SeleccionaProceso(User.Identity.Name, "IDBodega")

        If Not newVar.Err And newVar.Valor <> Nothing Then
            idBodega = newVar.Valor

            newSurtido.IDBodega = CInt(idBodega)
            newSurtido.IDCompania = CLng(Session("Cia"))
            ' Only trimmed here; the numeric check lives in _ValidaUbicacion.
            newSurtido.IDUbicacion = tbUbicacionID.Text.Trim

            Try
                ' The Try covers only the query and binding, so exceptions thrown there end up as
                ' the error text instead of escaping the page.
                dsDatos = newSurtido.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaBuscaLocalidadConjunto)
                If Not newSurtido.Err Then
                    If dsDatos.Tables(0).Rows.Count > 0 Then
                        oblConjuntos.DataSource = dsDatos
                        oblConjuntos.DataBind()
                        band = True
                    Else
                        lblErrorMsg.Text = "La ubicación no contiene inventario en la bodega"
                    End If
                Else
                    lblErrorMsg.Text = newSurtido.ErrorStr
                End If
            Catch ex As Exception
                lblErrorMsg.Text = ex.Message
            End Try
        Else
            lblErrorMsg.Text = "Falta valor de bodega en la cual esta firmado"
        End If

        newSurtido = Nothing
        newVar = Nothing
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If
        Return band
    End Function
    ''' <summary>
    ''' Accepts the location only when its trimmed text is non-empty and IsNumeric, and then stores
    ''' it per user as IDUbicacion. For example, "  42 " is stored as "42", "   " gives "Falta la
    ''' ubicación", and "A1" gives the numeric message.
    ''' </summary>
    Private Function _ValidaUbicacion() As Boolean

        Dim tbUbicacionID As TextBox = PanelSeleccionUbicacion.Content.FindControl("txtUbicacionID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim newVariables As New VariablesRF_Class
        Dim band As Boolean = False

        ' In VB a string compared with Nothing is compared with "", so this test also rejects
        ' all-blank input.
        If Trim(tbUbicacionID.Text) <> Nothing Then
            If IsNumeric(Trim(tbUbicacionID.Text)) Then
                band = True
                newVariables.Escribe(User.Identity.Name, "IDUbicacion", Trim(tbUbicacionID.Text))
            Else
                lblErrorMsg.Text = "La ubicación debe ser un valor numérico"
            End If
        Else
            lblErrorMsg.Text = "Falta la ubicación"
        End If

        newVariables = Nothing
        Return band
    End Function
    ''' <summary>
    ''' Passes only when two stored values agree: URL must be this page's own path and FormaActual
    ''' must equal _pantalla. Otherwise it sets the out-of-sequence message and returns False, and
    ''' callers then show frmError.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean

        Dim newVariables As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim band As Boolean

        If newVariables.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx" Then
            newVariables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla <> newVariables.Valor Then
                lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                band = False
            Else
                band = True
            End If
        Else
            lblErrorMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            band = False
        End If
        newVariables = Nothing
        Return band
    End Function
    ''' <summary>
    ''' Returns the user to the form recorded in FormaActual. A name that _ActivaForma does not list
    ''' leaves ActiveForm unchanged.
    ''' </summary>
    Private Sub _ErrorResume()

        Dim newVariables As New VariablesRF_Class

        newVariables.SeleccionaProceso(User.Identity.Name, "FormaActual")
        _ActivaForma(newVariables.Valor)

        newVariables = Nothing
    End Sub
    ''' <summary>
    ''' Reads FormaSubMenu before Elimina deletes every variable of this user, because the read
    ''' would find nothing afterwards. It then redirects to the index, using "Consulta" as the
    ''' submenu when no value was stored.
    ''' </summary>
    Private Sub _MenuPrincipal()

        Dim newVariables As New VariablesRF_Class
        Dim sPagina As String

        newVariables.IDUsuario = User.Identity.Name

        sPagina = newVariables.ObtieneValor(User.Identity.Name, "FormaSubMenu")

        newVariables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        If sPagina = Nothing Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx" & "?SubMenu=Consulta")
            Exit Sub
        End If

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx" & "?SubMenu=" & sPagina)
    End Sub
    ''' <summary>
    ''' Loads both location lists for the stored IDBodega and IDProducto and shows
    ''' frmConsultaUbicacion. FormaActual is written first, so a query error sends the user to
    ''' frmError, and accepting there reruns this same lookup. When the lists stay empty,
    ''' FormaActual is rewritten to frmSeleccionProducto, so accepting the error returns to product
    ''' entry instead.
    ''' </summary>
    Private Sub _ActivafrmConsultaUbicacion()

        Dim oblUbicaciones As ObjectList = PanelConsultaUbicacion.Content.FindControl("olUbicaciones")
        Dim oblUbicacionesPS As ObjectList = PanelConsultaUbicacion.Content.FindControl("olUbicacionesPS")

        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim newVariables As New VariablesRF_Class
        Dim newUbicacion As New Ubicacion_Class
        Dim dsDatos As System.Data.DataSet
        Dim dsDatosPS As System.Data.DataSet

        newUbicacion.IDBodega = CType(newVariables.ObtieneValor(User.Identity.Name, "IDBodega"), Integer)
        newUbicacion.IDCompania = CLng(Session("Cia"))
        newUbicacion.IDProducto = newVariables.ObtieneValor(User.Identity.Name, "IDProducto")
        newUbicacion.IDUsuario = User.Identity.Name

        dsDatos = newUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.UbicacionPorProducto)
        newVariables.Escribe(User.Identity.Name, "FormaActual", "frmConsultaUbicacion")

        If Not newUbicacion.Err Then

            If dsDatos.Tables(0).Rows.Count > 0 Then

                ' The second query is only run once the first has rows. Its list is bound only
                ' when it has rows too, so an empty olUbicacionesPS simply shows nothing.
                dsDatosPS = newUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.UbicacionPorProductoEnPasilloSurtido)

                oblUbicaciones.DataSource = dsDatos
                oblUbicaciones.DataBind()

                If dsDatosPS.Tables(0).Rows.Count > 0 Then
                    oblUbicacionesPS.DataSource = dsDatosPS
                    oblUbicacionesPS.DataBind()
                End If
                ActiveForm = frmConsultaUbicacion
            Else
                ' Both queries are issued again with unchanged inputs, and the outcome is then
                ' judged as in the branch above.
                dsDatos = newUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.UbicacionPorProducto)
                dsDatosPS = newUbicacion.Selecciona(Ubicacion_Class.OpcionConsulta.UbicacionPorProductoEnPasilloSurtido)
                If Not newUbicacion.Err Then
                    If dsDatos.Tables(0).Rows.Count > 0 Then
                        oblUbicaciones.DataSource = dsDatos
                        oblUbicaciones.DataBind()

                        If dsDatosPS.Tables(0).Rows.Count > 0 Then
                            oblUbicacionesPS.DataSource = dsDatosPS
                            oblUbicacionesPS.DataBind()
                        End If
                        ActiveForm = frmConsultaUbicacion
                    Else
                        newVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        lblErrorMsg.Text = "No se han encontrados ubicaciones en el pasillo " & newUbicacion.IDPasillo
                        _ActivaForma("frmError")
                    End If
                Else
                    lblErrorMsg.Text = newUbicacion.ErrorStr
                    _ActivaForma("frmError")
                End If
            End If

        Else
            lblErrorMsg.Text = newUbicacion.ErrorStr
            _ActivaForma("frmError")
        End If
        newUbicacion = Nothing
        newVariables = Nothing
    End Sub
    ''' <summary>
    ''' Dispatches by form name. Some names only set ActiveForm, while frmConsultaUbicacion first
    ''' loads data and frmMenu leaves the page by redirect. Unlisted names do nothing.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionProducto" : ActiveForm = frmSeleccionProducto
            Case "frmSeleccionUbicacion" : ActiveForm = frmSeleccionUbicacion
            Case "frmConsultaUbicacion" : _ActivafrmConsultaUbicacion()
            Case "frmMenu" : _MenuPrincipal()
            Case "frmError" : ActiveForm = frmError
            Case "frmNoAcceso" : ActiveForm = frmNoAcceso
        End Select

    End Sub
    ''' <summary>
    ''' Succeeds only when the user has exactly one warehouse row; any other row count, zero
    ''' included, fails with the configuration message. On success it stores IDBodega and keeps the
    ''' session Rol and the stored IDRol in step. If the session lacks Rol, it is restored from
    ''' IDRol; otherwise the session value overwrites IDRol.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        'Esta función es para que un usuario que este en la bodega sea firmado si esta marcado que 
        'solo puede firmarse en una bodega si es que tiene más de una bodega asignada

        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim newVariables As New VariablesRF_Class
        Dim newUsuarioBodega As New UsuarioBodegaCompania_Class
        Dim dsDatos As DataSet
        Dim pIDUsuario As String = User.Identity.Name
        Dim pSuccess As Boolean = True

        ' Clearing first means the label afterwards holds only this call's error, if any.
        lblErrorMsg.Text = Nothing

        newUsuarioBodega.IDUsuario = pIDUsuario

        dsDatos = newUsuarioBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not newUsuarioBodega.Err Then

            If dsDatos.Tables(0).Rows.Count = 1 Then

                Dim lngIDBodega As Long = dsDatos.Tables(0).Rows(0).Item("IDBodega")

                newVariables.Escribe(User.Identity.Name, "IDBodega", lngIDBodega.ToString)

                ' A missing session entry is Nothing, so this branch handles a session that has
                ' not yet got a role.
                If Session("Rol") = Nothing Then
                    newVariables.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not newVariables.Err Then
                        Session("Rol") = CType(newVariables.Valor, Long)
                    Else
                        pSuccess = False
                    End If
                Else
                    newVariables.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If pSuccess = False Then
                    lblErrorMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."

                End If

            Else
                pSuccess = False
                lblErrorMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."

            End If

        Else
            pSuccess = False
            lblErrorMsg.Text = newUsuarioBodega.ErrorStr()

        End If

        newUsuarioBodega = Nothing
        newVariables = Nothing

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing

        End If

        Return pSuccess

    End Function
    ''' <summary>
    ''' Asks Seguridad_Class.Valida about the user, the session Rol and fixed module arguments, and
    ''' records the answer as PermisoModulo "SI" or "NO". The extra text about an unfinished process
    ''' is added only when InicioProceso is False. Page_Load passes True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean

        Dim lblMsgError As Label = PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        Dim newSeguridad As New Seguridad_Class
        Dim newVariables As New VariablesRF_Class
        Dim band As Boolean = False

        ' CInt of a missing session value is 0. On a first visit this check therefore runs with
        ' role 0, because _UsuarioBodega only fills Rol later in Page_Load.
        If Not newSeguridad.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 31, 1) Then
            lblMsgError.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgError.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgError.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsgError.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            newVariables.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            newVariables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            band = True
        End If
        newVariables = Nothing
        Return band
    End Function

#Region "Botones de Formas"
    ''' <summary>
    ''' Public entry point that lets outside code pick the starting form through the same dispatch.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        'Funcion para activar la forma desde el Session_Start
        _ActivaForma(NombreForma)
    End Sub
    ''' <summary>
    ''' Always returns to the "Consulta" submenu and, unlike _MenuPrincipal, keeps the user's stored
    ''' variables.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx" & "?SubMenu=" & "Consulta")
    End Sub
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
        _ErrorResume()
    End Sub
    ''' <summary>
    ''' Records frmSeleccionUbicacion as the current form before showing it, so later sequence
    ''' checks expect that form. No sequence check is made here.
    ''' </summary>
    Public Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim newVariables As New VariablesRF_Class

        newVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionUbicacion")
        _ActivaForma("frmSeleccionUbicacion")
    End Sub
    ''' <summary>
    ''' Valid only while FormaActual is frmConsultaUbicacion, that is after results were shown. It
    ''' then moves back to product entry for a new lookup.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim newVariables As New VariablesRF_Class
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")

        If _ValidaForma("frmConsultaUbicacion") Then
            newVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        newVariables = Nothing
    End Sub
    ''' <summary>
    ''' Cancelling from location entry goes to the menu path, which clears the user's variables and
    ''' redirects.
    ''' </summary>
    Public Sub cmdCancelaUbicacion_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _ValidaForma("frmSeleccionUbicacion") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Checks for empty input before the sequence check, so an empty ID shows its own message even
    ''' out of sequence. ValidaProducto receives the raw text, and the value left in v_strProducto
    ''' then becomes the product ID that is stored. When ValidaProducto returns False, no form is
    ''' switched here.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim tbProductoID As TextBox = PanelSeleccionProducto.Content.FindControl("txtProductoID")
        Dim lblErrorMsg As Label = PanelError.Content.FindControl("lblErrorMsg")
        Dim newVariables As New VariablesRF_Class
        Dim newProducto As New Producto_Class

        If tbProductoID.Text = Nothing Then
            lblErrorMsg.Text = "Ingrese el ID del Producto"
            _ActivaForma("frmError")
        ElseIf _ValidaForma("frmSeleccionProducto") Then
            newProducto.IDCompania = Session("Cia")
            ' Quotes are stripped only from this copy; the ValidaProducto call below still gets
            ' tbProductoID.Text unchanged.
            newProducto.IDProducto = tbProductoID.Text.Replace("'", "")

            Dim v_strProducto As String

            If newProducto.ValidaProducto(newProducto.IDCompania, tbProductoID.Text, v_strProducto, False) Then

                newProducto.IDProducto = v_strProducto

                If Not newProducto.Err Then
                    newVariables.Escribe(User.Identity.Name, "IDProducto", newProducto.IDProducto)
                    ' FormaActual is written before the switch because _ActivafrmConsultaUbicacion
                    ' may rewrite it when nothing is found.
                    newVariables.Escribe(User.Identity.Name, "FormaActual", "frmConsultaUbicacion")
                    _ActivaForma("frmConsultaUbicacion")
                Else
                    lblErrorMsg.Text = newProducto.ErrorStr
                    _ActivaForma("frmError")
                End If
            End If
        Else
            _ActivaForma("frmError")
        End If
        ' Runs on every path, so the box is empty whenever product entry is shown again.
        tbProductoID.Text = Nothing
        newVariables = Nothing
    End Sub
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _ValidaForma("frmSeleccionProducto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Setup happens only on the first request; postbacks are driven by the button handlers. If the
    ''' stored URL names another page, the user is sent there. URL and the query string's
    ''' FormaSubMenu are then recorded for this page. A readable FormaActual resumes that form;
    ''' otherwise the user's warehouse is resolved to start the process.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim newVariables As New VariablesRF_Class

        If Not IsPostBack Then
            'Primera vez que se cargo la pagina
            If _ValidaPermisos(True) Then
                newVariables.SeleccionaProceso(User.Identity.Name, "URL")
                ' An error or empty value means no page is stored yet, so no redirect happens.
                If Not newVariables.Err And newVariables.Valor <> Nothing Then
                    If newVariables.Valor <> "/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx" Then
                        RedirectToMobilePage(newVariables.Valor)
                    End If
                End If

                newVariables.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/Consultas/ra_ConsultaProductoUbicacion.aspx")
                newVariables.Escribe(User.Identity.Name, "FormaSubMenu", Me.Page.Request.QueryString.Get("FormaSubMenu"))

                newVariables.SeleccionaProceso(User.Identity.Name, "FormaActual")

                If Not newVariables.Err Then
                    _ActivaForma(newVariables.Valor)
                Else
                    If _UsuarioBodega() = False Then
                        ' FormaActual becomes frmMenu, so accepting the error runs _MenuPrincipal
                        ' and leaves the module.
                        newVariables.Escribe(User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else

                        newVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmSeleccionProducto")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        newVariables = Nothing
        ' Applies the shared RF styling to whichever form is active at this point.
        GeneralRF_Module.AsignaEstiloRF(ActiveForm)
    End Sub

    ''' <summary>
    ''' Expired view state sends the user to the timeout page instead of running the base behavior.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
