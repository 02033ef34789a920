''' <summary>
''' Drives a handheld-terminal workflow in which a user picks a product, by ID or by searching its
''' name, and then either views its codes or enters new EAN13, DUN14 and UPC128 codes for it.
''' Per-user state is kept through VariablesRF_Class, keyed by the login name, under keys such as
''' "URL", "FormaActual", "IDProducto" and the three codes, while Session supplies "Cia" and "Rol".
''' Page_Load restores the stored form only on the first request. Each button handler first checks
''' with _ValidaForma that the posted form matches the stored "FormaActual", then validates, saves
''' and moves on through _ActivaForma. Failures show frmError, whose accept button returns to
''' whatever form "FormaActual" names.
''' </summary>
Public Class ra_CodigoProducto
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs on the page's Init event, before Page_Load, so the designer setup is in place when the
    ''' load logic reads the panels and controls.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

#Region "Private"

    '/* Variables Globales de la Pagina */
    Public cmdSelProductosVista As System.Web.UI.MobileControls.ObjectListCommand


    Private Function cadenaDeFlujo() As String
        Dim i As Double = 0
        Dim tmstr As String = Nothing
        Dim fstr As String = Nothing

        Do
            tmstr = Page.Request.Params.Keys(CInt(i))
            If InStr(tmstr, "_ctl") = 1 Then
                fstr = fstr & tmstr
            End If
            i = i + 1
        Loop Until i >= Page.Request.Params.Count Or tmstr = "ASP.NET_SessionId"

        Return (fstr)

    End Function

    ''' <summary>
    ''' Fills the labels on the consultation panel for the product whose ID _ValidaProducto stored
    ''' under "IDProducto", so that call must come first. It reports problems only by writing to
    ''' lblErrorMsg, and cmdVistaProducto_Click treats an empty label afterwards as success.
    ''' </summary>
    Private Sub _ConsultaProducto()

        Dim lblIDProducto As System.Web.UI.MobileControls.Label = CType(PanelConsultaProducto.Content.FindControl("lblProductoIDCPP"), System.Web.UI.MobileControls.Label)
        Dim lblNombre As System.Web.UI.MobileControls.Label = CType(PanelConsultaProducto.Content.FindControl("lblProductoDescCPP"), System.Web.UI.MobileControls.Label)
        Dim lblEAN13 As System.Web.UI.MobileControls.Label = CType(PanelConsultaProducto.Content.FindControl("lblEANDescCPP"), System.Web.UI.MobileControls.Label)
        Dim lblDUN14 As System.Web.UI.MobileControls.Label = CType(PanelConsultaProducto.Content.FindControl("lblDUN14DescCPP"), System.Web.UI.MobileControls.Label)
        Dim lblUPC128 As System.Web.UI.MobileControls.Label = CType(PanelConsultaProducto.Content.FindControl("lblUPC128DescCPP"), System.Web.UI.MobileControls.Label)

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim tmpVar As New VariablesRF_Class
        Dim tmpProducto As New Producto_Class
        Dim tmpIDProducto As String
        Dim tmpCia As Long

        ' The product ID is read back from the per-user store rather than from the text box, so
        ' the value shown matches the one _ValidaProducto resolved.
        tmpIDProducto = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "IDProducto"))
        tmpCia = CType(Session("Cia"), Long)

        tmpProducto.IDCompania = tmpCia
        tmpProducto.IDProducto = tmpIDProducto
        Try
            ' SeleccionaProceso loads the product's fields into tmpProducto. Errors are signalled
            ' either through Err/ErrorStr or by an exception, and both paths end up in
            ' lblErrorMsg.
            tmpProducto.SeleccionaProceso()
            If Not tmpProducto.Err Then
                lblIDProducto.Text = "Producto: " & tmpProducto.IDProducto
                lblNombre.Text = tmpProducto.Nombre
                lblEAN13.Text = tmpProducto.EAN13
                lblDUN14.Text = tmpProducto.DUN14
                lblUPC128.Text = tmpProducto.UPC128
            Else
                lblError.Text = tmpProducto.ErrorStr
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End Try
        tmpProducto = Nothing

    End Sub

    ''' <summary>
    ''' Searches products whose name matches the trimmed text from the search panel and binds the
    ''' results to olProductosVista. It returns True only when at least one row came back. Otherwise
    ''' it leaves a message in lblErrorMsg for the caller to show on frmError.
    ''' </summary>
    Private Function _CargaProductos() As Boolean
        '**
        '** Entra a la colección para obtener todos los productos
        '** 
        '********************************************************************************************

        Dim txtNombre As System.Web.UI.MobileControls.TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), System.Web.UI.MobileControls.TextBox)
        Dim olProductos As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), System.Web.UI.MobileControls.ObjectList)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim tmpVar As New VariablesRF_Class
        Dim tmpProducto As New Producto_Class
        Dim tmpDS As DataSet = Nothing
        Dim tmpCia As Long

        Dim Resultado As Boolean = False

        tmpCia = CType(Session("Cia"), Long)
        tmpProducto.IDCompania = tmpCia
        tmpProducto.ValorBusca = Trim(txtNombre.Text)
        Try
            ' The search is scoped to the company in Session("Cia"), which is the same scope used
            ' by the ID lookup and the updates.
            tmpDS = tmpProducto.SeleccionaBuscaRF()
            If Not tmpProducto.Err Then
                ' An empty result is not treated as an error by the data layer, so it is caught
                ' here. For example, a search for a name with no matches gives zero rows, the
                ' message "No existen productos..." and False.
                If tmpDS.Tables(0).Rows.Count > 0 Then
                    olProductos.DataSource = tmpDS
                    olProductos.DataBind()
                    Resultado = True
                Else
                    lblError.Text = "No existen productos con el nombre indicado"
                End If
            Else
                lblError.Text = tmpProducto.ErrorStr
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End Try
        tmpProducto = Nothing
        ' The DataSet is disposed on every path where it was created, including after an
        ' exception, because this check runs after the Try block.
        If tmpDS IsNot Nothing Then
            tmpDS.Dispose()
            tmpDS = Nothing
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Writes the codes held in the per-user store to the product in a fixed order: EAN13, then
    ''' DUN14, then UPC128. Each code is written only when it is not empty, and the sequence stops
    ''' at the first failure. Codes already written stay written, so a DUN14 failure leaves a new
    ''' EAN13 in place.
    ''' </summary>
    Private Function _ModificaProducto() As Boolean
        '**
        '** Modifica el estado conforme lo establezca la pantalla
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim tmpVar As New VariablesRF_Class
        Dim tmpProducto As New Producto_Class
        Dim tmpIDProducto As String
        Dim tmpCia As Long

        Dim Resultado As Boolean = False

        tmpCia = CType(Session("Cia"), Long)
        ' The ID and codes come from the per-user store and not from the text boxes. The _Valida*
        ' functions must therefore have written them earlier in the same click.
        tmpIDProducto = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "IDProducto"))
        tmpProducto.IDCompania = tmpCia
        tmpProducto.IDProducto = tmpIDProducto
        tmpProducto.EAN13 = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "EAN13"))
        tmpProducto.DUN14 = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "DUN14"))
        tmpProducto.UPC128 = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "UPC128"))

        ' In VB, comparing a String with Nothing treats Nothing as an empty string, so this test
        ' is False for both a missing value and "". A blank field therefore skips its update and
        ' counts as success.
        If tmpProducto.EAN13 <> Nothing Then
            tmpProducto.Modifica(Producto_Class.TipoModificacion.EAN13)
            If Not tmpProducto.Err Then
                Resultado = True
            Else
                lblError.Text = tmpProducto.ErrorStr
            End If
        Else
            Resultado = True
        End If
        ' Resultado carries the outcome forward, so DUN14 is attempted only if the EAN13 step
        ' succeeded or was skipped. The same rule applies to UPC128 below.
        If Resultado Then
            If tmpProducto.DUN14 <> Nothing Then
                tmpProducto.Modifica(Producto_Class.TipoModificacion.DUN14)
                If Not tmpProducto.Err Then
                    Resultado = True
                Else
                    lblError.Text = tmpProducto.ErrorStr
                End If
            Else
                Resultado = True
            End If
        End If
        If Resultado Then
            If tmpProducto.UPC128 <> Nothing Then
                tmpProducto.Modifica(Producto_Class.TipoModificacion.UPC128)
                If Not tmpProducto.Err Then
                    Resultado = True
                Else
                    lblError.Text = tmpProducto.ErrorStr
                End If
            Else
                Resultado = True
            End If
        End If

        ' The stored product and codes are deleted only when all three steps succeeded. After a
        ' failure they remain, and an error message is shown.
        If Resultado Then
            tmpVar.Elimina(Context.User.Identity.Name, "IDProducto")
            tmpVar.Elimina(Context.User.Identity.Name, "EAN13")
            tmpVar.Elimina(Context.User.Identity.Name, "DUN14")
            tmpVar.Elimina(Context.User.Identity.Name, "UPC128")
        End If

        tmpProducto = Nothing
        tmpVar = Nothing

        Return Resultado

    End Function

    ''' <summary>
    ''' Stores the trimmed UPC128 text under "UPC128" when it is between 1 and 128 characters long.
    ''' An empty field returns True and writes nothing. For example, 129 characters set the length
    ''' message and return False.
    ''' </summary>
    Private Function _ValidaUPC128() As Boolean
        '**
        '** Valida el codigo suministrado
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim txtUPC128 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtUPC128"), System.Web.UI.MobileControls.TextBox)

        Dim tmpVar As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Trim(txtUPC128.Text) <> Nothing Then
            If Trim(txtUPC128.Text).Length <= 128 Then
                Dim upc128 As String
                upc128 = Trim(txtUPC128.Text)
                tmpVar.Escribe(Context.User.Identity.Name, "UPC128", Trim(txtUPC128.Text))
                Resultado = True
            Else
                lblError.Text = "El UPC128 tiene una longitud máxima de 128 caracteres"
            End If
        Else
            Resultado = True
        End If
        tmpVar = Nothing

        Return Resultado
    End Function

    ''' <summary>
    ''' Accepts the DUN14 field when it is empty, which returns True without storing, or when it
    ''' passes IsNumeric and has no comma. For example, "17501234567894" is stored, "abc" fails the
    ''' numeric test and "1,5" fails the comma test.
    ''' </summary>
    Private Function _ValidaDUN14() As Boolean
        '**
        '** Valida el codigo suministrado
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim txtDUN14 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtDUN14"), System.Web.UI.MobileControls.TextBox)

        Dim tmpVar As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Trim(txtDUN14.Text) <> Nothing Then
            If IsNumeric(Trim(txtDUN14.Text)) Then
                If Trim(txtDUN14.Text).IndexOf(",") = -1 Then
                    Dim dun14 As Double
                    ' The conversion to Double runs only after IsNumeric has passed. An exception
                    ' here would end the click before the value is stored.
                    dun14 = CType(Trim(txtDUN14.Text), Double)
                    tmpVar.Escribe(Context.User.Identity.Name, "DUN14", Trim(txtDUN14.Text))
                    Resultado = True
                Else
                    lblError.Text = "El DUN14 solo acepta numeros y punto"
                End If
            Else
                lblError.Text = "El DUN14 debe ser un valor numerico"
            End If
        Else
            Resultado = True
        End If
        tmpVar = Nothing

        Return Resultado
    End Function

    ''' <summary>
    ''' Applies the same rules as _ValidaDUN14 to the EAN13 field: empty means True with nothing
    ''' stored, and the value must pass IsNumeric and contain no comma before it is stored under
    ''' "EAN13".
    ''' </summary>
    Private Function _ValidaEAN13() As Boolean
        '**
        '** Valida el codigo suministrado
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim txtEAN13 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtEAN13"), System.Web.UI.MobileControls.TextBox)

        Dim tmpVar As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Trim(txtEAN13.Text) <> Nothing Then
            If IsNumeric(Trim(txtEAN13.Text)) Then
                If Trim(txtEAN13.Text).IndexOf(",") = -1 Then
                    Dim ean13 As Double
                    ean13 = CType(Trim(txtEAN13.Text), Double)
                    tmpVar.Escribe(Context.User.Identity.Name, "EAN13", Trim(txtEAN13.Text))
                    Resultado = True
                Else
                    lblError.Text = "El EAN13 solo acepta numeros y punto"
                End If
            Else
                lblError.Text = "El EAN13 debe ser un valor numerico"
            End If
        Else
            Resultado = True
        End If
        tmpVar = Nothing

        Return Resultado
    End Function

    ''' <summary>
    ''' Resolves the text in txtProductoID to a product of the session's company and loads it. On
    ''' success it stores the resolved ID under "IDProducto" and the name under "NombreProducto" for
    ''' the screens that follow. Every failure, including an empty box, returns False with a message
    ''' in lblErrorMsg.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        '**
        '** Valida el ID del producto
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim txtIDProducto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), System.Web.UI.MobileControls.TextBox)

        Dim tmpVar As New VariablesRF_Class
        Dim tmpProducto As New Producto_Class
        Dim tmpIDProducto As String
        Dim tmpCia As Long

        Dim Resultado As Boolean = False

        If Trim(txtIDProducto.Text) <> Nothing Then
            tmpCia = CType(Session("Cia"), Long)
            ' tmpIDProducto is passed into ValidaProducto, and its value after the call is what
            ' gets loaded and stored. Whatever the user typed is therefore replaced by the ID the
            ' data layer returns.
            If tmpProducto.ValidaProducto(tmpCia, Trim(txtIDProducto.Text), tmpIDProducto, False) Then
                tmpProducto.IDCompania = tmpCia
                tmpProducto.IDProducto = tmpIDProducto
                tmpProducto.SeleccionaProceso()
                If Not tmpProducto.Err Then
                    Resultado = True
                    tmpVar.Escribe(Context.User.Identity.Name, "IDProducto", tmpIDProducto)
                    tmpVar.Escribe(Context.User.Identity.Name, "NombreProducto", tmpProducto.Nombre)
                Else
                    lblError.Text = tmpProducto.ErrorStr
                End If
            Else
                lblError.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblError.Text = "Falta el producto"
        End If
        tmpProducto = Nothing
        tmpVar = Nothing

        Return Resultado
    End Function

    ''' <summary>
    ''' Guards each button handler against stale postbacks, such as a form reached with the
    ''' browser's Back button. It succeeds only when the stored "URL" is this page and the stored
    ''' "FormaActual" equals _pantalla. For example, if "FormaActual" is frmCodigoProducto and a
    ''' click arrives from frmBuscaProducto, it returns False and sets the out-of-sequence message.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        '**
        '** Valida que la pantalla que trata de ejecutar sea la
        '**     correcta, en caso contrario redirecciona al la que 
        '**     tenga que estar
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim Resultado As Boolean = False

        If tmpVar.ObtieneValor(Context.User.Identity.Name, "URL") = "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx" Then
            ' SeleccionaProceso loads the stored value into tmpVar.Valor, which is compared as
            ' text with the requested form name.
            tmpVar.SeleccionaProceso(Context.User.Identity.Name, "FormaActual")
            If _pantalla = tmpVar.Valor Then
                Resultado = True
            Else
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If
        tmpVar = Nothing
        Return Resultado
    End Function

    ''' <summary>
    ''' Handles the accept button on frmError. When the stored "URL" is this page, it reactivates
    ''' the form named by "FormaActual". Handlers set that key before showing an error, and that
    ''' decides where the user lands. When "URL" names another page, it redirects there.
    ''' </summary>
    Private Sub _ErrorResume()
        '**
        '** Obtiene de acuerdo a la forma que mando llamar la forma de error
        '**     la regrese 
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class
        Dim tmpForma As String

        tmpForma = tmpVar.ObtieneValor(Context.User.Identity.Name, "URL")
        If tmpForma = "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx" Then
            tmpVar.SeleccionaProceso(Context.User.Identity.Name, "FormaActual")
            _ActivaForma(CStr(tmpVar.Valor))
        Else
            RedirectToMobilePage(tmpForma)
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every stored variable for the user, including "URL" and "FormaActual", then
    ''' redirects to the inventory submenu. The next visit to this page therefore finds no stored
    ''' form and takes the warehouse-check path in Page_Load.
    ''' </summary>
    Private Sub _MenuPrincipal()
        '**
        '** Limpia las variables de la sesion
        '*      Rediecciona al menu principal
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        tmpVar.IDUsuario = Context.User.Identity.Name
        tmpVar.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)

        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    ''' <summary>
    ''' Runs the name search and shows the results form only when rows were found. On failure
    ''' "FormaActual" is not changed; coming from cmdAceptaBuscaProducto_Click it is still
    ''' frmBuscaProducto, so accepting the error returns to the search screen.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProductoVista()
        '**
        '** Activa la forma de Seleccion de Entrarda al detalle del producto
        '**     que selecciono el usuario
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim tmpVar As New VariablesRF_Class

        ' The shared error label is cleared before the search so that only messages from this
        ' attempt are shown on frmError.
        lblError.Text = Nothing

        If _CargaProductos() Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProductoVista")
            Me.ActiveForm = frmSeleccionProductoVista
        Else
            _ActivaForma("frmError")
        End If

        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Shows the consultation form and records it as the current form. Its labels must already be
    ''' filled by _ConsultaProducto.
    ''' </summary>
    Private Sub _ActivafrmConsultaProducto()
        '**
        '** Activa la forma para consultar un producto
        '**
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim tmpVar As New VariablesRF_Class

        lblError.Text = Nothing

        tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmConsultaProducto")
        Me.ActiveForm = frmConsultaProducto
    End Sub

    ''' <summary>
    ''' Clears the search box and shows frmBuscaProducto, but does not write "FormaActual". The
    ''' caller records it beforehand, as cmdBuscaProducto_Click does.
    ''' </summary>
    Private Sub _ActivafrmBuscaProducto()
        '**
        '** Activa la forma de búsqueda de productos por su nombre
        '** 
        '********************************************************************************************

        Dim txtNombre As System.Web.UI.MobileControls.TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), System.Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        txtNombre.Text = Nothing
        lblError.Text = Nothing
        Me.ActiveForm = frmBuscaProducto
    End Sub

    ''' <summary>
    ''' Prepares the code-entry form. It empties the three code boxes so no earlier entries are
    ''' resubmitted, shows the product ID and name stored by _ValidaProducto, and records
    ''' frmCodigoProducto as the current form.
    ''' </summary>
    Private Sub _ActivafrmCodigoProducto()
        '**
        '** Activa la forma para capturar los códigos complementarios del producto
        '** 
        '********************************************************************************************

        Dim Ubica As System.Web.UI.MobileControls.Label = CType(PanelCodigoProducto.Content.FindControl("lblUbicaDescCP"), System.Web.UI.MobileControls.Label)
        Dim ProductoID As System.Web.UI.MobileControls.Label = CType(PanelCodigoProducto.Content.FindControl("lblProductoIDCP"), System.Web.UI.MobileControls.Label)
        Dim ProductoDesc As System.Web.UI.MobileControls.Label = CType(PanelCodigoProducto.Content.FindControl("lblProductoDescCP"), System.Web.UI.MobileControls.Label)
        Dim txtEAN13 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtEAN13"), System.Web.UI.MobileControls.TextBox)
        Dim txtDUN14 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtDUN14"), System.Web.UI.MobileControls.TextBox)
        Dim txtUPC128 As System.Web.UI.MobileControls.TextBox = CType(PanelCodigoProducto.Content.FindControl("txtUPC128"), System.Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim tmpVar As New VariablesRF_Class
        Dim tmpIDProducto As String
        Dim tmpNombreProducto As String

        txtEAN13.Text = Nothing
        txtDUN14.Text = Nothing
        txtUPC128.Text = Nothing

        lblError.Text = Nothing
        tmpIDProducto = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "IDProducto"))
        tmpNombreProducto = Trim(tmpVar.ObtieneValor(Context.User.Identity.Name, "NombreProducto"))
        ProductoID.Text = "Producto: " & tmpIDProducto
        ProductoDesc.Text = tmpNombreProducto

        If lblError.Text = Nothing Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmCodigoProducto")
            Me.ActiveForm = frmCodigoProducto
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Resets the product-ID box and error label, records frmSeleccionProducto as the current form
    ''' and shows it. This is the starting screen of the workflow.
    ''' </summary>
    Private Sub _ActivafrmSeleccionProducto()
        '**
        '** Activa la forma de escribir la entrada del producto
        '** 
        '********************************************************************************************

        Dim txtIDProducto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), System.Web.UI.MobileControls.TextBox)
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim tmpVar As New VariablesRF_Class

        txtIDProducto.Text = Nothing
        lblError.Text = Nothing
        tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        Me.ActiveForm = frmSeleccionProducto
    End Sub

    ''' <summary>
    ''' Central dispatcher that maps a form name to its activation routine. The form routines for
    ''' selection, vista, consultation and code entry record "FormaActual" themselves. frmError and
    ''' frmNoAcceso are shown directly without changing it, so the error screen can return to the
    ''' stored form. Any unrecognized name, including an empty stored value, falls through to the
    ''' product selection form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        '*******************************************
        '* Leer la forma que se ejecutará         *
        '*******************************************

        Select Case NombreForma
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmCodigoProducto"
                _ActivafrmCodigoProducto()
            Case "frmBuscaProducto"
                _ActivafrmBuscaProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmConsultaProducto"
                _ActivafrmConsultaProducto()
            ' "frmMenu" has no form of its own: it clears the user's stored state and leaves the
            ' page.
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

    ''' <summary>
    ''' Requires the user to have exactly one warehouse. When that holds, it stores "IDBodega" and
    ''' reconciles the role: if Session("Rol") is empty it is restored from the stored "IDRol",
    ''' otherwise the session value is written to "IDRol". It returns False, with a message, on a
    ''' data error, when the row count is anything other than one, or when the role cannot be
    ''' restored.
    ''' </summary>
    Private Function _UsuarioBodega() As Boolean
        '/* Revision si el usuario tiene permiso en SOLO UNA BODEGA
        '/* Limpia la memoria de instancias
        '/* Dispone de memoria las consultas

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        Dim DSAcceso As DataSet
        Dim tmpBodega As New UsuarioBodegaCompania_Class
        Dim tmpVariable As New VariablesRF_Class
        Dim tmpBodegaID As Long
        Dim Resultado As Boolean = True

        lblError.Text = Nothing
        tmpBodega.IDUsuario = Context.User.Identity.Name
        DSAcceso = tmpBodega.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not tmpBodega.Err Then

            ' A count of zero also takes the else branch, so it fails with the same message as
            ' several warehouses.
            If DSAcceso.Tables(0).Rows.Count = 1 Then
                '/* Si el usuario solo tiene acceso a una
                '/* Bodega, guarda la bodega y el rol

                tmpBodegaID = CType(DSAcceso.Tables(0).Rows(0)("IDBodega"), Long)
                tmpVariable.Escribe(Context.User.Identity.Name, "IDBodega", CStr(tmpBodegaID))
                If Session("Rol") = Nothing Then
                    tmpVariable.SeleccionaProceso(Context.User.Identity.Name, "IDRol")
                    If Not tmpVariable.Err Then
                        Session("Rol") = CType(tmpVariable.Valor, Long)
                    Else
                        Resultado = False
                    End If
                Else
                    tmpVariable.Escribe(Context.User.Identity.Name, "IDRol", Session("Rol").ToString())
                End If
                If Not Resultado Then
                    lblError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                '/* El usuario tiene más de una bodega
                Resultado = False
                lblError.Text = "Error en la configuración del usuario, el usuario tiene permisos para mas de una bodega"
            End If
        Else
            Resultado = False
            lblError.Text = tmpBodega.ErrorStr
        End If
        tmpBodega = Nothing
        tmpVariable = Nothing
        ' Disposed after the checks on every path that reaches here with a non-null DataSet.
        If DSAcceso IsNot Nothing Then
            DSAcceso.Dispose()
            DSAcceso = Nothing
        End If
        Return Resultado

    End Function


    ''' <summary>
    ''' Checks the user and the session role against the fixed values passed to Seguridad.Valida and
    ''' records the outcome under "PermisoModulo" as "SI" or "NO". When InicioProceso is False, the
    ''' denial message is extended to name the role and user. The message is written to the label on
    ''' the no-access panel, not to the general error label.
    ''' </summary>
    Private Function _ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean

        '******************************************************************
        '///// VERIFICA SI EL USUARIO TIENE PERMISOS PARA TRABAJAR ESTE MODULO  ///////
        '
        '//// SE CHECA AQUI PARA QUE SE PUEDA REVISAR EN EL MOMENTO DE DAR PERMISO
        '//// EL ADMINISTRADOR DE PERMISOS
        '//// TAMBIEN SE VALIDA DE ESTA FORMA PARA QUE EL OBJETO SEGURIDAD PUEDA USARSE
        '/// Y VERIFICAR PUNTUALMENTE CADA PERMISO EN ESPECIFICO
        '*********************************************************************

        Dim Seguridad As New Seguridad_Class
        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), System.Web.UI.MobileControls.Label)
        Dim Variable As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If Not (Seguridad.Valida(Context.User.Identity.Name, CInt(Session("Rol")), 1, 8, 35, 5)) Then
            lblError.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblError.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblError.Text += Session("IDRol") + " y el usuario " + Context.User.Identity.Name
                lblError.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If
            Variable.Escribe(Context.User.Identity.Name, "PermisoModulo", "NO")
        Else
            Variable.Escribe(Context.User.Identity.Name, "PermisoModulo", "SI")
            Resultado = True
        End If

        Variable = Nothing
        Return Resultado
    End Function

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Public entry point that lets other code activate a form by name through the same dispatcher.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Leaves the module from the no-access screen. Unlike _MenuPrincipal, it redirects without
    ''' deleting the user's stored variables.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    ''' <summary>
    ''' Adds the "Seleccionar" command to the results list when the list asks for its commands. The
    ''' lookup by name keeps the command from being added twice within a request.
    ''' </summary>
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        '**
        '** Activa los comandos del objectList
        '** 
        '********************************************************************************************

        Dim OLProductos As System.Web.UI.MobileControls.ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), System.Web.UI.MobileControls.ObjectList)
        If OLProductos.Commands.IndexOf(Me.cmdSelProductosVista.Name) < 0 Then
            OLProductos.Commands.Add(Me.cmdSelProductosVista)
        End If
    End Sub

    ''' <summary>
    ''' Handles a pick in the search results. The chosen row's second field is copied into
    ''' txtProductoID, because _ValidaProducto reads from that box. On success the code-entry form
    ''' is shown. On failure "FormaActual" is set to frmSeleccionProducto before the error is shown,
    ''' so accepting the error returns to manual entry rather than to the results list.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        '**
        '** Activa los comandos del objectList
        '**   Al seleccionar el producto de la lista pone el valor en el campo txtIDProducto
        '** 
        '********************************************************************************************

        Dim txtIDProducto As System.Web.UI.MobileControls.TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), System.Web.UI.MobileControls.TextBox)
        Dim tmpVar As New VariablesRF_Class

        If e.CommandName = "Seleccionar" Then
            txtIDProducto.Text = Trim(e.ListItem.Item(1))
            If _ValidaProducto() Then
                tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmCodigoProducto")
                _ActivaForma("frmCodigoProducto")
            Else
                tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                _ActivaForma("frmError")
            End If
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Leaves the consultation screen for product selection after confirming the click came from
    ''' the current form.
    ''' </summary>
    Public Sub cmdAceptaConsultaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Acepta la pantalla de consulta de producto
        '* Activa la forma Seleccion de Producto
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmConsultaProducto") Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Cancels the results list and goes back to product selection, provided the stored form
    ''' matches.
    ''' </summary>
    Public Sub cmdCancelaProductosVista_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Cancela la pantalla de seleccion de productos
        '* Activa la forma Seleccion de Producto
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProductoVista") Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Runs the name search from the search screen. "FormaActual" is deliberately left unchanged
    ''' here: _ActivafrmSeleccionProductoVista records the results form only if rows are found, and
    ''' otherwise the error screen returns to the search form.
    ''' </summary>
    Public Sub cmdAceptaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Acepta la pantalla de búsqueda de producto
        '* Activa la forma seleccion de productos
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") Then
            _ActivaForma("frmSeleccionProductoVista")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Cancels the search and goes back to product selection, provided the stored form matches.
    ''' </summary>
    Public Sub cmdCancelaBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Cancela la pantalla de búsqueda de productos
        '* Activa la forma Seleccion de Producto
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmBuscaProducto") Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Saves the entered codes. The three validators run in order, EAN13, DUN14, UPC128, and each
    ''' stores its value, stopping at the first rejection. _ModificaProducto then writes the stored
    ''' values. After any failure "FormaActual" stays frmCodigoProducto, so accepting the error
    ''' returns to this form; the activator empties the code boxes again.
    ''' </summary>
    Public Sub cmdAceptaCodigoProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Acepta la pantalla de códigos del producto
        '* Activa la forma Seleccion de Producto
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class
        Dim Resultado As Boolean = False

        ' The form check comes first so that a stale postback cannot store or write codes.
        If _ValidaForma("frmCodigoProducto") Then
            If _ValidaEAN13() Then
                Resultado = True
            End If
            If Resultado Then
                If _ValidaDUN14() Then
                    Resultado = True
                Else
                    Resultado = False
                End If
            End If
            If Resultado Then
                If _ValidaUPC128() Then
                    Resultado = True
                Else
                    Resultado = False
                End If
            End If
            If Resultado Then
                If _ModificaProducto() Then
                    tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmSeleccionProducto")
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Abandons code entry and returns to product selection without writing anything. Codes stored
    ''' by an earlier failed save stay in the per-user store.
    ''' </summary>
    Public Sub cmdCancelaCodigoProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Cancela la pantalla de códigos del producto
        '* Activa la forma Seleccion de Producto
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmCodigoProducto") Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Validates the typed product and opens code entry. _ValidaProducto must run first because it
    ''' stores the ID and name that _ActivafrmCodigoProducto displays.
    ''' </summary>
    Public Sub cmdAceptaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Acepta el producto escrito
        '* Activa la forma de códigos del producto
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                _ActivaForma("frmCodigoProducto")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Leaves the module through the "frmMenu" branch of the dispatcher, which clears the user's
    ''' stored state and redirects.
    ''' </summary>
    Public Sub cmdCancelaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Cancela la pantalla de escribe producto
        '* Activa la forma Menu principal
        '** 
        '********************************************************************************************

        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Records frmBuscaProducto as the current form and then shows it, since
    ''' _ActivafrmBuscaProducto does not record it itself.
    ''' </summary>
    Public Sub cmdBuscaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Busca el producto 
        '* Activa la forma de búsqueda de un producto
        '** 
        '********************************************************************************************
        Dim tmpVar As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            tmpVar.Escribe(Context.User.Identity.Name, "FormaActual", "frmBuscaProducto")
            _ActivaForma("frmBuscaProducto")
        Else
            _ActivaForma("frmError")
        End If
        tmpVar = Nothing
    End Sub

    ''' <summary>
    ''' Shows a product's current codes. _ValidaProducto stores the ID, _ConsultaProducto reads it
    ''' back and fills the labels, and an empty lblErrorMsg afterwards is taken to mean the lookup
    ''' succeeded.
    ''' </summary>
    Public Sub cmdVistaProducto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '**
        '** Vista del producto 
        '* Activa la forma de consulta del producto
        '** 
        '********************************************************************************************

        Dim lblError As System.Web.UI.MobileControls.Label = CType(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                _ConsultaProducto()
                If lblError.Text = Nothing Then
                    _ActivaForma("frmConsultaProducto")
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

#End Region


    ''' <summary>
    ''' On the first request it checks permissions and redirects to another page if the stored "URL"
    ''' names one. It then claims the page by writing its own URL and restores the stored
    ''' "FormaActual". When no form is stored, it runs the one-warehouse check to choose between
    ''' product selection and an error that leads back to the menu. Postbacks skip all of this and
    ''' are handled by the button events. The style is applied to whichever form is active either
    ''' way.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        '/* Esta sección del programa se ejecuta cada vez que se carga la pagina    */
        '/*    Controla el acceso a traves del Login el Usuario
        '/*    Pone el ActiveForm de acuerdo a la variable de páginas
        '/*                  
        '/***************************************************************************/

        Dim tmpVariable As New VariablesRF_Class

        ' Created on every request, postbacks included, because addCommandProductosVista adds this
        ' instance to the list.
        cmdSelProductosVista = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Not Page.IsPostBack Then
            If _ValidaPermisos(True) Then
                tmpVariable.SeleccionaProceso(Context.User.Identity.Name, "URL")
                ' A stored URL is followed only when it was read without error and is not empty. A
                ' user with no stored URL stays on this page.
                If Not tmpVariable.Err And tmpVariable.Valor <> Nothing Then
                    If tmpVariable.Valor <> "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx" Then
                        RedirectToMobilePage(tmpVariable.Valor)
                    End If
                End If
                ' Recording this page's URL is what lets _ValidaForma and _ErrorResume accept
                ' later postbacks from it.
                tmpVariable.Escribe(Context.User.Identity.Name, "URL", "/LORSANIX/Radio/Utilerias/ra_CodigoProducto.aspx")

                ' An error reading "FormaActual" is taken to mean there is no workflow in
                ' progress, so the setup path below runs instead of restoring a form.
                tmpVariable.SeleccionaProceso(Context.User.Identity.Name, "FormaActual")
                If Not tmpVariable.Err Then
                    _ActivaForma(tmpVariable.Valor)
                Else
                    If Not _UsuarioBodega() Then
                        ' "FormaActual" is set to frmMenu before the error is shown, so accepting
                        ' the error clears the user's state and leaves the module.
                        tmpVariable.Escribe(Context.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        tmpVariable.Escribe(Context.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmSeleccionProducto")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If
        tmpVariable = Nothing
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' When the page's view state has expired, the user is sent to the timeout page instead of the
    ''' postback being processed against lost state.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

End Class
