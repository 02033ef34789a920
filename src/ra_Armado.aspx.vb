' Runs a multi-screen mobile workflow in which a user picks a product, lists its armado records,
' adds, modifies or deletes one, and links or unlinks origenes to an armado. Progress lives in
' per-user variables kept through VariablesRF_Class, chiefly FormaActual (the screen that should
' be showing), URL, IDProducto, IDArmado, IDOrigen and Existe. Most button handlers check the
' screen with _ValidaForma, run the Valida and data methods on the business classes, then route
' through _ActivaForma, whose screen builders record the new FormaActual. Failures put a message
' in lblErrorMsg and show frmError, whose Aceptar resumes the stored screen.
Imports System.Web.UI.MobileControls

''' <summary>
''' Each screen is one mobile Form on this page and only the one assigned to ActiveForm is rendered,
''' so moving between screens stays on this page apart from the menu, no-access, stored-URL and
''' timeout redirects.
''' </summary>
Public Class ra_Armado
    Inherits System.Web.UI.MobileControls.MobilePage

#Region " Web Form Designer Generated Code "

    'Llamada requerida por el Diseñador de Web Forms ASP.NET.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms ASP.NET requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Walks the Request.Params keys in collection order and concatenates, with no separator, every
    ''' key that begins with "_ctl". It stops after the last key or right after reading
    ''' "ASP.NET_SessionId", so later keys are ignored. Example: keys "_ctl0:a", "x", "_ctl1",
    ''' "ASP.NET_SessionId", "_ctl2" give "_ctl0:a_ctl1".
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim i As Double
        Dim llave As String
        Dim strCadenaParametros As String

        i = 0
        Do
            llave = Me.Page.Request.Params.Keys(CInt(i))
            ' InStr is 1-based, so a result of 1 means the key starts with "_ctl"; a key that
            ' contains it further in returns a larger position and is skipped.
            If InStr(llave, "_ctl") = 1 Then
                strCadenaParametros = strCadenaParametros + llave
            End If
            i = i + 1
        Loop Until i >= Me.Page.Request.Params.Count Or llave = "ASP.NET_SessionId"

        cadenaDeFlujo = strCadenaParametros

    End Function

#End Region

    ''' <summary>
    ''' Created anew in every Page_Load, postbacks included, because the ShowCommands handlers add
    ''' these instances to their lists. The first constructor argument is the name the list handlers
    ''' compare with e.CommandName, so cmdElimArmados and cmdSelArmadoOrigenesVista share "Eliminar"
    ''' and are told apart only by the list that raised the event.
    ''' </summary>
    Public cmdSelProductosVista, cmdAgregArmados, cmdModifArmados, cmdElimArmados, cmdOrigenArmados As ObjectListCommand
    Public cmdSelOrigenesVista, cmdSelArmadoOrigenesVista As ObjectListCommand

