' Looks up a product's inventory in the warehouse assigned to the signed-in user and shows the
' total, assigned and available quantities on a mobile form. On the first request Page_Load checks
' permissions and redirects if the stored process URL points to another page. It then records this
' page as the current URL and either resumes the stored current form or, on a new run, validates
' the user's single warehouse and shows the product selection form. Per-user process values such
' as URL, FormaActual, IDBodega, IDRol, IDProducto and PermisoModulo are written and read through
' VariablesRF_Class, keyed by the user name. The shared lblErrorMsg label carries failures between
' steps: a step sets it, and callers test whether it is empty to decide whether to show frmError.
Imports System.Web.UI
Imports System.Web.UI.MobileControls
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' The class keeps no state of its own between requests beyond its designer controls; everything
''' that must survive lives in the VariablesRF store or in Session("Cia") and Session("Rol").
''' </summary>
Public Class ra_ConsultaProducto
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' PanelError contains lblErrorMsg, the single error label that every step writes to and that
    ''' button handlers read to choose between the next form and frmError.
    ''' </summary>
    Protected WithEvents PanelError As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmError As System.Web.UI.MobileControls.Form
    Protected WithEvents PanelConsultaInventarioBodega As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmConsultaInventarioBodega As System.Web.UI.MobileControls.Form
    Protected WithEvents StyleSheet1 As System.Web.UI.MobileControls.StyleSheet
    Protected WithEvents PanelNoAcceso As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmNoAcceso As System.Web.UI.MobileControls.Form
    Protected WithEvents Devicespecific1 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific2 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific3 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents Devicespecific4 As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents PanelSeleccionProducto As System.Web.UI.MobileControls.Panel
    Protected WithEvents frmSeleccionProducto As System.Web.UI.MobileControls.Form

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

