' A web form that adds, changes or deletes one route-cost record chosen by the IDCostoRuta query
' value, where "0" means a new record. Page_Load checks permissions on every request, then on
' first load either fills the boxes from the stored record or proposes the next ID and an optional
' route from _IDRuta. The buttons post back to Actualiza or Elimina, which move values between the
' text boxes and a CostoRuta_Class instance, call its operation and test its Err flag before
' showing a message or redirecting. txtURL holds the return page and decides whether chkRuta is
' shown and where a successful add goes.
Imports System.Web.UI.WebControls

Partial Public Class CostoRuta_ABC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'El Diseñador de Web Forms requiere esta declaración del marcador de posición.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The key is read from the query string, not from txtIDCostoRuta. On failure the page stays
    ''' open with the error, and on success it returns to the cost list.
    ''' </summary>
    Private Sub Elimina()
        Dim myCostoRuta As New CostoRuta_Class

        myCostoRuta.IDCostoRuta = Request.QueryString.Get("IDCostoRuta")

        myCostoRuta.Elimina()

        If myCostoRuta.Err Then
            Common_Class.DisplayError(Me, myCostoRuta.ErrorStr, False)
        Else
            Common_Class.DisplayMsg(Me, "Elimina", "Información eliminada", False)

            Response.Redirect("/LORSANIX/Catalogos/CostoRuta.aspx")
        End If

        myCostoRuta = Nothing
    End Sub

    Private Sub Inicializa()
        txtIDCostoRuta.Text = Nothing

        ' A VB string compared with Nothing is treated as an empty string, so a missing or empty
        ' _IDRuta both clear the route boxes.
        If Request.QueryString.Get("_IDRuta") = Nothing Then
            txtIDRuta.Text = Nothing
            txtNombreRuta.Text = Nothing
        Else
            txtIDRuta.Text = Request.QueryString.Get("_IDRuta")

            ' _IDRuta must hold an integer here, or CInt raises an exception before the route name
            ' is looked up.
            txtNombreRuta.Text = Ruta_Class.readIndex(CInt(txtIDRuta.Text))
        End If

        txtCosto.Text = Nothing
        txtPeso.Text = Nothing
        txtVolumen.Text = Nothing
        txtPesoInicial.Text = Nothing
        txtPesoFinal.Text = Nothing
        txtVolumenInicial.Text = Nothing
        txtVolumenFinal.Text = Nothing
    End Sub

    ''' <summary>
    ''' This is the reverse of AsignaControles. IDRuta is trimmed, and Costo is passed on as typed.
    ''' </summary>
    Private Sub AsignaPropiedades(ByVal _CostoRuta As CostoRuta_Class)
        _CostoRuta.IDRuta = txtIDRuta.Text.Trim
        _CostoRuta.Costo = txtCosto.Text
        _CostoRuta.Peso = SSi(txtPeso.Text, Nothing, txtPeso.Text)
        _CostoRuta.Volumen = SSi(txtVolumen.Text, Nothing, txtVolumen.Text)
        _CostoRuta.PesoInicial = SSi(txtPesoInicial.Text, Nothing, txtPesoInicial.Text)
        _CostoRuta.PesoFinal = SSi(txtPesoFinal.Text, Nothing, txtPesoFinal.Text)
        _CostoRuta.VolumenInicial = SSi(txtVolumenInicial.Text, Nothing, txtVolumenInicial.Text)
        _CostoRuta.VolumenFinal = SSi(txtVolumenFinal.Text, Nothing, txtVolumenFinal.Text)
    End Sub

    ''' <summary>
    ''' Both branches set the properties first. A new record takes its ID from the box that Maximo
    ''' filled, while an edit keeps the ID from the query string.
    ''' </summary>
    Private Sub Actualiza()
        Dim myCostoRuta As New CostoRuta_Class

        AsignaPropiedades(myCostoRuta)

        If (Request.QueryString.Get("IDCostoRuta") = "0") Then
            myCostoRuta.IDCostoRuta = txtIDCostoRuta.Text
            myCostoRuta.Agrega()
        Else
            myCostoRuta.IDCostoRuta = Request.QueryString.Get("IDCostoRuta")
            myCostoRuta.Modifica()
        End If

        If myCostoRuta.Err Then
            Common_Class.DisplayError(Me, myCostoRuta.ErrorStr, False)
        Else
            If (Request.QueryString.Get("IDCostoRuta") = "0") Then
                Common_Class.DisplayMsg(Me, "Agrega", "Información agregada", False)

                ' After an add, the form is cleared and a fresh ID is proposed, so another cost
                ' can be entered. This happens when chkRuta is unchecked or the return page is the
                ' list. Otherwise the user goes on to a new route form.
                If chkRuta.Checked = False Then
                    Inicializa()
                    Maximo()
                Else
                    If txtURL.Text = "/LORSANIX/Catalogos/CostoRuta.aspx" Then
                        Inicializa()
                        Maximo()
                    Else
                        Response.Redirect("/LORSANIX/Catalogos/Ruta_ABC.aspx?IDRuta=0")
                    End If

                End If
            Else
                Common_Class.DisplayMsg(Me, "Modifica", "Información modificada", False)

                Response.Redirect("/LORSANIX/Catalogos/CostoRuta.aspx")

            End If
        End If

        myCostoRuta = Nothing
    End Sub

    ''' <summary>
    ''' A stored zero shows as an empty box, so Peso 0 displays blank and Peso 12 displays "12".
    ''' This matches the optional fields that AsignaPropiedades reads back.
    ''' </summary>
    Private Sub AsignaControles(ByVal _CostoRuta As CostoRuta_Class)
        txtIDCostoRuta.Text = _CostoRuta.IDCostoRuta
        txtIDRuta.Text = _CostoRuta.IDRuta
        txtNombreRuta.Text = _CostoRuta.NombreRuta
        txtCosto.Text = _CostoRuta.Costo
        txtPeso.Text = CType(IIf(_CostoRuta.Peso = 0, Nothing, _CostoRuta.Peso), String)
        txtVolumen.Text = CType(IIf(_CostoRuta.Volumen = 0, Nothing, _CostoRuta.Volumen), String)
        txtPesoInicial.Text = CType(IIf(_CostoRuta.PesoInicial = 0, Nothing, _CostoRuta.PesoInicial), String)
        txtPesoFinal.Text = CType(IIf(_CostoRuta.PesoFinal = 0, Nothing, _CostoRuta.PesoFinal), String)
        txtVolumenInicial.Text = CType(IIf(_CostoRuta.VolumenInicial = 0, Nothing, _CostoRuta.VolumenInicial), String)
        txtVolumenFinal.Text = CType(IIf(_CostoRuta.VolumenFinal = 0, Nothing, _CostoRuta.VolumenFinal), String)
    End Sub

    ''' <summary>
    ''' The proposed ID is the highest existing one plus one, so a maximum of 41 gives 42. Nothing
    ''' is reserved, and the value is only written to the box.
    ''' </summary>
    Private Sub Maximo()
        Dim myCostoRuta As New CostoRuta_Class
        Dim iMax As Long = myCostoRuta.Maximo

        If myCostoRuta.Err Then
            Common_Class.DisplayError(Me, myCostoRuta.ErrorStr, False)
        Else
            txtIDCostoRuta.Text = iMax + 1
        End If

        myCostoRuta = Nothing
    End Sub

    ''' <summary>
    ''' Edit mode loads the stored record for the query ID, and the boxes are filled only if the
    ''' read sets no error.
    ''' </summary>
    Private Sub refreshCampos()
        Dim myCostoRuta As New CostoRuta_Class

        myCostoRuta.IDCostoRuta = Request.QueryString.Get("IDCostoRuta")

        myCostoRuta.SeleccionaProceso()

        If myCostoRuta.Err Then
            Common_Class.DisplayError(Me, myCostoRuta.ErrorStr, False)
        Else
            AsignaControles(myCostoRuta)
        End If

        myCostoRuta = Nothing
    End Sub

    ''' <summary>
    ''' Add mode sets up a new entry. It proposes an ID, lets the user change chkRuta, and prefills
    ''' the route when _IDRuta is given.
    ''' </summary>
    Private Sub refreshCampos(ByVal bAlta As Boolean)
        Maximo()

        chkRuta.Enabled = True
        Common_Class.IniciaIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkRuta)

        If (Request.QueryString.Get("_IDRuta") <> Nothing) Then
            txtIDRuta.Text = Request.QueryString.Get("_IDRuta")
            txtNombreRuta.Text = Ruta_Class.readIndex(CInt(txtIDRuta.Text))
        End If
    End Sub

    ''' <summary>
    ''' In edit mode the delete button is enabled and the ID box is made non-editable, so the key
    ''' used by Modifica cannot be changed.
    ''' </summary>
    Private Sub InhabilitaModifica()
        cmdBorrar.Disabled = False
        Common_Class.NoEditable(txtIDCostoRuta)
    End Sub

    ''' <summary>
    ''' The saved return page is stored per user under the page path followed by ".Url".
    ''' </summary>
    Private Sub ObtieneValores()
        Dim myUserValues As New VariablesPC_Class

        txtURL.Text = myUserValues.ObtieneValor(lblUsuario.Text, Request.Url.AbsolutePath.ToString & ".Url")

        myUserValues = Nothing
    End Sub

    Private Sub ValidaPermisos()
        Dim mySeguridad As New Seguridad_Class

        ' On a postback the cookie is removed before the checks below run again.
        If Page.IsPostBack Then mySeguridad.EliminaCookie(Page)

        ' The check without a final argument controls access to the whole page. The calls with a
        ' final argument only set whether the buttons are shown, and the accept button uses a
        ' different value for edit and add.
        If mySeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 181) = False Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            If Request.QueryString.Get("IDCostoRuta") <> "0" Then
                cmdAceptar.Visible = mySeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 181, 4)
            Else
                cmdAceptar.Visible = mySeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 181, 2)
            End If

            cmdBorrar.Visible = mySeguridad.Valida(User.Identity.Name, Session.Item("Rol"), 1, 5, 181, 3)
        End If

        mySeguridad = Nothing
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Permissions are checked first, so a refused user is redirected before any data is read.
        ' Controls are set only on the first load, because postbacks keep their values in view
        ' state.
        ValidaPermisos()

        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name

            If Request.QueryString.Get("IDCostoRuta") <> "0" Then
                cmdAceptar.Value = "Modificar"

                InhabilitaModifica()
                refreshCampos()
            Else
                refreshCampos(True)
            End If

            ' A Url query value takes priority. The saved per-user value is used only when that
            ' value is missing or empty.
            txtURL.Text = Request.QueryString.Get("Url")

            If txtURL.Text = Nothing Then
                ObtieneValores()
            End If

            If txtURL.Text = "/LORSANIX/Catalogos/CostoRuta.aspx" Then
                chkRuta.Visible = False
            Else
                chkRuta.Visible = True
            End If
        End If
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Actualiza()
    End Sub

    Private Sub cmdBorrar_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBorrar.ServerClick
        Elimina()
    End Sub

    ''' <summary>
    ''' The new checkbox state is stored through Common_Class under the user name and page path.
    ''' </summary>
    Private Sub chkRuta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRuta.CheckedChanged
        Common_Class.EscribeIrURL(lblUsuario.Text, Request.Url.AbsolutePath.ToString, chkRuta.Checked)
    End Sub
End Class
