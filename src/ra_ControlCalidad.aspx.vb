' Walks a user through a multi-step quality-control change on part of a pallet: enter the pallet,
' enter a quantity, pick a quality state, pick a reason, then confirm. Each step is a panel, and
' ActivaForma hides every panel before showing one. Chosen values travel between requests as
' per-user VariablesRF keys, not as page fields. The FormaActual key names the panel that the
' message panel's OK button returns to. On confirmation, RevisaCalidad runs a check,
' RecorreCalidad calls Calidad twice with one shared transaction object, and each resulting
' internal-movement document is sent through Interfaz.
Option Explicit On
Imports System.Data
Partial Public Class ra_ControlCalidad
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Compared in cmdAceptarMensaje with the URL key that Page_Load writes, to decide whether to
    ''' stay on this page or redirect.
    ''' </summary>
    Public _URLActual As String = "/LORSANIX/Radio/MovimientoInterno/ra_ControlCalidad.aspx"
    ''' <summary>
    ''' Holds up to 1000 document ids (indexes 0 to 999), filled by Calidad and read by
    ''' RecorreCalidad; being a page field, it starts empty on every request.
    ''' </summary>
    Public ArregloDocumentos(999) As String
    ''' <summary>
    ''' Count of filled slots in ArregloDocumentos and the next index Calidad writes to.
    ''' </summary>
    Public TotalDocumentos As Integer = 0

    ''' <summary>
    ''' Looks up the typed pallet by key within the user's company and warehouse. On success it
    ''' stores the four keys that _solicitaCantidad shows: IDConjunto, Producto, CantidadConjunto
    ''' and EstadoCalidad. Producto and EstadoCalidad join an id and a name with a space, for
    ''' example "P01 Widget". On failure it leaves the error text in lblMensaje for the message
    ''' panel.
    ''' </summary>
    Private Function _validaPallet() As Boolean
        ' =========================================================================================================
        ' Objetivo: Funcion que valida existencia y disponibilidad de conjunto
        ' =========================================================================================================
        Dim _Conj As Conjunto_Class = New Conjunto_Class
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class

        ' Parametros de Usuario:
        _Conj.IDCompania = _VariablesRF.ObtieneValor(User.Identity.Name, "IDCia")
        _Conj.IDBodega = _VariablesRF.ObtieneValor(User.Identity.Name, "IDBodega")

        ' - OPCIONAL
        _Conj.IDConjunto = txtConjunto.Text
        ' -----------------------------------------------------------------------

        ' Orden:
        _Conj.CampoOrdena = "IDConjunto"
        _Conj.TipoOrdena = "ASC"

        ' Proceso:
        _Conj.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If _Conj.Err Then
            Me.lblMensaje.Text = _Conj.ErrorStr
            _validaPallet = False
        Else
            ' Valor de Retorno
            _VariablesRF.Escribe(User.Identity.Name, "IDConjunto", _Conj.IDConjunto)
            _VariablesRF.Escribe(User.Identity.Name, "Producto", _Conj.IDProducto & " " & _Conj.NombreProducto)
            _VariablesRF.Escribe(User.Identity.Name, "CantidadConjunto", _Conj.Cantidad)
            _VariablesRF.Escribe(User.Identity.Name, "EstadoCalidad", _Conj.IDEstadoCalidad & " " & _Conj.NombreEstadoCalidad)
            _validaPallet = True
        End If

    End Function

    ''' <summary>
    ''' Returns True whenever the check ran without error, whatever the check found; the check's own
    ''' answer comes back through BanderaAviso, which is reset to False first so a failed call never
    ''' leaves a stale True. On error the message goes to lblMensaje and the result is False.
    ''' </summary>
    Private Function RevisaCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef BanderaAviso As Boolean) As Boolean
        ' =========================================================================================================
        ' Objetivo: Funcion que valida existencia y disponibilidad de conjunto
        ' =========================================================================================================
        Dim _ControlCalidad As ControlCalidad_Class = New ControlCalidad_Class
        BanderaAviso = False
        ' Proceso:
        Dim Bandera As Boolean = _ControlCalidad.RevisaControlCalidadConjunto(_IDConjunto, _Cantidad)
        If Not _ControlCalidad.Err Then
            BanderaAviso = Bandera
            RevisaCalidad = True
        Else
            Me.lblMensaje.Text = _ControlCalidad.ErrorStr
            RevisaCalidad = False
        End If
    End Function
    ''' <summary>
    ''' Sends one internal-movement document id through the default internal-movement export
    ''' interchange; RecorreCalidad calls it once per collected document.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        ' ================================================================================
        ' Objetivo: Manda Interfaz
        ' ================================================================================

        Dim _Interfaz As New Interfaz_Class
        Dim _ArregloConjuntos As DataSet = Nothing

        ' Ejecuta proceso de Interfaz
        _Interfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)

    End Sub
    ''' <summary>
    ''' Applies the quality change to the pallet using the state and reason stored by the list
    ''' handlers. The movement type comes from the session "Rol" value, and the reason key is
    ''' converted to Integer. _CadenaEtiqueta, _Extension and _TransaccionDB are ByRef, so whatever
    ''' ControlCalidadConjunto sets in them reaches the caller's next call.
    ''' </summary>
    Private Function Calidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, _
         ByRef _CadenaEtiqueta As String, ByRef _Extension As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _ControlCalidad As New ControlCalidad_Class
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        Dim _IDUsuario As String = User.Identity.Name
        Dim _IDMotivoControlCalidad As Integer = _VariablesRF.ObtieneValor(User.Identity.Name, "IDMotivoControlCalidad")
        Dim _IDEstadoCalidad As String = _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
        Dim _IDTipoMovimiento As Integer = Session("Rol")
        Dim _Observacion As String = Nothing
        Dim _CambiaEstadoCalidad As Integer = 1


        ' Proceso:
        _ControlCalidad.ControlCalidadConjunto(_IDConjunto, _IDUsuario, _IDMotivoControlCalidad, _IDEstadoCalidad, _Cantidad, _IDTipoMovimiento, _Observacion, _CambiaEstadoCalidad, _
                                               _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        ' Comparing a String with Nothing in VB is also true for an empty string, so only a
        ' non-empty id is recorded. This runs before the Err check, so an id returned by a failing
        ' call is still recorded.
        If Not _ControlCalidad.IDDocumentoMovimientoInterno = Nothing Then
            ArregloDocumentos(TotalDocumentos) = _ControlCalidad.IDDocumentoMovimientoInterno
            TotalDocumentos += 1
        End If
        If _ControlCalidad.Err Then
            Me.lblMensaje.Text = _ControlCalidad.ErrorStr
            'Destruye Objeto:
            _ControlCalidad = Nothing
            Calidad = False
        Else
            'Destruye Objeto:
            _ControlCalidad = Nothing
            Calidad = True
        End If

    End Function
    ''' <summary>
    ''' Runs the change as two Calidad calls. The first passes InicioTransaccion "SI" and
    ''' FinTransaccion "NO", and the second passes "NO" and "SI". The same _TransaccionDB variable
    ''' is passed ByRef to both calls, so the second call receives whatever the first one set.
    ''' </summary>
    Private Sub RecorreCalidad()
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        Dim IDConjunto As String = _VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        Dim Cantidad As Double = _VariablesRF.ObtieneValor(User.Identity.Name, "Cantidad")
        Dim _CadenaEtiqueta As String
        Dim _Extension As String
        Dim _InicioTransaccion As String = "SI"
        Dim _FinTransaccion As String = "NO"
        Dim _TransaccionDB As Object
        Dim _MensajeGlobal As String
        Dim Bandera As Boolean = False

        ' Quantity is the amount accepted in cmdAceptarCantidad, not the whole pallet quantity.
        Bandera = Calidad(IDConjunto, Cantidad, _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If Bandera Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
        Else
            Bandera = False
        End If

        ' The second call is made only when the first returned True; otherwise the failure message
        ' is shown.
        If Bandera Then
            _InicioTransaccion = "NO"
            _FinTransaccion = "SI"
            Bandera = Calidad(IDConjunto, Cantidad, _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If Bandera Then
                ' Exports each collected document and joins the ids with commas. For example, if
                ' the two calls record D1 and D2, TotalDocumentos is 2 and the message ends with
                ' "D1,D2".
                For i As Integer = 0 To TotalDocumentos - 1
                    Interfaz(ArregloDocumentos(i))
                    If _MensajeGlobal = Nothing Then
                        _MensajeGlobal = ArregloDocumentos(i)
                    Else
                        _MensajeGlobal = _MensajeGlobal & "," & ArregloDocumentos(i)
                    End If
                Next i

                Me.txtConjunto.Text = Nothing
                ' After success, OK on the message panel returns to pallet entry; after failure
                ' FormaActual keeps the value set by cmdAceptarConfirma.
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                Me.lblMensaje.Text = "Control de calidad completado con exito con el (los) documento(s): " & _MensajeGlobal
            End If
        Else
            Me.lblMensaje.Text = "Control de calidad NO completado con exito"
        End If
        ' Runs on both outcomes, so the result text in lblMensaje is always displayed.
        ActivaForma("frmMuestraMensaje")


        ' Destruye Objeto:
        _VariablesRF = Nothing
    End Sub
    ''' <summary>
    ''' Deletes every VariablesRF key of the user before leaving, so a later visit starts with no
    ''' leftover pallet, quantity or panel. Response.Redirect ends the request here.
    ''' </summary>
    Private Sub _MenuPrincipal()
        ' Elimina Variables de Sesion:
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        _VariablesRF.IDUsuario = User.Identity.Name
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/Lorsanix/Radio/ra_Index.aspx")
    End Sub

    ''' <summary>
    ''' Same clearing and redirect as _MenuPrincipal, used when FormaActual is "Menu".
    ''' </summary>
    Private Sub _goBack()
        ' Elimina Variables de Sesion:
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        _VariablesRF.IDUsuario = User.Identity.Name
        _VariablesRF.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Response.Redirect("/LORSANIX/Radio/ra_Index.aspx")

    End Sub


    ''' <summary>
    ''' Hides all six panels; ActivaForma calls it first so at most one panel is visible.
    ''' </summary>
    Private Sub _Oculta()
        frmSolicitaConjunto.Visible = False
        frmSolicitaCantidad.Visible = False
        frmMuestraMensaje.Visible = False
        frmMotivoCalidad.Visible = False
        frmEstadoCalidad.Visible = False
        frmConfirmaCambio.Visible = False

    End Sub
    ''' <summary>
    ''' Fills the summary labels from the keys written by _validaPallet. lblCantidad keeps this text
    ''' across the postback and becomes the upper limit in cmdAceptarCantidad.
    ''' </summary>
    Private Sub _solicitaCantidad()
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class

        lblConjunto.Text = _VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto")
        lblProducto.Text = _VariablesRF.ObtieneValor(User.Identity.Name, "Producto")
        lblCantidad.Text = _VariablesRF.ObtieneValor(User.Identity.Name, "CantidadConjunto")
        lblEstadoCalidad.Text = _VariablesRF.ObtieneValor(User.Identity.Name, "EstadoCalidad")

        frmSolicitaCantidad.Visible = True

        ' Destruye Objeto:
        _VariablesRF = Nothing

    End Sub
    ''' <summary>
    ''' Binds the list of quality states; the IDEstadoCalidad key is set when the user picks one,
    ''' through dlEstadoCalidad_ItemCommand. On a lookup error the message panel is shown instead.
    ''' </summary>
    Private Sub _EstadoCalidad()
        Dim _EntidadABCStr As EntidadABCStr_Class = New EntidadABCStr_Class(EntidadABCStr_Class.Entidad.EstadoCalidad)

        Dim ds As DataSet = _EntidadABCStr.Selecciona(EntidadABCStr_Class.TipoConsulta.SeleccionRF)

        If _EntidadABCStr.Err Then
            Me.lblMensaje.Text = _EntidadABCStr.ErrorStr
            ActivaForma("frmMuestraMensaje")
        Else
            Me.dlEstadoCalidad.DataSource = ds
            Me.dlEstadoCalidad.DataBind()
            frmEstadoCalidad.Visible = True
        End If

        _EntidadABCStr = Nothing ' Destruye objeto

        ' The data set is bound before it is disposed, so the list items are already built.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Binds the reasons list straight from the MotivoControlCalidad table; picking one fires
    ''' dlMotivoCalidad_ItemCommand.
    ''' </summary>
    Private Sub _MotivoCalidad()
        ' ===================================================================================
        ' Objetivo: Funcion utiliza BD y no Clases 
        ' ===================================================================================
        Dim _DBNew As New DBNew_Class
        Dim _strSQL As String = ""
        Dim ds As DataSet

        ' Forma strSQL
        _strSQL = "SELECT IDMotivoControlCalidad, Nombre FROM  MotivoControlCalidad "
        ' Leaves out reasons whose id is zero or negative.
        _strSQL = _strSQL & "  WHERE IDMotivoControlCalidad > 0"

        ' Obtiene consulta
        ds = _DBNew.ObtienConsulta(_strSQL)

        Me.dlMotivoCalidad.DataSource = ds
        Me.dlMotivoCalidad.DataBind()
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If

        frmMotivoCalidad.Visible = True
    End Sub
    ''' <summary>
    ''' Builds the confirmation question from the stored state, quantity and pallet, for example
    ''' "¿Desea cambiar al estado Q la cantidad de 4 del pallet X ?".
    ''' </summary>
    Private Sub _ConfirmaCambio()
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        lblConfirmaCambio.Text = "¿Desea cambiar al estado " & _VariablesRF.ObtieneValor(User.Identity.Name, "IDEstadoCalidad") & " la cantidad de " & _VariablesRF.ObtieneValor(User.Identity.Name, "Cantidad") & " del pallet " & _VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto") & " ?"

        frmConfirmaCambio.Visible = True
        ' Destruye Objeto:
        _VariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Central panel switch. Because it hides everything first, an unknown name leaves no panel
    ''' visible. "frmMenu" clears the user's keys and redirects instead of showing a panel.
    ''' </summary>
    Private Sub ActivaForma(ByVal _forma As String)
        ' ===========================================================================
        ' Objetivo: Maneja las formas que se muestran en pagina 
        ' ===========================================================================
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class

        _Oculta()

        Select Case _forma
            Case "frmSolicitaConjunto"
                SetFocus(txtConjunto)
                frmSolicitaConjunto.Visible = True
            Case "frmSolicitaCantidad"
                _solicitaCantidad()
            Case "frmMuestraMensaje"
                frmMuestraMensaje.Visible = True
            Case "frmMotivoCalidad"
                _MotivoCalidad()
            Case "frmEstadoCalidad"
                _EstadoCalidad()
            Case "frmConfirmaCambio"
                _ConfirmaCambio()
            Case "frmMenu"
                _MenuPrincipal()
        End Select


    End Sub
    ''' <summary>
    ''' Load runs before the button and list events on every request. It resets the visible panel to
    ''' pallet entry, and the event handler that follows then switches to the panel it needs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' =========================================================================
        ' Objetivo: Procedimiento que usa pagina al momento de levantar formulario
        ' =========================================================================

        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class

        '---------------------------------------------
        _VariablesRF.Escribe(User.Identity.Name, "URL", _URLActual)
        '---------------------------------------------
        ActivaForma("frmSolicitaConjunto")
    End Sub

    Private Sub cmdAceptarConjunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarConjunto.Click
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class

        ' With an empty pallet box nothing changes, and the pallet-entry panel set by Page_Load
        ' stays visible.
        If Not Me.txtConjunto.Text = Nothing Then

            If _validaPallet() Then
                ActivaForma("frmSolicitaCantidad")
            Else
                ' After a failed lookup, OK on the message panel goes back to pallet entry.
                _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
                ActivaForma("frmMuestraMensaje")
            End If
        End If
        ' Destruye Objetos 
        _VariablesRF = Nothing
    End Sub

    Private Sub cmdAceptarMensaje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarMensaje.Click
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        Dim _Val As String

        ' Reads the URL key that Page_Load writes on every request before this handler runs.
        _Val = _VariablesRF.ObtieneValor(User.Identity.Name, "URL")
        If _Val = _URLActual Then
            ' Loads FormaActual through SeleccionaProceso and Valor rather than ObtieneValor;
            ' "Menu" leaves the page, and any other value is passed to ActivaForma.
            _VariablesRF.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _VariablesRF.Valor = "Menu" Then
                _goBack()
            Else
                ActivaForma(_VariablesRF.Valor)
            End If
        Else
            Response.Redirect(_Val)
        End If
        _VariablesRF = Nothing

    End Sub
    Private Sub cmdCancelarConjunto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarConjunto.Click
        ActivaForma("frmMenu")
    End Sub

    Private Sub cmdCancelarCantidad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarCantidad.Click
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        ' Each Cancel handler writes the previous step to FormaActual and shows it by reading the
        ' key back, so FormaActual tracks the panel now shown.
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaConjunto")
        ActivaForma(_VariablesRF.ObtieneValor(User.Identity.Name, "FormaActual"))

        ' Destruye Objetos 
        _VariablesRF = Nothing

    End Sub

    Private Sub cmdAceptarCantidad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarCantidad.Click
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        ' Set first so that every validation message returns here on OK.
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
        ' Checks run in order: numeric, not above the pallet quantity, then above zero. With a
        ' pallet of 10, "12" fails the second check, "0" fails the third, and "4" is stored as
        ' Cantidad and leads to state selection.
        If IsNumeric(txtCantidad.Text) Then
            If CDbl(txtCantidad.Text) <= CDbl(Me.lblCantidad.Text) Then
                If CDbl(txtCantidad.Text) > 0 Then
                    _VariablesRF.Escribe(User.Identity.Name, "Cantidad", txtCantidad.Text)
                    ActivaForma("frmEstadoCalidad")
                Else
                    lblMensaje.Text = "Cantidad no puede ser menor 0"
                    ActivaForma("frmMuestraMensaje")
                End If
            Else
                lblMensaje.Text = "Cantidad no puede ser mayor a la cantidad que contiene el pallet"
                ActivaForma("frmMuestraMensaje")
            End If
        Else
            lblMensaje.Text = "Cantidad no valida"
            ActivaForma("frmMuestraMensaje")
        End If

        ' Destruye Objetos 
        _VariablesRF = Nothing
    End Sub

    Private Sub cmdCancelarEstadoCalidad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarEstadoCalidad.Click
        Dim _VariablesRF As New VariablesRF_Class
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmSolicitaCantidad")
        ActivaForma(_VariablesRF.ObtieneValor(User.Identity.Name, "FormaActual"))

        _VariablesRF = Nothing

    End Sub

    Private Sub cmdCancelarMotivoCalidad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarMotivoCalidad.Click
        Dim _VariablesRF As New VariablesRF_Class
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmEstadoCalidad")
        ActivaForma(_VariablesRF.ObtieneValor(User.Identity.Name, "FormaActual"))

        _VariablesRF = Nothing
    End Sub

    Private Sub cmdCancelarConfirma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelarConfirma.Click
        Dim _VariablesRF As New VariablesRF_Class
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmMotivoCalidad")
        ActivaForma(_VariablesRF.ObtieneValor(User.Identity.Name, "FormaActual"))

        _VariablesRF = Nothing
    End Sub

    Private Sub dlEstadoCalidad_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlEstadoCalidad.ItemCommand

        Dim _VariablesRF As New VariablesRF_Class
        ' CommandArgument of the chosen row becomes the IDEstadoCalidad that Calidad applies and
        ' that _ConfirmaCambio displays.
        _VariablesRF.Escribe(User.Identity.Name, "IDEstadoCalidad", e.CommandArgument)
        ActivaForma("frmMotivoCalidad")

    End Sub

    Private Sub dlMotivoCalidad_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataListCommandEventArgs) Handles dlMotivoCalidad.ItemCommand
        Dim _VariablesRF As New VariablesRF_Class
        ' Stored as text here; Calidad converts it to Integer when it reads it back.
        _VariablesRF.Escribe(User.Identity.Name, "IDMotivoControlCalidad", e.CommandArgument)
        ActivaForma("frmConfirmaCambio")
    End Sub
    Private Sub cmdAceptarConfirma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptarConfirma.Click
        Dim _VariablesRF As VariablesRF_Class = New VariablesRF_Class
        ' On a failed check, OK on the message panel returns to this confirmation.
        _VariablesRF.Escribe(User.Identity.Name, "FormaActual", "frmConfirmaCambio")
        Dim BanderaAviso As Boolean

        'Revisa documentos de control de Calidad
        Dim BanderaRevisa As Boolean = RevisaCalidad(_VariablesRF.ObtieneValor(User.Identity.Name, "IDConjunto"), _VariablesRF.ObtieneValor(User.Identity.Name, "Cantidad"), BanderaAviso)
        ' Only a failed check stops the flow; either value of BanderaAviso leads to
        ' RecorreCalidad.
        If Not BanderaRevisa Then
            ActivaForma("frmMuestraMensaje")
        ElseIf BanderaAviso Then
            Me.RecorreCalidad()
        Else
            Me.RecorreCalidad()
        End If

        _VariablesRF = Nothing

    End Sub

End Class