#Region " General"
    ''' <summary>
    ''' Walks the request parameter keys in order and joins, with no separator, every key that
    ''' begins with "_ctl", stopping once the key "ASP.NET_SessionId" has been read or the keys run
    ''' out. For example, keys "_ctl0", "x", "_ctl1", "ASP.NET_SessionId", "_ctl2" give
    ''' "_ctl0_ctl1".
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        'Descripción: Se obtiene la cadena de flujo
        'recorre todos los parámetros hasta encontrar el
        'Id. de la sesión --> ASP.NET_SessionId
        'cadena de flujo es una sola variable con todos
        'los valores concatenados. Ej. (f405)(f406)
        Dim i As Double = 0
        ' cadenaFlujo starts as Nothing, so when no key matches, the function returns Nothing
        ' rather than an empty string.
        Dim s, cadenaFlujo As String

        Do
            s = Me.Page.Request.Params.Keys(i)
            ' InStr is 1-based, so a result of 1 means the key starts with "_ctl"; a key that only
            ' contains it further along is skipped.
            If InStr(s, "_ctl") = 1 Then
                cadenaFlujo &= s
            End If
            ' The loop condition runs after the increment and tests the key just read, so the
            ' session id key is itself examined before the loop stops.
            i += 1
        Loop While i < Me.Page.Request.Params.Count And s <> "ASP.NET_SessionId"

        Return cadenaFlujo
    End Function

    ''' <summary>
    ''' Reads the warehouse ID from the user's stored values and queries InventarioBodega for this
    ''' product, warehouse and company. It adds up Inventario and Asignado over every returned row
    ''' and writes total, assigned and total minus assigned into the result labels. For example,
    ''' rows (10, 3) and (5, 2) show 15, 5 and 10. It returns True only after at least one row was
    ''' summed; every failure path writes a message to lblErrorMsg instead.
    ''' </summary>
    Private Function _ConsultaInventarioBodega(ByVal _IDProducto As String) As Boolean
        Dim IDBodega As Long
        Dim txtProductoID As TextBox
        Dim lblProductoID As Label
        Dim lblProductoDesc As Label
        Dim lblInventarioTotal As Label
        Dim lblInventarioAsignado As Label
        Dim lblInventarioDisponible As Label
        Dim lblError As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim InventarioBodega As New InventarioBodega_Class
        Dim ds As DataSet
        Dim dsrI As DataRow
        Dim TotalInventario As Double = 0
        Dim TotalAsignado As Double = 0
        Dim TotalDisponible As Double = 0
        Dim Ok = False


        'para obtener el control a traves del panel que lo contiene
        txtProductoID = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")
        '
        lblProductoID = Me.PanelConsultaInventarioBodega.Content.FindControl("lblProductoID")
        lblProductoDesc = Me.PanelConsultaInventarioBodega.Content.FindControl("lblProductoDesc")
        lblInventarioTotal = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioTotal")
        lblInventarioAsignado = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioAsignado")
        lblInventarioDisponible = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioDisponible")

        lblError = Me.PanelError.Content.FindControl("lblErrorMsg")

        'Obteniendo la bodega
        VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' IDBodega is written by _UsuarioBodega during a new run's Page_Load; if it is missing or
        ' the lookup reports an error, no query is made. VB's And evaluates both sides here.
        If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
            IDBodega = VariablesRF.Valor
            InventarioBodega.IDBodega = IDBodega
            InventarioBodega.IDCompania = CLng(Me.Session("Cia"))

            'Inventario del Producto
            InventarioBodega.IDProducto = _IDProducto
            ' Any exception from the query or from converting row values is turned into the error
            ' label's text, so the caller sees a non-empty label rather than an unhandled error.
            Try

                'Inventario Total
                ds = InventarioBodega.SeleccionaBuscaGeneral
                If Not InventarioBodega.Err Then

                    If ds.Tables(0).Rows.Count > 0 Then
                        ' Every row rewrites the ID and description labels, so the description
                        ' shown comes from the last row, while the quantities accumulate across
                        ' all rows.
                        For Each dsrI In ds.Tables(0).Rows

                            'Mostrando la información en el formulario
                            lblProductoID.Text = _IDProducto
                            lblProductoDesc.Text = dsrI.Item("NombreP")
                            'llenando los valores del inventario total del producto
                            TotalInventario += dsrI.Item("Inventario")
                            TotalAsignado += dsrI.Item("Asignado")
                        Next
                        ' Available is derived only after the loop, from the summed totals, so it
                        ' always equals the displayed total minus the displayed assigned value.
                        TotalDisponible = TotalInventario - TotalAsignado
                        'Asignando los valores
                        lblInventarioTotal.Text = TotalInventario
                        lblInventarioAsignado.Text = TotalAsignado
                        lblInventarioDisponible.Text = TotalDisponible
                        Ok = True
                    Else
                        ' An empty result is reported as an error, so the caller stays off the
                        ' result form even though the query itself succeeded.
                        lblError.Text = "El código del producto es incorrecto o el producto no contiene inventario en la bodega."
                    End If
                Else
                    lblError.Text = InventarioBodega.ErrorStr
                End If


            Catch ex As Exception
                lblError.Text = ex.Message
            End Try
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If


        InventarioBodega = Nothing
        VariablesRF = Nothing

        ' ds is only assigned when the warehouse value was found, so it is disposed only in that
        ' case.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        Return Ok

    End Function

    ''' <summary>
    ''' Validates the typed product code, runs the inventory query, and advances the process to the
    ''' result form only when the error label is still empty afterwards. The return value of
    ''' _ConsultaInventarioBodega is not used; the label decides.
    ''' </summary>
    Private Sub _ConsultaProducto()
        Dim txtProductoID As TextBox
        Dim lblError As Label
        Dim Producto As New Producto_Class
        Dim IDProducto As String
        Dim VariablesRF As New VariablesRF_Class
        txtProductoID = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")

        lblError = Me.PanelError.Content.FindControl("lblErrorMsg")

        Producto.IDCompania = Me.Session("Cia")
        Producto.IDProducto = txtProductoID.Text.Trim()


        ' ValidaProducto receives the untrimmed textbox text, while Producto.IDProducto above got
        ' the trimmed text. IDProducto is not assigned anywhere else in this method, and its value
        ' after this call is what the inventory query uses.
        If Producto.ValidaProducto(Me.Session("Cia"), txtProductoID.Text, IDProducto, False) Then
            If Not Producto.Err Then
                _ConsultaInventarioBodega(IDProducto)
                ' FormaActual is written before the result form is activated, so a later request,
                ' _ValidaForma or _ErrorResume treats frmConsultaInventarioBodega as the current
                ' step.
                If lblError.Text = Nothing Then
                    VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmConsultaInventarioBodega")
                    _ActivaForma("frmConsultaInventarioBodega")
                End If
            Else
                lblError.Text = Producto.ErrorStr
            End If
        Else
            lblError.Text = "El producto es incorrecto o no contiene inventario en la bodega"
        End If
        Producto = Nothing
        VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Checks only that the code is not blank, then stores the trimmed code under "IDProducto";
    ''' whether the product exists is left to _ConsultaProducto.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim txtProductoID As TextBox
        Dim lblError As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim Ok As Boolean = False

        txtProductoID = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")
        lblError = Me.PanelError.Content.FindControl("lblErrorMsg")


        ' Comparing a string with Nothing in VB treats Nothing as an empty string, so an input
        ' that is empty or only spaces fails this test.
        If Trim(txtProductoID.Text) <> Nothing Then
            Ok = True

            VariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", Trim(txtProductoID.Text))

        Else
            lblError.Text = "Falta el producto"
        End If
        VariablesRF = Nothing

        Return Ok
    End Function

