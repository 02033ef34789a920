' Looks up a pallet by its code and then changes its expiry date, using three panels: code entry,
' date entry and a message panel. Per-user values are kept through VariablesRF_Class, keyed by the
' login name. On first load the page stores its URL, a valid lookup stores the pallet's details,
' and "FormaActual" records which panel to reopen after a message. The message panel's accept
' button reads these values back to decide where the user goes next. Going to the menu calls
' Elimina for the user before redirecting.
Partial Public Class ra_ControlPallet
    Inherits System.Web.UI.Page

#Region "Declaraciones Formularios"
    Public _URLActual As String = "/LORSANIX/Radio/MovimientoInterno/ra_ControlPallet.aspx"
    ''' <summary>
    ''' Response.Redirect ends the response by default, so any statements a caller places after this
    ''' call do not run.
    ''' </summary>
    Private Sub _MenuPrincipal()
        Dim _Variables As New VariablesRF_Class
        _Variables.IDUsuario = User.Identity.Name
        _Variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub
#End Region

#Region "Rutinas"
    Private Sub _Oculta()
        frmSolicitaConjunto.Visible = False
        frmSolicitaFecha.Visible = False
        frmMuestraMensaje.Visible = False
    End Sub
    ''' <summary>
    ''' All panels are hidden first so only the chosen one shows. A name that matches no case leaves
    ''' every panel hidden, which matters because cmdAceptarMensaje passes in whatever value is
    ''' stored under "FormaActual".
    ''' </summary>
    Private Sub ActivaForma(ByVal _forma As String)
        Dim _Usuario As New VariablesRF_Class
        _Oculta()
        Select Case _forma
            Case "frmSolicitaFecha"
                ' The input is cleared and focused each time the panel opens, so earlier entries
                ' are not carried over.
                txtFechaCaducidad.Text = Nothing
                SetFocus(txtFechaCaducidad)
                frmSolicitaFecha.Visible = True
            Case "frmSolicitaConjunto"
                txtConjunto.Text = Nothing
                SetFocus(txtConjunto)
                frmSolicitaConjunto.Visible = True
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
            Case "frmMenu"
                _MenuPrincipal()
        End Select
    End Sub
    ''' <summary>
    ''' The pallet is fetched by key, using the company and warehouse stored for the user plus the
    ''' typed code. On error the error text goes to lblMensaje for the message panel. On success the
    ''' code, "product name", quantity and "quality-state name" are stored for the user.
    ''' </summary>
    Private Function _validaPallet() As Boolean


        Dim _Conjunto As New Conjunto_Class
        Dim _Variables As New VariablesRF_Class

        Dim _Resultado As Boolean
        _Conjunto.IDCompania = _Variables.ObtieneValor(User.Identity.Name, "IDCia")
        _Conjunto.IDBodega = _Variables.ObtieneValor(User.Identity.Name, "IDBodega")
        _Conjunto.IDConjunto = txtConjunto.Text
        _Conjunto.CampoOrdena = "IDConjunto"
        _Conjunto.TipoOrdena = "ASC"
        _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conjunto.Err Then
            lblMensaje.Text = _Conjunto.ErrorStr
            _Resultado = False
        Else
            _Variables.Escribe(User.Identity.Name, "IDConjunto", _Conjunto.IDConjunto)
            _Variables.Escribe(User.Identity.Name, "Producto", _Conjunto.IDProducto & " " & _Conjunto.NombreProducto)
            _Variables.Escribe(User.Identity.Name, "CantidadConjunto", _Conjunto.Cantidad)

            _Variables.Escribe(User.Identity.Name, "EstadoCalidad", _Conjunto.IDEstadoCalidad & " " & _Conjunto.NombreEstadoCalidad)

            _Resultado = True
        End If

        Return _Resultado
    End Function
    Private Function _validaFecha() As Boolean

        Dim _Resultado As Boolean
        _Resultado = False

        ' IsDate only checks that the text parses as a date under the current culture. It applies
        ' no range check.
        If IsDate(txtFechaCaducidad.Text) Then
            _Resultado = True
        Else
            lblMensaje.Text = "Debe ingresar una fecha valida"
        End If
        Return _Resultado
    End Function
#End Region

#Region "Procedures"
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim _Variables As New VariablesRF_Class
            _Variables.Escribe(User.Identity.Name, "URL", _URLActual)

            ActivaForma("frmSolicitaConjunto")
        End If
    End Sub
    Protected Sub cmdAceptarConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarConjunto.Click
        Dim _Variables As New VariablesRF_Class
        ' An empty code does nothing, and the code panel stays open.
        If txtConjunto.Text <> Nothing Then
            If _validaPallet() Then
                _Variables.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaFecha")
                ActivaForma("frmSolicitaFecha")
            Else
                ' The code panel is recorded so that accepting the message brings the user back to
                ' re-enter the code.
                _Variables.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivaForma("frmMuestraMensaje")
            End If
        End If
        _Variables = Nothing
    End Sub
    Protected Sub cmdCancelarConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelarConjunto.Click
        ActivaForma("frmMenu")
    End Sub
    Protected Sub btnAceptaDatosConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptaDatosConjunto.Click
        Dim _Conjunto As New Conjunto_Class
        Dim _Variables As New VariablesRF_Class
        If _validaFecha() Then
            ' The code is read from txtConjunto, which still holds the value entered before the
            ' switch to the date panel.
            _Conjunto.IDConjunto = txtConjunto.Text
            _Conjunto.FechaCaducidad = txtFechaCaducidad.Text
            _Conjunto.Modifica(Conjunto_Class.TipoModificacion.FechaCaducidad)

            If Not _Conjunto.Err Then
                _Variables.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                lblMensaje.Text = "Modificación de pallet realizada con éxito.."
                ActivaForma("frmMuestraMensaje")
            Else
                ' "FormaActual" is not rewritten on this path, so it still names frmSolicitaFecha
                ' and accepting the message reopens the date panel.
                lblMensaje.Text = _Conjunto.ErrorStr
                ActivaForma("frmMuestraMensaje")
            End If
        Else
            ActivaForma("frmMuestraMensaje")
        End If
        _Conjunto = Nothing
        _Variables = Nothing
    End Sub
    Protected Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptarMensaje.Click

        Dim _Url As String
        Dim _Variables As New VariablesRF_Class

        _Url = _Variables.ObtieneValor(User.Identity.Name, "URL")

        ' If the stored URL is still this page, the recorded panel is reopened. Otherwise the user
        ' is sent to the page that stored its URL.
        If _Url = _URLActual Then
            _Variables.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _Variables.Valor = "Menu" Then
                _MenuPrincipal()
            Else
                ActivaForma(_Variables.Valor)
            End If
        Else
            Response.Redirect(_Url)
        End If
        _Variables = Nothing


    End Sub
    Protected Sub btnCancelaDatosConjunto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelaDatosConjunto.Click
        Dim _Variables As New VariablesRF_Class
        ' Cancelling the date entry goes back to code entry, not to the menu.
        _Variables.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
        ActivaForma("frmSolicitaConjunto")
    End Sub
#End Region

End Class