#Region " DAS "


    ''' <summary>
    ''' Loads the origen links of the IDArmado stored for this user into olArmadoOrigenVista.
    ''' Returns True only when at least one row was found and bound; a missing IDBodega variable, a
    ''' data error, an exception or zero rows leave False with the reason in lblErrorMsg, which the
    ''' caller then shows on frmError.
    ''' </summary>
    Private Function _CargaArmadosOrigen() As Boolean
        Dim olguide As ObjectList = CType(PanelSeleccionArmadoOrigenVista.Content.FindControl("olArmadoOrigenVista"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim dsArmadoOrigen As DataSet
        Dim lngIDArmado As Long

        ' IDBodega is only a precondition in this method: its value is not used, but when it
        ' cannot be read or is blank nothing is loaded.
        oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        ' In VB a String compared with Nothing also matches an empty string, so a blank stored
        ' value takes the Else branch just like a missing one; And evaluates both operands.
        If Not oVariablesRF.Err And oVariablesRF.Valor <> Nothing Then
            ' This conversion sits before the Try, so a stored IDArmado that is not numeric raises
            ' an exception that this method does not catch.
            lngIDArmado = CLng(Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArmado")))
            oArmadoOrigen.IDArmado = CInt(lngIDArmado)
            Try
                ' PorArmado selects the links by the IDArmado just assigned. Failures reported
                ' through Err take their text from ErrorStr; the Catch covers exceptions thrown by
                ' the call itself or by reading Tables(0).
                dsArmadoOrigen = oArmadoOrigen.Selecciona(LORSANIX.ArmadoOrigen_Class.TipoConsulta.PorArmado)
                If Not oArmadoOrigen.Err Then
                    If dsArmadoOrigen.Tables(0).Rows.Count > 0 Then
                        olguide.DataSource = dsArmadoOrigen
                        olguide.DataBind()
                        _CargaArmadosOrigen = True
                    Else
                        lblError.Text = "El armado no tiene origen asociado"
                    End If
                Else
                    lblError.Text = oArmadoOrigen.ErrorStr
                End If
            Catch ex As Exception
                lblError.Text = ex.Message
                ' Stop only breaks into an attached debugger; without one, the message already
                ' placed in lblErrorMsg is the whole effect.
                If System.Diagnostics.Debugger.IsAttached Then Stop
            End Try
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        oArmadoOrigen = Nothing
        oVariablesRF = Nothing
        ' The DataSet is disposed only after DataBind has run, and is still Nothing when the
        ' precondition failed or Selecciona threw before returning.
        If dsArmadoOrigen IsNot Nothing Then
            dsArmadoOrigen.Dispose()
            dsArmadoOrigen = Nothing
        End If

        Return _CargaArmadosOrigen
    End Function


    ''' <summary>
    ''' Same pattern as _CargaArmadosOrigen, but lists the armado rows of the stored IDCompania and
    ''' IDProducto in olArmados; zero rows give the message that the product has no armado and a
    ''' False result.
    ''' </summary>
    Private Function _CargaArmados() As Boolean
        Dim olguide As ObjectList = CType(PanelSeleccionArmadoVista.Content.FindControl("olArmados"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim dsArmado As DataSet
        Dim lngIDCompania As Long
        Dim strIDProducto As String

        oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not oVariablesRF.Err And oVariablesRF.Valor <> Nothing Then
            ' IDCompania and IDProducto are written by _ValidaProducto, so this loader only finds
            ' data once a product has been validated earlier in the user's flow.
            lngIDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
            strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
            oArmado.IDCompania = CInt(lngIDCompania)
            oArmado.IDProducto = strIDProducto
            Try
                dsArmado = oArmado.Selecciona(LORSANIX.Armado_Class.TipoConsulta.PorProducto)
                If Not oArmado.Err Then
                    If dsArmado.Tables(0).Rows.Count > 0 Then
                        olguide.DataSource = dsArmado
                        olguide.DataBind()
                        _CargaArmados = True
                    Else
                        lblError.Text = "El producto no tiene armado"
                    End If
                Else
                    lblError.Text = oArmado.ErrorStr
                End If
            Catch ex As Exception
                lblError.Text = ex.Message
                If System.Diagnostics.Debugger.IsAttached Then Stop
            End Try
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        oArmado = Nothing
        oVariablesRF = Nothing
        If dsArmado IsNot Nothing Then
            dsArmado.Dispose()
            dsArmado = Nothing
        End If

        Return _CargaArmados
    End Function

    ''' <summary>
    ''' Searches origenes by the trimmed text of txtNombreOrigen through SeleccionaBuscaRF and binds
    ''' the matches to olOrigenesVista. Unlike the two loaders above it has no IDBodega
    ''' precondition; an empty result gives False with a not-found message.
    ''' </summary>
    Private Function _CargaOrigenes() As Boolean
        Dim txtNombre As TextBox = CType(PanelBuscaOrigen.Content.FindControl("txtNombreOrigen"), TextBox)
        Dim olguide As ObjectList = CType(PanelSeleccionOrigenVista.Content.FindControl("olOrigenesVista"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oOrigen As New Origen_Class
        Dim dsOrigen As DataSet

        oOrigen.ValorBusca = Trim(txtNombre.Text)
        Try
            dsOrigen = oOrigen.SeleccionaBuscaRF()
            If Not oOrigen.Err Then
                If dsOrigen.Tables(0).Rows.Count > 0 Then
                    olguide.DataSource = dsOrigen
                    olguide.DataBind()
                    _CargaOrigenes = True
                Else
                    lblError.Text = "No existen origenes con el nombre indicado"
                End If
            Else
                lblError.Text = oOrigen.ErrorStr
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End Try
        oOrigen = Nothing
        If dsOrigen IsNot Nothing Then
            dsOrigen.Dispose()
            dsOrigen = Nothing
        End If

        Return _CargaOrigenes
    End Function

    ''' <summary>
    ''' Searches products of the company in Session("Cia") by the trimmed txtNombreProducto text and
    ''' binds them to olProductosVista. The company comes from the session rather than the stored
    ''' IDCompania, which is only written once a product has been validated.
    ''' </summary>
    Private Function _CargaProductos() As Boolean
        Dim txtNombre As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim olguide As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oProducto As New Producto_Class
        Dim dsProducto As DataSet
        Dim lngIDCompania As Long

        ' CLng of a missing session value yields 0, so without Cia the search runs for company 0.
        lngIDCompania = CLng(Me.Session("Cia"))
        oProducto.IDCompania = lngIDCompania
        oProducto.ValorBusca = Trim(txtNombre.Text)
        Try
            dsProducto = oProducto.SeleccionaBuscaRF()
            If Not oProducto.Err Then
                If dsProducto.Tables(0).Rows.Count > 0 Then
                    olguide.DataSource = dsProducto
                    olguide.DataBind()
                    _CargaProductos = True
                Else
                    lblError.Text = "No existen productos con el nombre indicado"
                End If
            Else
                lblError.Text = oProducto.ErrorStr
            End If
        Catch ex As Exception
            lblError.Text = ex.Message
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End Try
        oProducto = Nothing
        If dsProducto IsNot Nothing Then
            dsProducto.Dispose()
            dsProducto = Nothing
        End If

        Return _CargaProductos
    End Function

    ''' <summary>
    ''' Deletes one armado-origen link. Its keys come from controls on frmSeleccionOrigen, not from
    ''' stored variables: olArmadoOrigenVista_command fills lblIDArmadoAOO and txtOrigenID from the
    ''' chosen row immediately before calling it. Returns True when Elimina reports no error,
    ''' otherwise False with ErrorStr in lblErrorMsg.
    ''' </summary>
    Private Function _EliminaArmadoOrigen() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtOrigenID As TextBox = CType(PanelSeleccionOrigen.Content.FindControl("txtOrigenID"), TextBox)
        Dim lblIDArmado As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblIDArmadoAOO"), Label)

        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long
        Dim strIDOrigen As String
        Dim _EliminaArmado As Boolean = False

        ' The label must hold the bare id here; _ActivafrmSeleccionOrigen writes display text such
        ' as "Armado: 7" into the same label, which CLng cannot convert, so the caller overwrites
        ' it first.
        lngIDArmado = CLng(lblIDArmado.Text)
        strIDOrigen = Trim(txtOrigenID.Text)
        oArmadoOrigen.IDArmado = CInt(lngIDArmado)
        oArmadoOrigen.IDOrigen = strIDOrigen
        oArmadoOrigen.Elimina()
        If Not oArmadoOrigen.Err Then
            _EliminaArmado = True
        Else
            lblError.Text = oArmadoOrigen.ErrorStr
        End If
        oArmadoOrigen = Nothing

        Return _EliminaArmado
    End Function

    ''' <summary>
    ''' Deletes every origen link of the stored IDArmado in one call using
    ''' TipoEliminacion.PorArmado; cmdAceptaAvisoElimina_Click runs it before _EliminaArmado so the
    ''' links are gone before the armado itself is removed.
    ''' </summary>
    Private Function _EliminaArmadoOrigenPorArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long

        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        oArmadoOrigen.IDArmado = CInt(lngIDArmado)
        oArmadoOrigen.Elimina(LORSANIX.ArmadoOrigen_Class.TipoEliminacion.PorArmado)
        If Not oArmadoOrigen.Err Then
            _EliminaArmadoOrigenPorArmado = True
        Else
            lblError.Text = oArmadoOrigen.ErrorStr
        End If
        oArmadoOrigen = Nothing

        Return _EliminaArmadoOrigenPorArmado
    End Function

    ''' <summary>
    ''' Deletes the armado whose id is stored as IDArmado. It is reached from _RevisaArmadoOrigen
    ''' when the armado has no links, and from cmdAceptaAvisoElimina_Click after the links were
    ''' deleted.
    ''' </summary>
    Private Function _EliminaArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long

        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        oArmado.IDArmado = CInt(lngIDArmado)
        oArmado.Elimina()
        If Not oArmado.Err Then
            _EliminaArmado = True
        Else
            lblError.Text = oArmado.ErrorStr
        End If
        oArmado = Nothing

        Return _EliminaArmado
    End Function

    ''' <summary>
    ''' Decides how a delete confirmed on frmEliminaArmado proceeds by counting the stored armado's
    ''' origen links. With no links it deletes the armado at once and returns to
    ''' frmSeleccionProducto; with links it deletes nothing and moves to frmAvisoElimina for a
    ''' second confirmation, still returning True because that move is a normal outcome. False means
    ''' the count or the delete failed, and the caller then shows frmError.
    ''' </summary>
    Private Function _RevisaArmadoOrigen() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long
        Dim dblCuenta As Double

        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        oArmadoOrigen.IDArmado = CInt(lngIDArmado)
        dblCuenta = oArmadoOrigen.CuentaPorCondicion(LORSANIX.ArmadoOrigen_Class.OpcionCuenta.CuentaPorArmado)
        If Not oArmadoOrigen.Err Then
            If dblCuenta = 0 Then
                _RevisaArmadoOrigen = _EliminaArmado()
                If _RevisaArmadoOrigen = True Then
                    oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmSeleccionProducto")
                End If
            Else
                _RevisaArmadoOrigen = True
                ' _ActivafrmAvisoElimina does not record FormaActual itself, so this write is what
                ' lets cmdAceptaAvisoElimina_Click and cmdCancelaAvisoElimina_Click pass
                ' _ValidaForma on the next postback.
                oVariablesRF.Escribe(strUsuario, "FormaActual", "frmAvisoElimina")
                _ActivaForma("frmAvisoElimina")
            End If
        Else
            lblError.Text = oArmadoOrigen.ErrorStr
        End If
        oArmadoOrigen = Nothing
        oVariablesRF = Nothing

        Return _RevisaArmadoOrigen
    End Function

    ''' <summary>
    ''' Updates the stored IDArmado with the three values typed on frmArmado. cmdAceptaArmado_Click
    ''' calls it only after the three field validators and _ValidaAgregaModifica passed and Existe
    ''' was SI. Company and product come from the stored variables, and the same IDBodega
    ''' precondition as the loaders applies.
    ''' </summary>
    Private Function _ModificaArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadxCaja"), TextBox)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long
        Dim lngIDCompania As Long
        Dim strIDProducto As String

        oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        If Not oVariablesRF.Err And oVariablesRF.Valor <> Nothing Then
            lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
            lngIDCompania = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDCompania"))
            strIDProducto = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDProducto"))

            oArmado.IDArmado = CInt(lngIDArmado)
            oArmado.IDCompania = CInt(lngIDCompania)
            oArmado.IDProducto = strIDProducto

            ' Only CajaXConjunto, UnidadXCaja and CamaConjunto come from the form; IDUnidadTiempo
            ' and all container measures and load times are sent as 0.
            oArmado.IDUnidadTiempo = 0
            ' The text was already checked by the validators, but CInt rounds half to even, so a
            ' box holding "2.5" is sent as 2 and "3.5" as 4; UnidadXCaja keeps its decimals
            ' through CDbl.
            oArmado.CajaXConjunto = CInt(txtCajaxPallet.Text)
            oArmado.UnidadXCaja = CDbl(txtUnidadxCaja.Text)
            oArmado.CamaConjunto = CInt(txtCamaPallet.Text)
            oArmado.PesoContenedor = 0
            oArmado.LargoContenedor = 0
            oArmado.AnchoContenedor = 0
            oArmado.AltoContenedor = 0
            oArmado.VolumenContenedor = 0
            oArmado.TiempoCarga = 0
            oArmado.TiempoDescarga = 0
            oArmado.Modifica()
            If Not oArmado.Err Then
                _ModificaArmado = True
            Else
                lblError.Text = oArmado.ErrorStr
            End If
        Else
            lblError.Text = "Falta valor de bodega en la cual esta firmado"
        End If
        oArmado = Nothing
        oVariablesRF = Nothing

        Return _ModificaArmado
    End Function

    ''' <summary>
    ''' Inserts the link between the stored IDArmado and the IDOrigen that _ValidaOrigen stored;
    ''' cmdAceptaArmadoOrigen_Click runs _ValidaArmadoOrigen first so the same pair is not inserted
    ''' twice.
    ''' </summary>
    Private Function _AgregaArmadoOrigen() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim lngIDArmado As Long
        Dim strIDOrigen As String

        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        strIDOrigen = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDOrigen"))
        oArmadoOrigen.IDArmado = CInt(lngIDArmado)
        oArmadoOrigen.IDOrigen = strIDOrigen
        oArmadoOrigen.Agrega()
        If Not oArmadoOrigen.Err Then
            _AgregaArmadoOrigen = True
        Else
            lblError.Text = oArmadoOrigen.ErrorStr
        End If
        oArmadoOrigen = Nothing

        Return _AgregaArmadoOrigen
    End Function

    ''' <summary>
    ''' Inserts a new armado for the stored company and product. Unlike _ModificaArmado it reads the
    ''' three values from the variables the field validators just wrote, not from the text boxes,
    ''' and derives the new id itself from Maximo.
    ''' </summary>
    Private Function _AgregaArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim lngIDCompania As Long
        Dim strIDProducto As String
        Dim lngIDArmado As Long

        lngIDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        ' The new id is Maximo plus one: if Maximo returns 41 the armado is inserted as 42. When
        ' Maximo reports an error nothing is inserted and its ErrorStr is shown.
        lngIDArmado = oArmado.Maximo
        If Not oArmado.Err Then
            oArmado.IDArmado = CInt(lngIDArmado + 1)
            oArmado.IDCompania = CInt(lngIDCompania)
            oArmado.IDProducto = strIDProducto
            oArmado.IDUnidadTiempo = 0
            ' CajaxPallet and CamaPallet were stored by _ValidaCajaxPallet and _ValidaCamaPallet
            ' after CInt, so these reads get back the already rounded integers.
            oArmado.CajaXConjunto = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CajaxPallet"))
            oArmado.UnidadXCaja = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja"))
            oArmado.CamaConjunto = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CamaPallet"))
            oArmado.PesoContenedor = 0
            oArmado.LargoContenedor = 0
            oArmado.AnchoContenedor = 0
            oArmado.AltoContenedor = 0
            oArmado.VolumenContenedor = 0
            oArmado.TiempoCarga = 0
            oArmado.TiempoDescarga = 0
            oArmado.Agrega()
            If Not oArmado.Err Then
                _AgregaArmado = True
            Else
                lblError.Text = oArmado.ErrorStr
            End If
        Else
            lblError.Text = oArmado.ErrorStr
        End If
        oArmado = Nothing
        oVariablesRF = Nothing

        Return _AgregaArmado
    End Function

    ''' <summary>
    ''' Looks up the existing setup by product, cases per pallet and units per case; of setups that
    ''' differ only in layers, the one with the layers of the text box is taken. On success it marks
    ''' "Existe" as SI and stores the found id and values. frmArmado, frmSeleccionOrigen and
    ''' frmEliminaArmado later read these stored values.
    ''' </summary>
    Private Function _ObtieneArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadxCaja"), TextBox)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim lngIDCompania As Long
        Dim strIDProducto As String
        Dim lngCajaXPallet As Integer
        Dim lngUnidadXCaja As Double

        lngIDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        oArmado.IDCompania = CInt(lngIDCompania)
        oArmado.IDProducto = strIDProducto
        ' Both boxes must be non-blank before any lookup; caja x pallet is checked first, and each
        ' missing value gives its own message and a False result.
        If Trim(txtCajaxPallet.Text) <> Nothing Then
            If Trim(txtUnidadxCaja.Text) <> Nothing Then
                lngCajaXPallet = CInt(txtCajaxPallet.Text)
                lngUnidadXCaja = CDbl(txtUnidadxCaja.Text)
                oArmado.CajaXConjunto = lngCajaXPallet
                oArmado.UnidadXCaja = lngUnidadXCaja
                ' After SeleccionaProceso the object's CamaConjunto is compared with the
                ' CamaPallet box to see whether a row with different layers was meant.
                oArmado.SeleccionaProceso(LORSANIX.Armado_Class.TipoConsulta.PresentacionXUxCyCxC)
                If Not oArmado.Err AndAlso oArmado.CamaConjunto <> CInt(txtCamaPallet.Text) Then
                    ' Each matching row overwrites IDArmado, so the last one wins; when no row has
                    ' that CamaConjunto the loop leaves IDArmado unchanged. Example: rows with
                    ' CamaConjunto 5 and 6 share the other two values, the first lookup gave 5 and
                    ' the box says 6, so the id of the 6 row is reloaded by key below.
                    For Each Fila As DataRow In oArmado.Selecciona(LORSANIX.Armado_Class.TipoConsulta.PresentacionXUxCyCxC).Tables(0).Select("CamaConjunto = " & CInt(txtCamaPallet.Text))
                        oArmado.IDArmado = CInt(Fila.Item("IDArmado"))
                    Next
                    oArmado.SeleccionaProceso(LORSANIX.Armado_Class.TipoConsulta.PorLlave)
                End If
                If Not oArmado.Err Then
                    _ObtieneArmado = True
                    ' Existe = SI is what makes cmdAceptaArmado_Click later choose _ModificaArmado
                    ' over _AgregaArmado; it overwrites the value _ValidaArmado stored just
                    ' before.
                    oVariablesRF.Escribe(Me.User.Identity.Name, "Existe", "SI")
                    oVariablesRF.Escribe(Me.User.Identity.Name, "IDArmado", oArmado.IDArmado.ToString)
                    oVariablesRF.Escribe(Me.User.Identity.Name, "CajaXPallet", oArmado.CajaXConjunto.ToString)
                    oVariablesRF.Escribe(Me.User.Identity.Name, "UnidadXCaja", oArmado.UnidadXCaja.ToString)
                    oVariablesRF.Escribe(Me.User.Identity.Name, "CamaPallet", oArmado.CamaConjunto.ToString)
                Else
                    lblError.Text = oArmado.ErrorStr
                End If
            Else
                lblError.Text = "Falta unidad x caja"
            End If
        Else
            lblError.Text = "Falta caja x pallet"
        End If
        oArmado = Nothing
        oVariablesRF = Nothing

        Return _ObtieneArmado
    End Function


#End Region

#Region " Validaciones "


    ''' <summary>
    ''' Duplicate check before _AgregaArmadoOrigen: counts links with the stored IDArmado and
    ''' IDOrigen by key and returns True only for a count of 0. Example: armado 12 already linked to
    ''' origen "A1" gives a count of 1, so the result is False with a message naming 12 and A1.
    ''' </summary>
    Private Function _ValidaArmadoOrigen() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmadoOrigen As New ArmadoOrigen_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim lngIDArmado As Long
        Dim strIDOrigen As String
        Dim dblCuenta As Double

        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        strIDOrigen = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDOrigen"))
        oArmadoOrigen.IDArmado = CInt(lngIDArmado)
        oArmadoOrigen.IDOrigen = strIDOrigen

        dblCuenta = oArmadoOrigen.CuentaPorCondicion(LORSANIX.ArmadoOrigen_Class.OpcionCuenta.CuentaPorLlave)
        If Not oArmadoOrigen.Err Then
            If dblCuenta = 0 Then
                _ValidaArmadoOrigen = True
            Else
                lblError.Text = "No se puede agregar el armado origen porque ya existe para el armado " + lngIDArmado.ToString + " el origen " + strIDOrigen
            End If
        Else
            lblError.Text = oArmadoOrigen.ErrorStr
        End If
        oArmadoOrigen = Nothing

        Return _ValidaArmadoOrigen
    End Function

    ''' <summary>
    ''' Loads the origen typed in txtOrigenID, whether entered by the user or copied by
    ''' olOrigenesVista_command, and when it exists stores IDOrigen and NombreOrigen for
    ''' frmArmadoOrigen and _AgregaArmadoOrigen. A blank box fails before any lookup.
    ''' </summary>
    Private Function _ValidaOrigen() As Boolean
        Dim txtOrigenID As TextBox = CType(PanelSeleccionOrigen.Content.FindControl("txtOrigenID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oOrigen As New Origen_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim strIDOrigen As String
        Dim nmKey As String

        If Trim(txtOrigenID.Text) <> Nothing Then
            strIDOrigen = Trim(txtOrigenID.Text)
            oOrigen.IDOrigen = strIDOrigen
            oOrigen.SeleccionaProceso()
            If Not oOrigen.Err Then
                _ValidaOrigen = True
                ' The stored IDOrigen is the one the loaded object reports, not the raw box text.
                oVariablesRF.Escribe(strUsuario, "IDOrigen", oOrigen.IDOrigen)
                oVariablesRF.Escribe(strUsuario, "NombreOrigen", oOrigen.Nombre)
            Else
                lblError.Text = oOrigen.ErrorStr
            End If
        Else
            lblError.Text = "Falta el Origen"
        End If
        oOrigen = Nothing
        oVariablesRF = Nothing

        Return _ValidaOrigen
    End Function

    ''' <summary>
    ''' Duplicate check for a setup. The first count runs with CajaXConjunto and UnidadXCaja set;
    ''' zero means no clash. Otherwise CamaConjunto is also set and the count repeats. The setup is
    ''' rejected only when this second count is non-zero as well, unless its one match is the stored
    ''' setup being modified with the same values.
    ''' </summary>
    Private Function _ValidaAgregaModifica() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadxCaja"), TextBox)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim lngIDCompania As Long
        Dim strIDProducto As String
        Dim lngCajaxPallet As Integer
        Dim lngUnidadxCaja As Double
        Dim lngCamaXPallet As Integer
        Dim dblCuenta As Double

        lngIDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        strIDProducto = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDProducto"))
        ' These conversions assume the three field validators already accepted the boxes, which
        ' cmdAceptaArmado_Click ensures by calling them first.
        lngCajaxPallet = CInt(Trim(txtCajaxPallet.Text))
        lngUnidadxCaja = CDbl(Trim(txtUnidadxCaja.Text))
        lngCamaXPallet = CInt(Trim(txtCamaPallet.Text))
        oArmado.IDCompania = CInt(lngIDCompania)
        oArmado.IDProducto = strIDProducto
        oArmado.CajaXConjunto = lngCajaxPallet
        oArmado.UnidadXCaja = lngUnidadxCaja
        dblCuenta = oArmado.CuentaPorCondicion(LORSANIX.Armado_Class.OpcionCuenta.CuentaPorArmadoProducto)
        If Not oArmado.Err Then
            If dblCuenta = 0 Then
                _ValidaAgregaModifica = True
            Else
                oArmado.CamaConjunto = lngCamaXPallet
                dblCuenta = oArmado.CuentaPorCondicion(LORSANIX.Armado_Class.OpcionCuenta.CuentaPorArmadoProducto)
                If Not oArmado.Err Then
                    If dblCuenta = 0 Then
                        _ValidaAgregaModifica = True
                    ElseIf dblCuenta = 1 AndAlso _EsMismoArmado(lngCajaxPallet, lngUnidadxCaja, lngCamaXPallet) Then
                        _ValidaAgregaModifica = True
                    Else
                        lblError.Text = "No se puede agregar el armado porque ya existe para el producto " + strIDProducto + " con los valores cajaxpallet= " + _
                        lngCajaxPallet.ToString + " unidadxcaja= " + lngUnidadxCaja.ToString + " camaxpallet= " + lngCamaXPallet.ToString
                    End If
                Else
                    lblError.Text = oArmado.ErrorStr
                End If
            End If
        Else
            lblError.Text = oArmado.ErrorStr
        End If
        oArmado = Nothing

        Return _ValidaAgregaModifica
    End Function

    ''' <summary>
    ''' True only when Existe is SI and the stored IDArmado, reloaded by key, holds exactly the
    ''' three given values; Existe NO, a lookup error or any differing value leaves the default
    ''' False. UnidadXCaja is compared as an exact Double.
    ''' </summary>
    Private Function _EsMismoArmado(ByVal intCaja As Integer, ByVal dblUnidad As Double, ByVal intCama As Integer) As Boolean
        Dim oVariablesRF As New VariablesRF_Class
        Dim oActual As New Armado_Class

        If oVariablesRF.ObtieneValor(Me.User.Identity.Name, "Existe") = "SI" Then
            oActual.IDArmado = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArmado"))
            oActual.SeleccionaProceso(LORSANIX.Armado_Class.TipoConsulta.PorLlave)
            If Not oActual.Err Then
                _EsMismoArmado = oActual.CajaXConjunto = intCaja AndAlso oActual.UnidadXCaja = dblUnidad AndAlso oActual.CamaConjunto = intCama
            End If
        End If
        oActual = Nothing
        oVariablesRF = Nothing

        Return _EsMismoArmado
    End Function

    ''' <summary>
    ''' Validates the CamaPallet box in a fixed order: not blank, numeric, no comma, then above
    ''' zero, each with its own message. On success it stores the value as an integer string under
    ''' CamaPallet, which _AgregaArmado reads back.
    ''' </summary>
    Private Function _ValidaCamaPallet() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim lngCamaXPallet As Integer
        Dim strPos As Integer

        If Trim(txtCamaPallet.Text) <> Nothing Then
            If IsNumeric(Trim(txtCamaPallet.Text)) Then
                ' The comma test follows IsNumeric because IsNumeric can accept a comma as a
                ' separator; a text such as "1,5" is refused here even when it counts as numeric.
                strPos = Trim(txtCamaPallet.Text).IndexOf(",")
                If strPos = -1 Then
                    ' CInt rounds half to even, so "2.5" is stored as 2, "0.4" becomes 0 and is
                    ' refused by the check below, and "-3" also fails it.
                    lngCamaXPallet = CInt(Trim(txtCamaPallet.Text))
                    If lngCamaXPallet > 0 Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "CamaPallet", CStr(lngCamaXPallet))
                        _ValidaCamaPallet = True
                    Else
                        lblError.Text = "CamaPallet del producto debe ser mayor a cero"
                    End If
                Else
                    lblError.Text = "CamaPallet solo acepta numeros y punto"
                End If
            Else
                lblError.Text = "CamaPallet debe ser un valor numerico"
            End If
        Else
            lblError.Text = "Falta CamaPallet"
        End If
        oVariablesRF = Nothing

        Return _ValidaCamaPallet
    End Function

    ''' <summary>
    ''' Same checks as _ValidaCamaPallet, but the value is kept as a Double, so "2.5" is stored as
    ''' 2.5 under UnidadxCaja; zero and negatives are refused.
    ''' </summary>
    Private Function _ValidaUnidadxCaja() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadxCaja"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim lngUnidadxCaja As Double
        Dim strPos As Integer

        If Trim(txtUnidadxCaja.Text) <> Nothing Then
            If IsNumeric(Trim(txtUnidadxCaja.Text)) Then
                strPos = Trim(txtUnidadxCaja.Text).IndexOf(",")
                If strPos = -1 Then
                    lngUnidadxCaja = CDbl(Trim(txtUnidadxCaja.Text))
                    If lngUnidadxCaja > 0 Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "UnidadxCaja", CStr(lngUnidadxCaja))
                        _ValidaUnidadxCaja = True
                    Else
                        lblError.Text = "UnidadxCaja del producto debe ser mayor a cero"
                    End If
                Else
                    lblError.Text = "UnidadxCaja solo acepta numeros y punto"
                End If
            Else
                lblError.Text = "UnidadxCaja debe ser un valor numerico"
            End If
        Else
            lblError.Text = "Falta UnidadxCaja"
        End If
        oVariablesRF = Nothing

        Return _ValidaUnidadxCaja
    End Function

    ''' <summary>
    ''' Same checks and integer rounding as _ValidaCamaPallet, storing the result under CajaxPallet;
    ''' for example "24" is stored as 24 and "0" gives the greater-than-zero message.
    ''' </summary>
    Private Function _ValidaCajaxPallet() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim lngCajaXPallet As Integer
        Dim strPos As Integer

        If Trim(txtCajaxPallet.Text) <> Nothing Then
            If IsNumeric(Trim(txtCajaxPallet.Text)) Then
                strPos = Trim(txtCajaxPallet.Text).IndexOf(",")
                If strPos = -1 Then
                    lngCajaXPallet = CInt(Trim(txtCajaxPallet.Text))
                    If lngCajaXPallet > 0 Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "CajaxPallet", CStr(lngCajaXPallet))
                        _ValidaCajaxPallet = True
                    Else
                        lblError.Text = "CajaxPallet del producto debe ser mayor a cero"
                    End If
                Else
                    lblError.Text = "CajaxPallet solo acepta numeros y punto"
                End If
            Else
                lblError.Text = "CajaxPallet debe ser un valor numerico"
            End If
        Else
            lblError.Text = "Falta CajaxPallet"
        End If
        oVariablesRF = Nothing

        Return _ValidaCajaxPallet
    End Function

    ''' <summary>
    ''' Counts the armados of the stored company and product and records the outcome in Existe: NO
    ''' for a count of 0, SI otherwise. It returns True whenever the count succeeds, so a product
    ''' without armados is not a failure; callers branch on Existe instead.
    ''' </summary>
    Private Function _ValidaArmado() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim lngIDCompania As Long
        Dim strIDProducto As String
        Dim lngCuenta As Long

        lngIDCompania = CLng(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDCompania"))
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        oArmado.IDCompania = CInt(lngIDCompania)
        oArmado.IDProducto = strIDProducto
        lngCuenta = CLng(oArmado.CuentaPorCondicion(LORSANIX.Armado_Class.OpcionCuenta.CuentaPorProducto))
        If Not oArmado.Err Then
            _ValidaArmado = True
            If lngCuenta = 0 Then
                oVariablesRF.Escribe(Me.User.Identity.Name, "Existe", "NO")
            Else
                oVariablesRF.Escribe(Me.User.Identity.Name, "Existe", "SI")
            End If
        Else
            lblError.Text = oArmado.ErrorStr
        End If
        oArmado = Nothing
        oVariablesRF = Nothing

        Return _ValidaArmado
    End Function

    ''' <summary>
    ''' Resolves the typed product text for the company in Session("Cia") with ValidaProducto, loads
    ''' the product, and stores IDCompania, IDProducto and NombreProducto, which later screens and
    ''' data methods read. Later steps use strIDProducto, the variable handed to ValidaProducto,
    ''' rather than the typed text.
    ''' </summary>
    Private Function _ValidaProducto() As Boolean
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oProducto As New Producto_Class
        Dim lngIDCompania As Long
        Dim strIDProducto As String
        Dim nmKey As String

        If Trim(txtProductoID.Text) <> Nothing Then
            lngIDCompania = CLng(Me.Session("Cia"))
            If oProducto.ValidaProducto(lngIDCompania, Trim(txtProductoID.Text), strIDProducto, False) Then
                oProducto.IDCompania = lngIDCompania
                oProducto.IDProducto = strIDProducto
                oProducto.SeleccionaProceso()
                If Not oProducto.Err Then
                    _ValidaProducto = True
                    oVariablesRF.Escribe(Me.User.Identity.Name, "IDCompania", CStr(lngIDCompania))
                    oVariablesRF.Escribe(Me.User.Identity.Name, "IDProducto", strIDProducto)
                    oVariablesRF.Escribe(Me.User.Identity.Name, "NombreProducto", oProducto.Nombre)
                Else
                    lblError.Text = oProducto.ErrorStr
                End If
            Else
                lblError.Text = "El producto indicado no esta definido en el sistema"
            End If
        Else
            lblError.Text = "Falta el producto"
        End If
        oProducto = Nothing
        oVariablesRF = Nothing

        Return _ValidaProducto
    End Function

    ''' <summary>
    ''' Guards a button against an outdated screen brought back by the browser controls: it passes
    ''' only when the stored URL is this page and the stored FormaActual equals the screen that
    ''' raised the event. Example: with FormaActual frmArmado, a click on an old copy of
    ''' frmSeleccionProducto fails, frmError appears, and its Aceptar returns to frmArmado through
    ''' _ErrorResume.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim oVariablesRF As New VariablesRF_Class
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ' The URL test is an exact string match on this page's path.
        If oVariablesRF.ObtieneValor(Me.User.Identity.Name, "URL") = "/LORSANIX/Radio/Utilerias/ra_Armado.aspx" Then
            oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            If _pantalla = oVariablesRF.Valor Then
                _ValidaForma = True
            Else
                lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            End If
        Else
            lblError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
        End If
        oVariablesRF = Nothing

        Return _ValidaForma
    End Function

#End Region

    'Command de errores
    Private Sub _ErrorResume()
        ' Handles Aceptar on frmError. When the stored URL is this page it reshows the stored
        ' FormaActual, so error paths that write FormaActual just before showing frmError choose
        ' where the user lands; otherwise it redirects to the page the URL names.
        Dim oVariablesRF As New VariablesRF_Class
        Dim strURL As String

        strURL = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "URL")
        If strURL = "/LORSANIX/Radio/Utilerias/ra_Armado.aspx" Then
            oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
            _ActivaForma(oVariablesRF.Valor)
        Else
            RedirectToMobilePage(strURL)
        End If
        oVariablesRF = Nothing
    End Sub
    'Sale del proceso de consulta de armado 
    Private Sub _MenuPrincipal()
        ' Deletes all of this user's stored variables, so FormaActual, URL and the selected
        ' product and armado are cleared and the next visit to this page takes the first-entry
        ' branch of Page_Load; then it leaves for the menu page.
        Dim classRF As New VariablesRF_Class
        classRF.IDUsuario = Me.User.Identity.Name
        classRF.Elimina(LORSANIX.VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub


    'Eventos formas
    'Forma de vista origen de un armado
    Private Sub _ActivafrmSeleccionArmadoOrigenVista()
        ' Loads the origen links and shows them; when loading fails FormaActual is left unchanged,
        ' so Aceptar on frmError returns to the screen that asked for the list.
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim

        lblError.Text = Nothing
        If _CargaArmadosOrigen() Then
            oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionArmadoOrigenVista")
            Me.ActiveForm = Me.frmSeleccionArmadoOrigenVista
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub
    'Forma de detalle del origenXarmado
    Private Sub _ActivafrmArmadoOrigen()
        ' Builds the confirmation screen for a new link entirely from stored variables, without
        ' the data classes; IDOrigen and NombreOrigen must already have been stored by
        ' _ValidaOrigen.
        Dim lblProductoID As Label = CType(PanelArmadoOrigen.Content.FindControl("lblProductoIDAO"), Label)
        Dim lblProductoDesc As Label = CType(PanelArmadoOrigen.Content.FindControl("lblProductoDescAO"), Label)
        Dim lblIDArmado As Label = CType(PanelArmadoOrigen.Content.FindControl("lblIDArmadoAO"), Label)
        Dim lblCajaxPallet As Label = CType(PanelArmadoOrigen.Content.FindControl("lblCajaxPalletAO"), Label)
        Dim lblUnidadxCaja As Label = CType(PanelArmadoOrigen.Content.FindControl("lblUnidadxCajaAO"), Label)
        Dim lblCamaPallet As Label = CType(PanelArmadoOrigen.Content.FindControl("lblCamaPalletAO"), Label)
        Dim lblOrigenID As Label = CType(PanelArmadoOrigen.Content.FindControl("lblOrigenID"), Label)
        Dim lblOrigenDesc As Label = CType(PanelArmadoOrigen.Content.FindControl("lblOrigenDesc"), Label)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strIDProducto, strNombreProducto As String
        Dim intIDArmado, intCajaXPallet, intCamaPallet As Integer
        Dim dblUnidadXCaja As Double
        Dim strIDOrigen, strNombreOrigen As String

        lblError.Text = Nothing
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        strNombreProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        intIDArmado = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArmado"))
        intCajaXPallet = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CajaXPallet"))
        dblUnidadXCaja = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja"))
        intCamaPallet = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CamaPallet"))
        strIDOrigen = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDOrigen"))
        strNombreOrigen = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreOrigen"))
        lblProductoID.Text = "Producto: " + strIDProducto
        lblProductoDesc.Text = strNombreProducto
        lblIDArmado.Text = "Armado: " + intIDArmado.ToString
        lblCajaxPallet.Text = "CajaxPallet: " + intCajaXPallet.ToString
        lblUnidadxCaja.Text = "UnidadxCaja: " + dblUnidadXCaja.ToString
        lblCamaPallet.Text = "CamaxPallet: " + intCamaPallet.ToString
        lblOrigenID.Text = "Origen: " + strIDOrigen
        lblOrigenDesc.Text = strNombreOrigen
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmArmadoOrigen")
        Me.ActiveForm = Me.frmArmadoOrigen
    End Sub

    'Forma de vista de origenes correspondientes al nombre indicado de origen
    Private Sub _ActivafrmSeleccionOrigenVista()
        ' Same load-then-show pattern as _ActivafrmSeleccionArmadoOrigenVista, using the origen
        ' search of _CargaOrigenes.
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim

        lblError.Text = Nothing
        If _CargaOrigenes() Then
            oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionOrigenVista")
            Me.ActiveForm = Me.frmSeleccionOrigenVista
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    'Forma de captura del nombre del origen a buscar
    Private Sub _ActivafrmBuscaOrigen()
        ' Clears the previous search text so the box starts empty each time the screen is entered.
        Dim txtNombre As TextBox = CType(PanelBuscaOrigen.Content.FindControl("txtNombreOrigen"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class

        txtNombre.Text = Nothing
        lblError.Text = Nothing
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaOrigen")
        Me.ActiveForm = Me.frmBuscaOrigen
    End Sub

    'Forma de seleccion del Origen
    Private Sub _ActivafrmSeleccionOrigen()
        ' Shows the selected armado's details from stored variables and clears txtOrigenID so a
        ' new origen code can be typed.
        Dim lblProductoID As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblProductoIDAOO"), Label)
        Dim lblProductoDesc As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblProductoDescAOO"), Label)
        Dim lblIDArmado As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblIDArmadoAOO"), Label)
        Dim lblCajaxPallet As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblCajaxPalletAOO"), Label)
        Dim lblUnidadxCaja As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblUnidadxCajaAOO"), Label)
        Dim lblCamaPallet As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblCamaPalletAOO"), Label)
        Dim txtOrigenID As TextBox = CType(PanelSeleccionOrigen.Content.FindControl("txtOrigenID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim strIDProducto, strNombreProducto As String
        Dim intIDArmado, intCajaXPallet, intCamaPallet As Integer
        Dim dblUnidadXCaja As Double

        txtOrigenID.Text = Nothing
        lblError.Text = Nothing
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        strNombreProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        intIDArmado = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDArmado"))
        intCajaXPallet = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CajaXPallet"))
        dblUnidadXCaja = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja"))
        intCamaPallet = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CamaPallet"))
        lblProductoID.Text = "Producto: " + strIDProducto
        lblProductoDesc.Text = strNombreProducto
        lblIDArmado.Text = "Armado: " + intIDArmado.ToString
        lblCajaxPallet.Text = "CajaxPallet: " + intCajaXPallet.ToString
        lblUnidadxCaja.Text = "UnidadxCaja: " + dblUnidadXCaja.ToString
        lblCamaPallet.Text = "CamaxPallet: " + intCamaPallet.ToString
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionOrigen")
        Me.ActiveForm = Me.frmSeleccionOrigen
    End Sub

    'Pantalla de aviso de eliminacion
    Private Sub _ActivafrmAvisoElimina()
        ' Fills the second-confirmation screen for deleting an armado that still has origen links.
        ' It sets ActiveForm without writing FormaActual, relying on _RevisaArmadoOrigen or on the
        ' stored value already being frmAvisoElimina.
        Dim lblProductoID As Label = CType(PanelAvisoElimina.Content.FindControl("lblProductoIDAE"), Label)
        Dim lblProductoDesc As Label = CType(PanelAvisoElimina.Content.FindControl("lblProductoDescAE"), Label)
        Dim lblIDArmado As Label = CType(PanelAvisoElimina.Content.FindControl("lblIDArmadoAE"), Label)
        Dim lblCajaxPallet As Label = CType(PanelAvisoElimina.Content.FindControl("lblCajaxPalletAE"), Label)
        Dim lblUnidadxCaja As Label = CType(PanelAvisoElimina.Content.FindControl("lblUnidadxCajaAE"), Label)
        Dim lblCamaPallet As Label = CType(PanelAvisoElimina.Content.FindControl("lblCamaPalletAE"), Label)
        Dim lblAviso As Label = CType(PanelAvisoElimina.Content.FindControl("lblAvisoAE"), Label)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim strIDProducto, strNombreProducto As String
        Dim lngIDArmado As Long
        Dim intCajaXPallet, intCamaPallet As Integer
        Dim dblUnidadXCaja As Double

        lblError.Text = Nothing
        strIDProducto = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDProducto"))
        strNombreProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        intCajaXPallet = CInt(oVariablesRF.ObtieneValor(strUsuario, "CajaxPallet"))
        dblUnidadXCaja = CDbl(oVariablesRF.ObtieneValor(strUsuario, "UnidadxCaja"))
        intCamaPallet = CInt(oVariablesRF.ObtieneValor(strUsuario, "CamaPallet"))
        lblProductoID.Text = "Producto: " + strIDProducto
        lblProductoDesc.Text = strNombreProducto
        lblIDArmado.Text = "IDArmado: " + lngIDArmado.ToString
        lblCajaxPallet.Text = "CajaxPallet: " + intCajaXPallet.ToString
        lblUnidadxCaja.Text = "UnidadxCaja: " + dblUnidadXCaja.ToString
        lblCamaPallet.Text = "CamaPallet: " + intCamaPallet.ToString
        lblAviso.Text = "¿Desea eliminar el armado que tiene valores asociados a un(os) origen(es)?"
        Me.ActiveForm = Me.frmAvisoElimina
    End Sub

    'Forma de eliminacion del armado
    Private Sub _ActivafrmEliminaArmado()
        ' Unlike the other detail screens, the three values are reloaded from the data class by
        ' key rather than taken from stored variables; if that lookup fails the screen is not
        ' shown and frmError displays the reason, with FormaActual unchanged.
        Dim lblProductoID As Label = CType(PanelEliminaArmado.Content.FindControl("lblProductoIDE"), Label)
        Dim lblProductoDesc As Label = CType(PanelEliminaArmado.Content.FindControl("lblProductoDescE"), Label)
        Dim lblIDArmado As Label = CType(PanelEliminaArmado.Content.FindControl("lblIDArmado"), Label)
        Dim lblCajaxPallet As Label = CType(PanelEliminaArmado.Content.FindControl("lblCajaxPallet"), Label)
        Dim lblUnidadxCaja As Label = CType(PanelEliminaArmado.Content.FindControl("lblUnidadxCaja"), Label)
        Dim lblCamaPallet As Label = CType(PanelEliminaArmado.Content.FindControl("lblCamaPallet"), Label)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim oArmado As New Armado_Class
        Dim strUsuario As String = Me.User.Identity.name
        Dim lngIDArmado As Long
        Dim strIDProducto, strNombreProducto As String
        Dim intUnidadTiempo, intCajaXPallet, intCamaPallet As Integer
        Dim dblUnidadXCaja, dblPesoContenedor, dblLargoContenedor, dblAnchoContenedor, dblAltoContenedor, dblVolumenContenedor, dblTiempoCarga, dblTiempoDescarga As Double

        lblError.Text = Nothing
        lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
        strIDProducto = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDProducto"))
        strNombreProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        lblProductoID.Text = "Producto: " + strIDProducto
        lblProductoDesc.Text = strNombreProducto
        oArmado.IDArmado = CInt(lngIDArmado)
        oArmado.SeleccionaProceso(LORSANIX.Armado_Class.TipoConsulta.PorLlave)
        If Not oArmado.Err Then
            lblIDArmado.Text = "IDArmado: " + lngIDArmado.ToString
            lblCajaxPallet.Text = "Caja x Pallet: " + oArmado.CajaXConjunto.ToString
            lblUnidadxCaja.Text = "Unidad x Caja: " + oArmado.UnidadXCaja.ToString
            lblCamaPallet.Text = "Cama Pallet: " + oArmado.CamaConjunto.ToString
            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmEliminaArmado")
            Me.ActiveForm = Me.frmEliminaArmado
        Else
            lblError.Text = oArmado.ErrorStr
            _ActivaForma("frmError")
        End If
        oArmado = Nothing
        oVariablesRF = Nothing
    End Sub

    'Forma de vista de armados de un producto
    Private Sub _ActivafrmSeleccionProductoVista()
        ' Same load-then-show pattern, listing the products found by _CargaProductos.
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim

        lblError.Text = Nothing
        If _CargaProductos() Then
            oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionProductoVista")
            Me.ActiveForm = Me.frmSeleccionProductoVista
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    'Forma de vista del armado de un producto
    Private Sub _ActivafrmSeleccionArmadoVista()
        ' Same load-then-show pattern, listing the product's armados through _CargaArmados.
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim

        lblError.Text = Nothing
        If _CargaArmados() Then
            oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionArmadoVista")
            Me.ActiveForm = Me.frmSeleccionArmadoVista
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    'Forma de captura del nombre del producto a buscar
    Private Sub _ActivafrmBuscaProducto()
        Dim txtNombre As TextBox = CType(PanelBuscaProducto.Content.FindControl("txtNombreProducto"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class

        txtNombre.Text = Nothing
        lblError.Text = Nothing
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmBuscaProducto")
        Me.ActiveForm = Me.frmBuscaProducto
    End Sub

    'Forma de captura de los datos del armado
    Private Sub _ActivafrmArmado()
        ' Prepares the capture screen. With Existe SI, as set by _ObtieneArmado, the boxes are
        ' prefilled from the stored values for modification; otherwise they are blank for a new
        ' armado. The same Existe value later tells cmdAceptaArmado_Click whether to modify or
        ' add.
        Dim lblProductoID As Label = CType(PanelArmado.Content.FindControl("lblProductoIDA"), Label)
        Dim lblProductoDesc As Label = CType(PanelArmado.Content.FindControl("lblProductoDescA"), Label)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadXCaja"), TextBox)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strIDProducto, strNombreProducto As String

        Dim lngCajaxPallet As Double
        Dim lngUnidadXCaja As Double
        Dim intCamaPallet As Integer

        If oVariablesRF.ObtieneValor(Me.User.Identity.Name, "Existe") = "SI" Then
            lngCajaxPallet = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CajaXPallet"))
            lngUnidadXCaja = CDbl(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "UnidadXCaja"))
            intCamaPallet = CInt(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "CamaPallet"))
            txtCajaxPallet.Text = CStr(lngCajaxPallet)
            txtUnidadxCaja.Text = CStr(lngUnidadXCaja)
            txtCamaPallet.Text = CStr(intCamaPallet)
        Else
            txtCajaxPallet.Text = Nothing
            txtUnidadxCaja.Text = Nothing
            txtCamaPallet.Text = Nothing
        End If
        lblError.Text = Nothing
        strIDProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "IDProducto"))
        strNombreProducto = Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "NombreProducto"))
        lblProductoID.Text = "Producto: " + strIDProducto
        lblProductoDesc.Text = strNombreProducto
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmArmado")
        Me.ActiveForm = Me.frmArmado
        oVariablesRF = Nothing
    End Sub
    'Forma de captura del producto
    Private Sub _ActivafrmSeleccionProducto()
        ' Entry screen of the workflow: clears the product box and records itself as FormaActual;
        ' successful adds, modifications, link inserts and direct deletes return here.
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class

        txtProductoID.Text = Nothing
        lblError.Text = Nothing
        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
        Me.ActiveForm = Me.frmSeleccionProducto
    End Sub

    ''' <summary>
    ''' Central router from a screen name to its builder. The builders record the new FormaActual
    ''' themselves, the loading ones only on success and frmAvisoElimina not at all, while frmError
    ''' and frmNoAcceso only switch ActiveForm and keep FormaActual, which is what lets _ErrorResume
    ''' return to the previous screen. frmMenu clears the user's variables and leaves the page.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSeleccionProducto"
                _ActivafrmSeleccionProducto()
            Case "frmArmado"
                _ActivafrmArmado()
            Case "frmBuscaProducto"
                _ActivafrmBuscaProducto()
            Case "frmSeleccionProductoVista"
                _ActivafrmSeleccionProductoVista()
            Case "frmSeleccionArmadoVista"
                _ActivafrmSeleccionArmadoVista()
            Case "frmEliminaArmado"
                _ActivafrmEliminaArmado()
            Case "frmAvisoElimina"
                _ActivafrmAvisoElimina()
            Case "frmSeleccionOrigen"
                _ActivafrmSeleccionOrigen()
            Case "frmBuscaOrigen"
                _ActivafrmBuscaOrigen()
            Case "frmSeleccionOrigenVista"
                _ActivafrmSeleccionOrigenVista()
            Case "frmArmadoOrigen"
                _ActivafrmArmadoOrigen()
            Case "frmSeleccionArmadoOrigenVista"
                _ActivafrmSeleccionArmadoOrigenVista()
            Case "frmMenu"
                _MenuPrincipal()
            Case "frmError"
                Me.ActiveForm = Me.frmError
            Case "frmNoAcceso"
                Me.ActiveForm = Me.frmNoAcceso
            ' Any unrecognised name, including a blank stored FormaActual, falls back to the
            ' product entry screen.
            Case Else
                _ActivafrmSeleccionProducto()
        End Select
    End Sub

    ''' <summary>
    ''' Public wrapper that forwards the name to _ActivaForma unchanged.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal NombreForma As String)
        _ActivaForma(NombreForma)
    End Sub

    ''' <summary>
    ''' Leaves for the menu page without clearing the user's stored variables, unlike
    ''' _MenuPrincipal.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Inventario")
    End Sub

    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ErrorResume()
    End Sub

    'Eventos de ObjectList
    'Eventos de armado origenes de una presentacion de armado en el producto
    Public Sub addCommandArmadoOrigenVista(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        ' Runs when the list is about to show commands for an item and adds the single delete
        ' command created in this request's Page_Load.
        Dim olFC As ObjectList = CType(PanelSeleccionArmadoOrigenVista.Content.FindControl("olArmadoOrigenVista"), ObjectList)

        olFC.Commands.Add(cmdSelArmadoOrigenesVista)
    End Sub

    ''' <summary>
    ''' Deletes the link of the chosen row. ListItem(1) and ListItem(2) are the row's armado id and
    ''' origen code, copied into the frmSeleccionOrigen controls that _EliminaArmadoOrigen reads. On
    ''' success frmSeleccionOrigen is shown again; on failure FormaActual is set to it so Aceptar on
    ''' frmError lands there.
    ''' </summary>
    Public Sub olArmadoOrigenVista_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtOrigenID As TextBox = CType(PanelSeleccionOrigen.Content.FindControl("txtOrigenID"), TextBox)
        Dim lblIDArmado As Label = CType(PanelSeleccionOrigen.Content.FindControl("lblIDArmadoAOO"), Label)

        Dim oVariablesRF As New VariablesRF_Class

        If e.CommandName = "Eliminar" Then
            lblIDArmado.Text = Trim(e.ListItem(1))
            txtOrigenID.Text = Trim(e.ListItem(2))
            If _EliminaArmadoOrigen() Then
                _ActivaForma("frmSeleccionOrigen")
            Else
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionOrigen")
                _ActivaForma("frmError")
            End If
        End If
        oVariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaArmadoOrigenVista_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionArmadoOrigenVista") Then
            _ActivaForma("frmSeleccionOrigen")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the screen check, then the duplicate check on the stored IDArmado and
    ''' IDOrigen, then the insert. A failed duplicate check or insert shows frmError with
    ''' FormaActual still frmArmadoOrigen, and success returns to the product entry screen.
    ''' </summary>
    Public Sub cmdAceptaArmadoOrigen_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmArmadoOrigen") Then
            If _ValidaArmadoOrigen() Then
                If _AgregaArmadoOrigen() Then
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
    End Sub

    ''' <summary>
    ''' Cancelling the confirmation returns to the origen entry screen without inserting anything.
    ''' </summary>
    Public Sub cmdCancelaArmadoOrigen_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmArmadoOrigen") Then
            _ActivaForma("frmSeleccionOrigen")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de vista de origenes correspondientes al nombre indicado de origen
    Public Sub addCommandOrigenesVista(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olFC As ObjectList = CType(PanelSeleccionOrigenVista.Content.FindControl("olOrigenesVista"), ObjectList)

        olFC.Commands.Add(cmdSelOrigenesVista)
    End Sub

    ''' <summary>
    ''' ListItem(1) is the chosen origen code; it goes into txtOrigenID because _ValidaOrigen reads
    ''' that box, and a failure sets FormaActual to frmSeleccionOrigen so the error screen returns
    ''' there.
    ''' </summary>
    Public Sub olOrigenesVista_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtOrigenID As TextBox = CType(PanelSeleccionOrigen.Content.FindControl("txtOrigenID"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            txtOrigenID.Text = Trim(e.ListItem(1))
            If _ValidaOrigen() Then
                _ActivaForma("frmArmadoOrigen")
            Else
                oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionOrigen")
                _ActivaForma("frmError")
            End If
        End If
        oVariablesRF = Nothing
    End Sub
    'Command de cancelacion de busqueda
    Public Sub cmdCancelaOrigenesVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionOrigenVista") Then
            _ActivaForma("frmSeleccionOrigen")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    'Commands de busqueda de origen
    Public Sub cmdAceptaBuscaOrigen_Click(sender As Object, e As EventArgs)
        ' Moving to frmSeleccionOrigenVista runs the search with the text just typed; an empty
        ' result shows frmError and, since FormaActual is still frmBuscaOrigen, Aceptar returns to
        ' the search box.
        If _ValidaForma("frmBuscaOrigen") Then
            _ActivaForma("frmSeleccionOrigenVista")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaBuscaOrigen_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmBuscaOrigen") Then
            _ActivaForma("frmSeleccionOrigen")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de seleccion del origen
    Public Sub cmdAceptaOrigen_Click(sender As Object, e As EventArgs)
        ' Validates the typed origen code and, when it exists, moves to the confirmation screen;
        ' an unknown code shows frmError and Aceptar comes back to this screen.
        If _ValidaForma("frmSeleccionOrigen") Then
            If _ValidaOrigen() Then
                _ActivaForma("frmArmadoOrigen")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Command de cancelacion de seleccion del origen
    Public Sub cmdCancelaOrigen_Click(sender As Object, e As EventArgs)
        ' Cancelling origen selection returns to the product entry screen.
        If _ValidaForma("frmSeleccionOrigen") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Command de busqueda de origen
    Public Sub cmdBuscaOrigen_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionOrigen") Then
            _ActivaForma("frmBuscaOrigen")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    'Command de accesar a vista de armados del origen seleccionado
    Public Sub cmdVistaArmadoOrigen_Click(sender As Object, e As EventArgs)
        ' A failed load shows frmError with its message while FormaActual remains
        ' frmSeleccionOrigen.
        If _ValidaForma("frmSeleccionOrigen") Then
            If _CargaArmadosOrigen() Then
                _ActivaForma("frmSeleccionArmadoOrigenVista")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    'Commands de aviso para eliminar armado
    Public Sub cmdAceptaAvisoElimina_Click(sender As Object, e As EventArgs)
        ' Second confirmation for deleting an armado that has origen links: the links are deleted
        ' first, then the armado. If the link delete fails nothing else runs; if the armado delete
        ' fails the links already removed stay removed. The success text is shown on frmError as a
        ' notice, and FormaActual is set to frmSeleccionProducto so its Aceptar goes back to the
        ' start.
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.name.Trim
        Dim lngIDArmado As Long
        Dim strIDProducto As String

        If _ValidaForma("frmAvisoElimina") Then
            If _EliminaArmadoOrigenPorArmado() Then
                If _EliminaArmado() Then
                    ' The stored IDArmado and IDProducto are still present after the delete and
                    ' are read only to build the notice.
                    lngIDArmado = CLng(oVariablesRF.ObtieneValor(strUsuario, "IDArmado"))
                    strIDProducto = Trim(oVariablesRF.ObtieneValor(strUsuario, "IDProducto"))
                    lblError.Text = "Se elimino el armado " + CStr(lngIDArmado) + " del producto " + strIDProducto
                    oVariablesRF.Escribe(strUsuario, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling keeps the armado and all of its links.
    ''' </summary>
    Public Sub cmdCancelaAvisoElimina_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmAvisoElimina") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    'Commands de eliminacion del armado
    Public Sub cmdAceptaEliminaArmado_Click(sender As Object, e As EventArgs)
        ' _RevisaArmadoOrigen navigates by itself when it returns True, either to the product
        ' screen after deleting or to frmAvisoElimina, so only the failure case is handled here.
        If _ValidaForma("frmEliminaArmado") Then
            If _RevisaArmadoOrigen() = False Then
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaEliminaArmado_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmEliminaArmado") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de armados de un producto
    Public Sub addCommandArmados(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        ' Adds the four row commands each time olArmados shows commands; their names select the
        ' branch in olArmados_command.
        Dim olFC As ObjectList = CType(PanelSeleccionArmadoVista.Content.FindControl("olArmados"), ObjectList)

        olFC.Commands.Add(cmdAgregArmados)
        olFC.Commands.Add(cmdModifArmados)
        olFC.Commands.Add(cmdElimArmados)
        olFC.Commands.Add(cmdOrigenArmados)
    End Sub

    ''' <summary>
    ''' Handles the four row commands of olArmados. The row's product code and its CajaxPallet,
    ''' UnidadxCaja and CamaPallet values (ListItem 2, 4, 5 and 6) are copied into the boxes that
    ''' _ValidaProducto and _ObtieneArmado read. Modificar, Eliminar and Origen run the same chain,
    ''' _ValidaProducto then _ValidaArmado then _ObtieneArmado, in that order because each reads
    ''' what the previous one stored, and differ only in the target screen.
    ''' </summary>
    Public Sub olArmados_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)
        Dim txtCajaxPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCajaxPallet"), TextBox)
        Dim txtUnidadxCaja As TextBox = CType(PanelArmado.Content.FindControl("txtUnidadxCaja"), TextBox)
        Dim txtCamaPallet As TextBox = CType(PanelArmado.Content.FindControl("txtCamaPallet"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class

        Select Case e.CommandName
            Case "Agregar"
                txtProductoID.Text = Trim(e.ListItem(2))
                If _ValidaProducto() Then
                    ' Agregar forces Existe to NO even though the product already has armados, so
                    ' frmArmado opens blank and cmdAceptaArmado_Click inserts instead of
                    ' modifying.
                    oVariablesRF.Escribe(Me.User.Identity.Name, "Existe", "NO")
                    _ActivaForma("frmArmado")
                Else
                    ' Every failure branch in this handler sets FormaActual to the product entry
                    ' screen so Aceptar on frmError restarts the workflow.
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
            Case "Modificar"
                'Se dispara la redefinicion del armado del producto
                txtProductoID.Text = Trim(e.ListItem(2))
                txtCajaxPallet.Text = Trim(e.ListItem(4))
                txtUnidadxCaja.Text = Trim(e.ListItem(5))
                txtCamaPallet.Text = Trim(e.ListItem(6))
                If _ValidaProducto() Then
                    If _ValidaArmado() Then
                        ' On success _ObtieneArmado replaces the Existe that _ValidaArmado just
                        ' wrote with SI and stores the row's id and values, so frmArmado opens
                        ' prefilled for modification.
                        If _ObtieneArmado() Then
                            _ActivaForma("frmArmado")
                        Else
                            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivaForma("frmError")
                        End If
                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmError")
                    End If
                Else
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
            Case "Eliminar"
                'Se dispara la eliminacion del armado del producto
                txtProductoID.Text = Trim(e.ListItem(2))
                txtCajaxPallet.Text = Trim(e.ListItem(4))
                txtUnidadxCaja.Text = Trim(e.ListItem(5))
                txtCamaPallet.Text = Trim(e.ListItem(6))
                If _ValidaProducto() Then
                    If _ValidaArmado() Then
                        If _ObtieneArmado() Then
                            _ActivaForma("frmEliminaArmado")
                        Else
                            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivaForma("frmError")
                        End If
                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmError")
                    End If
                Else
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
            Case "Origen"
                'Se dispara la asignación o modificación del origen del armado del producto
                txtProductoID.Text = Trim(e.ListItem(2))
                txtCajaxPallet.Text = Trim(e.ListItem(4))
                txtUnidadxCaja.Text = Trim(e.ListItem(5))
                txtCamaPallet.Text = Trim(e.ListItem(6))
                If _ValidaProducto() Then
                    If _ValidaArmado() Then
                        If _ObtieneArmado() Then
                            _ActivaForma("frmSeleccionOrigen")
                        Else
                            oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                            _ActivaForma("frmError")
                        End If
                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmError")
                    End If
                Else
                    oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                    _ActivaForma("frmError")
                End If
        End Select
        oVariablesRF = Nothing
    End Sub

    'Eventos para vista de productos
    Public Sub addCommandProductosVista(ByVal sender As Object, ByVal e As ObjectListShowCommandsEventArgs)
        Dim olFC As ObjectList = CType(PanelSeleccionProductoVista.Content.FindControl("olProductosVista"), ObjectList)

        olFC.Commands.Add(cmdSelProductosVista)
    End Sub

    ''' <summary>
    ''' Selecting a product from the search results follows the same path as typing its code:
    ''' ListItem(1) goes into txtProductoID, then Existe decides between the armado list and a blank
    ''' capture screen. Failures leave FormaActual at frmSeleccionProductoVista, so Aceptar on
    ''' frmError returns to the results screen.
    ''' </summary>
    Public Sub olProductosVista_command(ByVal sender As Object, ByVal e As ObjectListCommandEventArgs)
        Dim txtProductoID As TextBox = CType(PanelSeleccionProducto.Content.FindControl("txtProductoID"), TextBox)

        Dim oVariablesRF As New VariablesRF_Class
        If e.CommandName = "Seleccionar" Then
            txtProductoID.Text = Trim(e.ListItem(1))
            If _ValidaProducto() Then
                If _ValidaArmado() Then
                    If Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "Existe")) = "SI" Then
                        _ActivaForma("frmSeleccionArmadoVista")
                    Else
                        _ActivaForma("frmArmado")
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        End If
        oVariablesRF = Nothing
    End Sub
    'Eventos de consulta de armado
    Public Sub cmdCancelaConsultaArmado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionArmadoVista") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Command de cancelacion de busqueda
    Public Sub cmdCancelaProductosVista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ValidaForma("frmSeleccionProductoVista") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de busqueda de producto
    Public Sub cmdAceptaBuscaProducto_Click(sender As Object, e As EventArgs)
        ' The search itself runs in _ActivafrmSeleccionProductoVista, using the text of
        ' txtNombreProducto posted with this click.
        If _ValidaForma("frmBuscaProducto") Then
            _ActivaForma("frmSeleccionProductoVista")
        Else
            _ActivaForma("frmError")
        End If
    End Sub

    Public Sub cmdCancelaBuscaProducto_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmBuscaProducto") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de captura del armado
    Public Sub cmdAceptaArmado_Click(sender As Object, e As EventArgs)
        ' Saves the capture screen. The three field validators run in turn and each stores its
        ' value; then the duplicate check runs, and finally Existe chooses the action: SI, set by
        ' _ObtieneArmado, modifies the stored armado, anything else inserts a new one. On any
        ' failure after the screen check FormaActual stays frmArmado, so Aceptar on frmError
        ' reopens the capture screen.
        Dim oVariablesRF As New VariablesRF_Class
        Dim strExiste As String
        Dim _Resultado As Boolean = False

        If _ValidaForma("frmArmado") Then
            If _ValidaCajaxPallet() Then
                If _ValidaUnidadxCaja() Then
                    If _ValidaCamaPallet() Then
                        ' Existe is read before _ValidaAgregaModifica, which reads it again
                        ' through _EsMismoArmado but does not change it.
                        strExiste = oVariablesRF.ObtieneValor(Me.User.Identity.Name, "Existe")
                        'Dos flujos (agrega/modifica) de negocio: validación y/o alterar datos
                        If _ValidaAgregaModifica() Then
                            If strExiste = "SI" Then
                                _Resultado = _ModificaArmado()
                            Else
                                _Resultado = _AgregaArmado()
                            End If
                        End If
                        ' _Resultado stays False when the duplicate check fails, so that case also
                        ' ends on frmError with the duplicate message.
                        If _Resultado Then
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
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    ''' <summary>
    ''' Cancelling returns to the product entry screen without saving the typed values.
    ''' </summary>
    Public Sub cmdCancelaArmado_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmArmado") Then
            _ActivaForma("frmSeleccionProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de captura del producto
    Public Sub cmdAceptaProducto_Click(sender As Object, e As EventArgs)
        ' After the product is validated, _ValidaArmado stores Existe; SI opens the list of the
        ' product's armados and NO opens a blank capture screen to add the first one.
        Dim oVariablesRF As New VariablesRF_Class

        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                If _ValidaArmado() Then
                    If Trim(oVariablesRF.ObtieneValor(Me.User.Identity.Name, "Existe")) = "SI" Then
                        _ActivaForma("frmSeleccionArmadoVista")
                    Else
                        _ActivaForma("frmArmado")
                    End If
                Else
                    _ActivaForma("frmError")
                End If
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
        oVariablesRF = Nothing
    End Sub

    Public Sub cmdCancelaProducto_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionProducto") Then
            ' frmMenu is routed to _MenuPrincipal, which clears this user's variables and
            ' redirects to the menu.
            _ActivaForma("frmMenu")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Eventos de busqueda de producto
    Public Sub cmdBuscaProducto_Click(sender As Object, e As EventArgs)
        If _ValidaForma("frmSeleccionProducto") Then
            _ActivaForma("frmBuscaProducto")
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    'Commands de vista de productos
    Public Sub cmdVistaProducto_Click(sender As Object, e As EventArgs)
        ' Goes straight to the armado list after validating the product, without _ValidaArmado;
        ' when the product has no armados, _CargaArmados fails and frmError shows its message
        ' while FormaActual stays frmSeleccionProducto.
        If _ValidaForma("frmSeleccionProducto") Then
            If _ValidaProducto() Then
                _ActivaForma("frmSeleccionArmadoVista")
            Else
                _ActivaForma("frmError")
            End If
        Else
            _ActivaForma("frmError")
        End If
    End Sub
    ''' <summary>
    ''' Runs on every request, but routing happens only on the first, non-postback request;
    ''' postbacks are handled by the button and list handlers, which rely on the commands recreated
    ''' here.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Control del Error
        Dim lblError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblMsgAcceso As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)

        Dim oVariablesRF As New VariablesRF_Class
        Dim strUsuario As String = Me.User.Identity.Name
        ' CInt of a missing Rol session value gives 0.
        Dim intRol As Integer = CInt(Me.Session("Rol"))
        ' These fixed numbers and the page path are passed as they are to ValidaPermisosRF
        ' together with the user and role.
        Dim intModulo As Integer = 1
        Dim intSubModulo As Integer = 8
        Dim intProcNumero As Integer = 41
        Dim intMenuCodigo As Integer = 5
        Dim strPagina As String = Me.Page.Request.Url.AbsolutePath.ToString

        cmdSelProductosVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdAgregArmados = New ObjectListCommand("Agregar", "Agregar")
        cmdModifArmados = New ObjectListCommand("Modificar", "Modificar")
        cmdElimArmados = New ObjectListCommand("Eliminar", "Eliminar")
        cmdOrigenArmados = New ObjectListCommand("Origen", "Origen")
        cmdSelOrigenesVista = New ObjectListCommand("Seleccionar", "Seleccionar")
        cmdSelArmadoOrigenesVista = New ObjectListCommand("Eliminar", "Eliminar")

        If Not Page.IsPostBack Then
            ' Failing the permission check shows frmNoAcceso; lblMsgAcceso.Text is handed to the
            ' check as its message argument.
            If ValidaPermisosRF(strUsuario, intRol, intModulo, _
                                intSubModulo, intProcNumero, intMenuCodigo, strPagina, _
                                lblMsgAcceso.Text) Then

                oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                ' A stored URL naming another page redirects the user there; a missing or blank
                ' URL, or this page's own path, lets the page continue.
                If Not oVariablesRF.Err And oVariablesRF.Valor <> Nothing Then
                    If oVariablesRF.Valor <> "/LORSANIX/Radio/Utilerias/ra_Armado.aspx" Then
                        Me.RedirectToMobilePage(oVariablesRF.Valor)
                    End If
                End If
                'Validación de URL enviado desde el menú
                oVariablesRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Utilerias/ra_Armado.aspx")
                ' With URL now naming this page, which _ValidaForma and _ErrorResume test on later
                ' postbacks, a stored FormaActual resumes the screen the user last had, so
                ' reloading or returning to the page continues the workflow.
                oVariablesRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
                If Not oVariablesRF.Err Then
                    _ActivaForma(oVariablesRF.Valor)
                Else
                    ' No FormaActual means a first entry, and usuarioBodegaRF decides whether the
                    ' user may start. On failure FormaActual is set to frmMenu, so Aceptar on
                    ' frmError goes through _ErrorResume and _ActivaForma to _MenuPrincipal and
                    ' leaves the page.
                    If usuarioBodegaRF(Me.User.Identity.Name, intRol, lblError.Text) = False Then
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmMenu")
                        _ActivaForma("frmError")
                    Else
                        oVariablesRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionProducto")
                        _ActivaForma("frmSeleccionProducto")
                    End If
                End If
            Else
                _ActivaForma("frmNoAcceso")
            End If
        End If

        oVariablesRF = Nothing
    End Sub

    ' PreRender runs after the postback event handlers, so this styles the form that is shown.
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        AsignaEstiloRF(Me.ActiveForm)
        MyBase.OnPreRender(e)
    End Sub

    ''' <summary>
    ''' Replaces the view-state-expired handling without calling the base method and sends the user
    ''' to the timeout page instead.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