#End Region

#Region " Validaciones de Captura"

    ''' <summary>
    ''' Guards against forms reached through browser navigation. It passes only when the stored URL
    ''' is this page and the stored FormaActual equals the form whose button was pressed. For
    ''' example, pressing back from the result form and then Aceptar on the selection form finds
    ''' FormaActual "frmConsultaInventarioBodega", which is not "frmSeleccionProducto", so it
    ''' returns False with the sequence message.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim PantallaAnterior As String
        Dim VariablesRF As New VariablesRF_Class
        Dim lblError As Label
        Dim Ok As Boolean

        lblError = PanelError.Content.FindControl("lblErrorMsg")

        'Validación que la pantalla en la que estamos coincida
        'Con la secuencia del proceso

        PantallaAnterior = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If PantallaAnterior = "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla <> VariablesRF.Valor Then
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                                "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
                Ok = False
            Else
                Ok = True
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. " & _
                                "Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Ok = False
        End If
        VariablesRF = Nothing


        Return Ok
    End Function

    ''' <summary>
    ''' Sends the user back to the step recorded in the store: the stored form if the stored URL is
    ''' this page, or otherwise a redirect to the stored URL. After a rejected product code
    ''' FormaActual is still "frmSeleccionProducto", so the cleared selection form reappears; after
    ''' a failed warehouse check it is "frmMenu", which leaves the page.
    ''' </summary>
    Private Sub _ErrorResume()
        Dim PantallaAnterior As String
        Dim VariablesRF As New VariablesRF_Class
        'Busca la pantalla actual, y la que corresponde según la secuencia del proceso


        PantallaAnterior = VariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If PantallaAnterior = "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx" Then
            VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(VariablesRF.Valor)
        Else
            Me.RedirectToMobilePage(PantallaAnterior)
        End If
        VariablesRF = Nothing
    End Sub

#End Region

#Region " Eventos de Forma "

    ''' <summary>
    ''' Deletes every stored process value for this user before redirecting to the query submenu, so
    ''' a later visit to this page does not resume this run.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim VariablesRF As New VariablesRF_Class
        VariablesRF.IDUsuario = Me.User.Identity.Name
        VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

    ''' <summary>
    ''' Only clears the error label and switches forms. The result labels are looked up but not
    ''' filled, so they show whatever _ConsultaInventarioBodega set earlier in the same request.
    ''' </summary>
    Private Sub _ActivafrmDatosInventarioBodega()
        Dim lblProductoID As Label
        Dim lblProductoDesc As Label
        Dim lblInventarioTotal As Label
        Dim lblInventarioAsignado As Label
        Dim lblInventarioDisponible As Label
        Dim lblError As Label

        lblProductoID = Me.PanelConsultaInventarioBodega.Content.FindControl("lblProductoID")
        lblProductoDesc = Me.PanelConsultaInventarioBodega.Content.FindControl("lblProductoDesc")
        lblInventarioTotal = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioTotal")
        lblInventarioAsignado = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioAsignado")
        lblInventarioDisponible = Me.PanelConsultaInventarioBodega.Content.FindControl("lblInventarioDisponible")

        lblError = Me.PanelError.Content.FindControl("lblErrorMsg")
        lblError.Text = Nothing

        Me.ActiveForm = frmConsultaInventarioBodega
    End Sub
    ''' <summary>
    ''' Empties the product textbox and the error label, so returning to this form never shows the
    ''' previous code or message.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        Dim lblError As Label
        Dim txtProductoID As TextBox

        txtProductoID = Me.PanelSeleccionProducto.Content.FindControl("txtProductoID")
        lblError = Me.PanelError.Content.FindControl("lblErrorMsg")

        txtProductoID.Text = Nothing
        lblError.Text = Nothing

        Me.ActiveForm = frmSeleccionProducto

    End Sub

    ''' <summary>
    ''' Maps a stored form name to its activation. Any unrecognised name, including an empty or
    ''' missing value, falls back to the selection form, and "frmMenu" leaves the page altogether.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)

        Select Case NombreForma
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmConsultaInventarioBodega"
                _ActivafrmDatosInventarioBodega()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = frmError
            Case "frmNoAcceso"
                Me.ActiveForm = frmNoAcceso
            Case Else
                _ActivafrmSeleccionProducto()
        End Select

    End Sub

#End Region


#Region " Validación de Existencia y Permisos del Usuario "
    ''' <summary>
    ''' Accepts the user only when the warehouse query returns exactly one row, then stores that
    ''' warehouse as IDBodega. It also synchronises the role: if the session has none, it is loaded
    ''' from the stored IDRol; otherwise the session role is written to the store. The error label
    ''' is cleared first, so later checks of the label start empty.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        Dim lblError As Label
        Dim VariablesRF As New VariablesRF_Class
        Dim UsuarioBodegaCompania As New UsuarioBodegaCompania_Class
        Dim IDUsuario As String
        Dim ds As DataSet
        Dim IDBodega As Long
        Dim Ok As Boolean = True

        IDUsuario = Me.User.Identity.Name
        lblError = PanelError.Content.FindControl("lblErrorMsg")
        lblError.Text = Nothing
        UsuarioBodegaCompania.IDUsuario = IDUsuario
        ds = UsuarioBodegaCompania.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If UsuarioBodegaCompania.Err = False Then
            ' Any row count other than one, including zero, takes the else branch and its message.
            If ds.Tables(0).Rows.Count = 1 Then
                IDBodega = ds.Tables(0).Rows(0).Item("IDBodega")
                VariablesRF.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)
                If Me.Session("Rol") = Nothing Then
                    VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                    If Not VariablesRF.Err Then
                        Me.Session("Rol") = CLng(VariablesRF.Valor)
                    Else
                        Ok = False
                    End If
                Else
                    VariablesRF.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)

                End If
                If Not Ok Then
                    lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If


            Else
                Ok = False
                lblError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            Ok = False
            lblError.Text = UsuarioBodegaCompania.ErrorStr
        End If

        UsuarioBodegaCompania = Nothing
        VariablesRF = Nothing

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        Return Ok
    End Function

    ''' <summary>
    ''' Checks the Consultar permission for this product query in the Radio module and records the
    ''' outcome as "PermisoModulo" SI or NO. When InicioProceso is False, a longer message naming
    ''' the role and user is built; Page_Load passes True.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim lblAcceso As Label
        Dim Seguridad As New Seguridad_Class
        Dim VariablesRF As New VariablesRF_Class
        Dim Ok As Boolean = False

        lblAcceso = Me.PanelNoAcceso.Content.FindControl("lblMsgAcceso")
        If Not Seguridad.Valida(Me.User.Identity.Name, Me.Session("Rol"), Seguridad_Class.Modulo.Consultas, Seguridad_Class.Submodulo.ConsultaProducto, Seguridad_Class.Permisos.Consultar, Seguridad_Class.ModuloID.Radio) Then
            lblAcceso.Text = "No se tiene permiso para accesar a este modulo. "
            'Si está retomando el proceso, en lugar de iniciarlo
            If Not InicioProceso Then
                lblAcceso.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblAcceso.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblAcceso.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")

        Else
            VariablesRF.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Ok = True
        End If
        VariablesRF = Nothing

        Return Ok

    End Function

#End Region


    ''' <summary>
    ''' Public entry point that activates a form by its stored name through _ActivaForma.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

#Region " Botones del formulario NoAcceso "

    ''' <summary>
    ''' Redirects to the query submenu without deleting the stored process values, unlike
    ''' _MenuPrincipal.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Consulta")
    End Sub

#End Region

#Region " Botones del formulario Error "

    ''' <summary>
    ''' Leaving the error form is routed through _ErrorResume, so the next screen follows the stored
    ''' process state rather than a fixed form.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

#End Region

#Region " Botones del formulario Menu Principal "

    ''' <summary>
    ''' FormaActual is stored before the selection form is shown, so the store and the visible form
    ''' agree for the _ValidaForma check on the next button press.
    ''' </summary>
    Public Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim VariablesRF As New VariablesRF_Class
        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        _ActivaForma("frmSeleccionProducto")
    End Sub

#End Region

#Region " Botones del fomulario frmSeleccionProducto"

    ''' <summary>
    ''' Runs the sequence check, the blank check and then the lookup. Any step that leaves text in
    ''' lblErrorMsg ends on frmError. For example, a blank code gives "Falta el producto" and
    ''' frmError, and Aceptar there brings back the selection form, because FormaActual was not
    ''' changed.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblErrorMsg As Label
        lblErrorMsg = PanelError.Content.FindControl("lblErrorMsg")
        If _ValidaForma("frmSeleccionProducto") Then

            If _ValidaProducto() Then
                _ConsultaProducto()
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
    ''' A valid cancel goes to frmMenu, which clears the user's stored values and leaves the page.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionProducto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only the first request of the page sets up or resumes the process; postbacks are handled by
    ''' the button events. The style is applied to whichever form is active on every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim VariablesRF As New VariablesRF_Class
        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not VariablesRF.Err And VariablesRF.Valor <> Nothing Then
                    If VariablesRF.Valor <> "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx" Then
                        Me.RedirectToMobilePage(VariablesRF.Valor)
                    End If
                End If
                'se escribe la url en la que se encuentra el proceso


                VariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Consultas/ra_ConsultaProducto.aspx")
                'Busca si se está retomando el proceso, o es una nueva corrida
                VariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                ' If a stored form can be read, the run is resumed at that form and the warehouse
                ' check is skipped; otherwise a new run starts with _UsuarioBodega.
                If Not VariablesRF.Err Then
                    _ActivaForma(VariablesRF.Valor)
                Else
                    If Not _UsuarioBodega() Then
                        ' On a setup failure FormaActual is set to "frmMenu", so the error form's
                        ' Aceptar goes through _ErrorResume to _MenuPrincipal and clears the run.
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        VariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmSeleccionProducto")
                    End If
                End If
            Else
                ' Without permission, neither URL nor FormaActual is written, and the no-access
                ' form is shown.
                _ActivaForma("frmNoAcceso")
            End If
        End If
        VariablesRF = Nothing
        GeneralRF_Module.AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When view state has expired, the user is redirected to the timeout page instead of the
    ''' request being processed with stale form state.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
