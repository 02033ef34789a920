' Runs a handheld workflow for receiving goods and verifying pallets as one mobile page with
' several forms. The user picks a dock, receives an inbound document listed for it, then scans
' pallets and re-keys their data until every enabled field matches the stored pallet record. State
' between requests lives in a per-user variable store keyed by the login name, mainly FormaActual,
' which names the form the flow expects next. Each button handler checks it through
' controlDePantallas and, on a mismatch, shows the error form, whose button resumes at the stored
' form. Options, pallet data and capture progress are kept as comma-and-space separated strings
' whose positions follow tipoCampo and are read and rewritten by parametro and modificaParametro.
Imports System.Web.UI.MobileControls

''' <summary>
''' A new instance serves each request, so instance fields such as errorConfigRecepcion and
''' cmdRecibir start fresh every time; anything that must survive between requests is written to the
''' per-user VariablesRF_Class store under the login name instead.
''' </summary>
Public Class ra_ChkAduana
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Recibir command offered on a received-document entry; Page_Load builds it anew on every
    ''' request so addCommand always has an instance to add, and olDoctosIngreso_command recognises
    ''' it by the command name Recibir.
    ''' </summary>
    Public cmdRecibir As System.Web.UI.MobileControls.ObjectListCommand

    ''' <summary>
    ''' Set only by verificaConfiguracionIngresoRecepcion when the configuration lookup fails, and
    ''' read by recepcionDocumento straight after that call; nothing resets it within a request, and
    ''' the per-request page instance makes it False again on the next one.
    ''' </summary>
    Private errorConfigRecepcion As Boolean = False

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

#Region " ENUMERACIONES "
    ''' <summary>
    ''' 1-based field positions inside the comma-and-space strings OptIngreso, DatosConjunto and
    ''' DatosCaptura; parametro skips (position - 1) separators, so reordering or inserting members
    ''' here shifts every lookup. For example producto = 3 selects the third field of "#, 100, P1,
    ''' A", which is P1.
    ''' </summary>
    Private Enum tipoCampo
        muestradatos = 1
        cantidad
        producto
        estadocalidad
        lotefabricante
        loteproveedor
        loteinterno
        unidadXcaja
        cajaXconjunto
        fechacaducidad
        ubicacionautomatica
        DiasCaducidad
    End Enum

    ''' <summary>
    ''' Reception settings returned by verificaConfiguracionIngresoRecepcion; recepcionDocumento
    ''' compares verificacionautomatica and ubicacionautomatica with SI or NO to choose the
    ''' Ingreso_Class call, and passes contenedor, calidad and niveletiquetas straight through to
    ''' it.
    ''' </summary>
    Private Structure configDoctoRecibe
        Dim calidad As String
        Dim contenedor As Integer
        Dim niveletiquetas As Integer
        Dim mostrardatosverificacion As String
        Dim verificacionautomatica As String
        Dim ubicacionautomatica As String
    End Structure
#End Region

    ''' <summary>
    ''' Joins, with no separator, every request parameter key that begins with _ctl, scanning keys
    ''' in order and stopping after the ASP.NET_SessionId key or at the last key. With keys _ctl1,
    ''' x, _ctl2 the result is _ctl1_ctl2; when no key matches it returns Nothing.
    ''' </summary>
    Private Function cadenaDeFlujo() As String
        Dim indice As Double = 0
        Dim PaginaActual As String = Nothing
        Dim cadena As String = Nothing

        ' Post-test loop: key 0 is read before the count is checked, so the request must carry at
        ' least one parameter.
        Do
            PaginaActual = Me.Page.Request.Params.Keys(indice)

            'Si el control tiene como primeros caracteres "_ctl" quiere decir que es
            'el que mando la solicitud
            If InStr(PaginaActual, "_ctl") = 1 Then
                cadena = cadena & PaginaActual
            End If

            indice += 1
        Loop While indice < Me.Page.Request.Params.Count And Not PaginaActual = "ASP.NET_SessionId"

        Return cadena
    End Function

    ''' <summary>
    ''' Returns the text of field _numParametro from a comma-and-space list. Each pass drops
    ''' everything up to and including the next ", ", then the remainder is cut at its next comma.
    ''' Tracing producto (3) on "#, 100, P1, A": pass one leaves "100, P1, A", pass two leaves "P1,
    ''' A", and the cut gives "P1". The last field has no trailing comma and is returned whole;
    ''' blank slots come back as empty or spaces, which callers Trim before testing.
    ''' </summary>
    Private Function parametro(ByVal _cadenaConfig As String, ByVal _numParametro As tipoCampo) As String
        Dim indice As Long
        Dim cadena As String = _cadenaConfig
        Dim ini As Long = 1

        'Recorre la cadena hasta encontrar el inicio del texto del parametro a buscar
        For indice = 1 To _numParametro - 1
            ' When no separator remains InStr gives 0, so Mid(cadena, 2) only drops the first
            ' character; asking for a position past the end therefore yields a shortened piece of
            ' the last field, possibly empty, rather than failing.
            ini = InStr(cadena, ", ")
            cadena = Mid(cadena, ini + 2)
        Next

        'Corta la cadena en la coma siguiente (lo que podria ser el
        'final del texto del parametro)
        If InStr(cadena, ",") > 0 Then
            ' Cuts at a bare comma, so a value containing a comma is truncated here, and one
            ' containing comma-space also shifts every later position.
            cadena = Mid(cadena, 1, InStr(cadena, ",") - 1)
        End If

        Return cadena
    End Function

    ''' <summary>
    ''' Returns a new string with field _NumParametro replaced by _valor; the ByVal argument string
    ''' itself is not changed. The loop moves ini to the space just after the (n-1)th separator, the
    ''' prefix up to that space is kept, then the new value and everything from the next comma are
    ''' appended. With " , , , " and cantidad (2): ini becomes 3, the prefix is " , ", the next
    ''' comma is at 4, giving " , 10, , " for value 10.
    ''' </summary>
    Private Function modificaParametro(ByVal _cadenaConfig As String, ByVal _NumParametro As tipoCampo, ByVal _valor As String) As String
        Dim indice As Long
        Dim cadena As String = _cadenaConfig
        Dim ini As Integer = 1

        'Recorre la cadena hasta encontrar el inicio del texto del parametro a buscar
        For indice = 1 To _NumParametro - 1
            ' The search restarts at ini, which sits on the space after the previous separator, so
            ' each pass finds the next ", "; the +1 keeps that space in the prefix.
            ini = InStr(ini, cadena, ", ") + 1
        Next

        cadena = Mid(cadena, 1, ini)

        'Corta la cadena en la coma siguiente (lo que podria ser el
        'final del texto del parametro)
        If InStr(ini, _cadenaConfig, ",") > 0 Then
            ' The value is spliced in only when a comma follows the target position; for the last
            ' field, which has none, only the prefix is returned and the new value is dropped.
            cadena = cadena & _valor & Mid(_cadenaConfig, InStr(ini, _cadenaConfig, ","))
        End If

        Return cadena
    End Function

    ''' <summary>
    ''' Prepares the per-user context for this page: looks up the warehouses linked to the logged-in
    ''' user, stores the single IDBodega, and reconciles company and role between Session and the
    ''' variable store. On any failure it returns False with lblErrorMsg filled and FormaActual set
    ''' to Menu, so the error form's button leads back to the menu through errorResume.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim IDUsuario As String = Me.User.Identity.Name
        Dim IDBodega As Long = 0
        Dim Regreso As Boolean = True

        Dim usBodegas As UsuarioBodegaCompania_Class = New UsuarioBodegaCompania_Class
        Dim dts As DataSet
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        lblMsgError.Text = Nothing

        usBodegas.IDUsuario = IDUsuario
        dts = usBodegas.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)

        If Not usBodegas.Err Then
            ' Exactly one warehouse row is required; any other count, zero included, takes the
            ' else branch and its message.
            If dts.Tables(0).Rows.Count = 1 Then
                IDBodega = CType(dts.Tables(0).Rows(0).Item("IDBodega"), Long)
                variables.Escribe(Me.User.Identity.Name, "IDBodega", IDBodega.ToString)

                ' Session wins when it holds a value and is copied into the store; otherwise the
                ' stored IDCia is loaded into Session, and a failed load marks the whole check as
                ' failed. The role below follows the same rule.
                If Me.Session("Cia") = Nothing Then
                    variables.SeleccionaProceso(Me.User.Identity.Name, "IDCia")

                    If Not variables.Err Then
                        Me.Session("Cia") = CType(variables.Valor, Long)
                    Else
                        Regreso = False
                    End If
                Else
                    variables.Escribe(Me.User.Identity.Name, "IDCia", Me.Session("Cia").ToString)
                End If

                If Me.Session("Rol") = Nothing Then
                    variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")

                    If Not variables.Err Then
                        Me.Session("Rol") = CType(variables.Valor, Long)
                    Else
                        Regreso = False
                    End If
                Else
                    variables.Escribe(Me.User.Identity.Name, "IDRol", Me.Session("Rol").ToString)
                End If

                If Not Regreso Then
                    lblMsgError.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                Regreso = False
                lblMsgError.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            Regreso = False
            lblMsgError.Text = usBodegas.ErrorStr 'Mensaje de error
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
        End If

        ' Released whether or not the lookup succeeded; skipped when Selecciona returned Nothing.
        If Not dts Is Nothing Then
            dts.Dispose()
            dts = Nothing
        End If

        Return Regreso
    End Function

    ''' <summary>
    ''' Checks the inbound document _idDocumento and records its context. On a successful lookup it
    ''' stores IDTipoIngreso, IDBodegaDocto and IDCiaDocto for verificaConfiguracionIngreso, then
    ''' returns True only for state 1 or 2, in which case IDDocto is also stored for
    ''' recepcionDocumento. A failed lookup returns False and writes nothing.
    ''' </summary>
    Private Function verificaDocumento(ByVal _idDocumento As String) As Boolean
        Dim variables As New VariablesRF_Class
        Dim vDocumento As DocumentoIngreso_Class = New DocumentoIngreso_Class

        vDocumento.IDDocumentoIngreso = _idDocumento
        vDocumento.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

        If Not vDocumento.Err Then
            variables.Escribe(Me.User.Identity.Name, "IDTipoIngreso", vDocumento.IDTipoIngreso.ToString)
            variables.Escribe(Me.User.Identity.Name, "IDBodegaDocto", vDocumento.IDBodega.ToString)
            variables.Escribe(Me.User.Identity.Name, "IDCiaDocto", vDocumento.IDCompania.ToString)

            ' Runs for every document found, whatever its state, rebuilding OptIngreso and
            ' resetting the verification fields; on a configuration error it switches the page to
            ' frmError.
            verificaConfiguracionIngreso()

            ' Only states 1 and 2 get IDDocto stored and, through addCommand, the Recibir command.
            If vDocumento.IDEstadoIngreso = 1 Or vDocumento.IDEstadoIngreso = 2 Then
                variables.Escribe(Me.User.Identity.Name, "IDDocto", _idDocumento)
                verificaDocumento = True
            Else
                verificaDocumento = False
            End If
        Else
            verificaDocumento = False
        End If

    End Function

    ''' <summary>
    ''' Returns the product of the pallet stored as IDPallet, or Nothing when the pallet lookup
    ''' reports an error.
    ''' </summary>
    Private Function ProductoPallet() As String
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim pallet As Conjunto_Class = New Conjunto_Class
        Dim producto As String = Nothing

        pallet.IDConjunto = variables.ObtieneValor(Me.User.Identity.Name, "IDPallet")
        pallet.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

        If Not pallet.Err Then
            producto = pallet.IDProducto
        End If

        Return producto
    End Function

    ''' <summary>
    ''' Builds OptIngreso, the twelve-field option string that the verification screens run on, from
    ''' the ingress configuration for the stored document's warehouse, company and entry type plus
    ''' the current pallet's product. It depends on IDBodegaDocto, IDCiaDocto, IDTipoIngreso and
    ''' IDPallet being written first, as verificaDocumento, validaPallet and cmdAceptaPallet_Click
    ''' do. On success it calls resetCampos; on failure it shows the error form with resume set to
    ''' the menu.
    ''' </summary>
    Private Sub verificaConfiguracionIngreso()
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim crear As ConfiguracionIngreso_Class = New ConfiguracionIngreso_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim cadenaCaptura2 As String
        Dim OpcIngreso As String

        'Obtiene la configuracion de ingreso dada la compañia, bodega, tipo de ingreso
        variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodegaDocto")
        crear.IDBodega = CType(variables.Valor, Long)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDCiaDocto")
        crear.IDCompania = CType(variables.Valor, Long)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDTipoIngreso")
        crear.IDTipoIngreso = CType(variables.Valor, Integer)

        cadenaCaptura2 = variables.ObtieneValor(Me.User.Identity.Name, "DatosConjunto")

        crear.IDProducto = ProductoPallet()

        crear.SeleccionaProceso()

        If Not crear.Err Then
            ' Field order follows tipoCampo: 1 show data, 2 quantity (fixed to SI, so quantity is
            ' always checked), 3 product, 4 quality state, 5 to 7 the three lots, 8 and 9 units
            ' per box and boxes per pallet, 10 expiry date, 11 automatic location, 12 expiry days.
            ' OpcIngreso starts as Nothing, which concatenation treats as empty.
            OpcIngreso = OpcIngreso & crear.MostrarDatosVerificacion & ", "
            OpcIngreso = OpcIngreso & "SI, "

            OpcIngreso = OpcIngreso & crear.VerificaProducto & ", "
            OpcIngreso = OpcIngreso & crear.VerificaEstadoCalidad & ", "
            OpcIngreso = OpcIngreso & crear.VerificaLoteFabricante & ", "
            OpcIngreso = OpcIngreso & crear.VerificaLoteProveedor & ", "
            OpcIngreso = OpcIngreso & crear.VerificaLoteInterno & ", "
            OpcIngreso = OpcIngreso & crear.VerificaArmado & ", "
            OpcIngreso = OpcIngreso & crear.VerificaArmado & ", "
            OpcIngreso = OpcIngreso & crear.VerificaFechaCaducidad & ", "
            OpcIngreso = OpcIngreso & crear.UbicacionAutomatica & ", "
            OpcIngreso = OpcIngreso & crear.DiasCaducidad.ToString
            variables.Escribe(Me.User.Identity.Name, "OptIngreso", OpcIngreso)

            ' Runs after OptIngreso is written because resetCampos reads it to decide which inputs
            ' to show.
            Me.resetCampos()
        Else
            ' The error path leaves any earlier OptIngreso in place and points the error form's
            ' resume to the menu.
            lblMsgError.Text = crear.ErrorStr
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
            Me.ActiveForm = Me.frmError
        End If

    End Sub

    ''' <summary>
    ''' Reads the same ingress configuration as verificaConfiguracionIngreso, but for document
    ''' reception: the product comes from field 3 of DatosConjunto instead of the pallet record, and
    ''' the six reception settings are both returned and written to the per-user store under their
    ''' own names. On failure it sets errorConfigRecepcion and the error label, and the returned
    ''' structure keeps its default field values.
    ''' </summary>
    Private Function verificaConfiguracionIngresoRecepcion() As configDoctoRecibe
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim crear As ConfiguracionIngreso_Class = New ConfiguracionIngreso_Class
        Dim cadenaCaptura2 As String

        Dim opciones As configDoctoRecibe

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodegaDocto")
        crear.IDBodega = CDbl(variables.Valor)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDCiaDocto")
        crear.IDCompania = CDbl(variables.Valor)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDTipoIngreso")
        crear.IDTipoIngreso = CType(variables.Valor, Integer)

        cadenaCaptura2 = variables.ObtieneValor(Me.User.Identity.Name, "DatosConjunto")
        crear.IDProducto = parametro(cadenaCaptura2, tipoCampo.producto)

        crear.SeleccionaProceso()

        If Not crear.Err Then
            opciones.calidad = crear.IDEstadoCalidad
            variables.Escribe(Me.User.Identity.Name, "IDEstadoCalidad", crear.IDEstadoCalidad)

            opciones.contenedor = crear.IDTipoContenedor
            variables.Escribe(Me.User.Identity.Name, "IDTipoContenedor", CStr(crear.IDTipoContenedor))

            opciones.niveletiquetas = crear.IDNivelImpresion
            variables.Escribe(Me.User.Identity.Name, "IDNivelImpresion", CStr(crear.IDNivelImpresion))

            opciones.mostrardatosverificacion = crear.MostrarDatosVerificacion
            variables.Escribe(Me.User.Identity.Name, "MostrarDatosVerificacion", crear.MostrarDatosVerificacion)

            opciones.verificacionautomatica = crear.VerificacionAutomatica
            variables.Escribe(Me.User.Identity.Name, "VerificacionAutomatica", crear.VerificacionAutomatica)

            opciones.ubicacionautomatica = crear.UbicacionAutomatica
            variables.Escribe(Me.User.Identity.Name, "UbicacionAutomatica", crear.UbicacionAutomatica)
        Else
            errorConfigRecepcion = True
            CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label).Text = crear.ErrorStr
        End If

        crear = Nothing

        Return opciones
    End Function

    ''' <summary>
    ''' Fills the document list with the inbound documents waiting at dock _idAnden in the user's
    ''' warehouse and returns True only when at least one row came back. An empty result or a lookup
    ''' error leaves the list unbound, sets lblErrorMsg and returns False, so callers can keep the
    ''' flow at dock selection.
    ''' </summary>
    Private Function listaDoctosPorAnden(ByVal _idAnden As Long) As Boolean
        Dim olDoctosIngreso As ObjectList = CType(Me.PanelDoctoIngreso.Content.FindControl("olDoctosIngreso"), ObjectList)
        Dim RecepcionIngreso As RecepcionDoctoIngreso_Class = New RecepcionDoctoIngreso_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim dts As DataSet
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        ' IDBodega is written by _usuarioBodega during the first load of the page.
        variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        RecepcionIngreso.IDBodega = CType(variables.Valor, Long)

        RecepcionIngreso.IDAnden = CType(_idAnden, Integer)
        dts = RecepcionIngreso.Selecciona(RecepcionDoctoIngreso_Class.OpcionConsulta.SeleccionaXAnden)

        If Not RecepcionIngreso.Err Then
            If dts.Tables(0).Rows.Count > 0 Then
                olDoctosIngreso.DataSource = dts
                olDoctosIngreso.DataBind()

                Return True
            Else
                lblMsgError.Text = "No existen documentos por recibir en el anden seleccionado."
                Return False
            End If
        Else
            lblMsgError.Text = RecepcionIngreso.ErrorStr
            Return False
        End If

    End Function

    ''' <summary>
    ''' Receives the document chosen from the list. It gathers the stored document, role, dock
    ''' location and warehouse ids, loads the reception settings, and lets the
    ''' verificacionautomatica and ubicacionautomatica pair pick which Ingreso_Class operation runs
    ''' and which form the flow resumes at. It returns False when configuration or the operation
    ''' fails, with FormaActual pointing back to frmDoctoIngreso; the branch taken writes its
    ''' outcome into lblErrorMsg.
    ''' </summary>
    Private Function recepcionDocumento() As Boolean
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim ingreso As Ingreso_Class = New Ingreso_Class
        Dim info As configDoctoRecibe
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDDocto")
        Dim documento As String = variables.Valor

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
        Dim rol As Integer = variables.Valor

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDUbicacion")
        ' IDUbicacion was stored by Ubicacion when the dock was accepted in cmdAndenAceptar_Click.
        Dim idUbicacion As Long = variables.Valor

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        Dim bodega As Long = variables.Valor

        info = Me.verificaConfiguracionIngresoRecepcion()

        ' Stops before any ingress call when the configuration lookup failed; its error text is
        ' already on the label.
        If errorConfigRecepcion Then
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDoctoIngreso")
            Return False
        End If

        ' Four (verification, location) combinations: NO/NO and NO/SI both run CreaIngreso and
        ' continue at pallet selection for manual verification; SI/NO runs CreaIngresoConVerifica
        ' and SI/SI runs CreaIngresoConVerificaUbicaConfirma, both ending at the menu. A value
        ' other than SI or NO matches no branch, so no ingress call is made.
        If info.ubicacionautomatica = "NO" And info.verificacionautomatica = "NO" Then
            ingreso.CreaIngreso(documento, bodega, Me.User.Identity.Name, info.contenedor, info.calidad, idUbicacion, rol, info.niveletiquetas, Nothing, Nothing)
            lblMsgError.Text = "Ingreso de producto terminado con exito, prosiga con la verificacion"
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
        End If

        If info.verificacionautomatica = "SI" And info.ubicacionautomatica = "NO" Then
            ingreso.CreaIngresoConVerifica(documento, bodega, Me.User.Identity.Name, info.contenedor, info.calidad, idUbicacion, rol, info.niveletiquetas, Nothing, Nothing)
            lblMsgError.Text = "Ingreso y verificacion de producto terminado con exito, prosiga con el arrastre."
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
        End If

        If info.verificacionautomatica = "SI" And info.ubicacionautomatica = "SI" Then
            ingreso.CreaIngresoConVerificaUbicaConfirma(documento, bodega, Me.User.Identity.Name, info.contenedor, info.calidad, idUbicacion, rol, info.niveletiquetas, Nothing, Nothing)
            lblMsgError.Text = "Ingreso, verificacion y arrastre de producto terminado con exito, proceso completo."
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
        End If

        If info.verificacionautomatica = "NO" And info.ubicacionautomatica = "SI" Then
            ingreso.CreaIngreso(documento, bodega, Me.User.Identity.Name, info.contenedor, info.calidad, idUbicacion, rol, info.niveletiquetas, Nothing, Nothing)
            lblMsgError.Text = "Ingreso de producto terminado con exito, prosiga con la verificacion"
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
        End If

        ' An ingress error replaces the success text set above and sends the resume back to the
        ' document list.
        If ingreso.Err Then
            lblMsgError.Text = ingreso.ErrorStr
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDoctoIngreso")
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Looks up the location tied to dock _idAnden in the user's warehouse and stores it as
    ''' IDUbicacion for recepcionDocumento; returns False, storing nothing, when the lookup fails.
    ''' </summary>
    Private Function Ubicacion(ByVal _idAnden As Long) As Boolean
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim UbicacionPorAnden As UbicacionAnden_Class = New UbicacionAnden_Class
        variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
        UbicacionPorAnden.IDBodega = variables.Valor
        UbicacionPorAnden.IDAnden = CType(_idAnden, Integer)

        UbicacionPorAnden.SeleccionaProceso(UbicacionAnden_Class.OpcionConsulta.SeleccionaXAnden)
        If Not UbicacionPorAnden.Err Then
            variables.Escribe(Me.User.Identity.Name, "IDUbicacion", CStr(UbicacionPorAnden.IDUbicacion))
            Ubicacion = True
        Else
            Ubicacion = False
        End If

        UbicacionPorAnden = Nothing
        variables = Nothing
    End Function

    ''' <summary>
    ''' Decides whether a submit of the verification form carries any data. It returns False only
    ''' when the pallet id box has text and every other input is empty, and cmdConfirmaAceptar_Click
    ''' then skips aduana; hidden inputs that resetCampos fills with a fixed value count as
    ''' non-empty.
    ''' </summary>
    Private Function verificaEnter() As Boolean
        Dim ConjuntoID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim Cantidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim IDProducto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtIDProducto"), TextBox)
        Dim EstadoCalidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtEstadoCalidad"), TextBox)
        Dim LoteFabricante As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim LoteProveedor As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim LoteInterno As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim UnidadesPorCaja As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim CajasPorConjunto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim FechaCaducidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)

        If ConjuntoID.Text <> Nothing And Cantidad.Text = Nothing And IDProducto.Text = Nothing And EstadoCalidad.Text = Nothing And LoteFabricante.Text = Nothing And LoteProveedor.Text = Nothing And _
            LoteInterno.Text = Nothing And UnidadesPorCaja.Text = Nothing And CajasPorConjunto.Text = Nothing And FechaCaducidad.Text = Nothing Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Compares the entered fields with the pallet record (DatosConjunto) as enabled by OptIngreso
    ''' and returns True only when every enabled field is accepted. Quantity, quality state, the two
    ''' external lots and the expiry date use a two-try scheme kept in DatosCaptura: a first entry
    ''' that matches the record is accepted, a first entry that differs is remembered and rejected,
    ''' and a second entry equal to the remembered one is accepted. Accepted inputs are hidden;
    ''' rejected ones are mostly cleared for re-entry.
    ''' </summary>
    Private Function verificaPallet() As Boolean
        Dim variables As New VariablesRF_Class
        Dim lblMsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim Verifica As Boolean = True
        Dim OpcIngreso As String
        Dim ConjuntoID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim ConjuntoIDLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        Dim Cantidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim CantidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblCantidad"), Label)
        Dim IDProducto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtIDProducto"), TextBox)
        Dim IDProductoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblIDProducto"), Label)
        Dim EstadoCalidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtEstadoCalidad"), TextBox)
        Dim EstadoCalidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblEstadoCalidad"), Label)
        Dim LoteFabricante As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim LoteFabricanteLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteFabricante"), Label)
        Dim LoteProveedor As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim LoteProveedorLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteProveedor"), Label)
        Dim LoteInterno As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim LoteInternoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteInterno"), Label)
        Dim UnidadesPorCaja As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim UnidadesPorCajaLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblUnidadesPorCaja"), Label)
        Dim CajasPorConjunto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim CajasPorConjuntoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblCajasPorConjunto"), Label)
        Dim FechaCaducidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim FechaCaducidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblFechaCaducidad"), Label)
        Dim CadenaCapturada As String
        Dim CadenaConjunto As String

        ' OptIngreso gives the enabled checks, DatosCaptura the per-field capture state (empty =
        ' not tried, a value = first try remembered, # = accepted), and DatosConjunto the expected
        ' pallet values.
        variables.SeleccionaProceso(Me.User.Identity.Name, "OptIngreso")
        OpcIngreso = variables.Valor

        variables.SeleccionaProceso(Me.User.Identity.Name, "DatosCaptura")
        CadenaCapturada = variables.Valor

        variables.SeleccionaProceso(Me.User.Identity.Name, "DatosConjunto")
        CadenaConjunto = variables.Valor

        ' Field 2 of OptIngreso is always SI, so quantity is checked on every submit until
        ' accepted.
        If parametro(OpcIngreso, tipoCampo.cantidad) = "SI" Then
            If Trim(parametro(CadenaCapturada, tipoCampo.cantidad)) = Nothing Then
                ' First try: the quantity may not exceed units per box times boxes per pallet.
                ' With 10 units, 12 boxes and a recorded quantity of 100, entering 130 (over 120)
                ' is rejected and cleared without being remembered, 100 is accepted and marked #,
                ' and 98 is remembered and rejected while the text stays in the box.
                If CLng(Cantidad.Text) > (CLng(parametro(CadenaConjunto, tipoCampo.unidadXcaja)) * CLng(parametro(CadenaConjunto, tipoCampo.cajaXconjunto))) Then
                    Verifica = False
                    Cantidad.Text = Nothing
                ElseIf CLng(Cantidad.Text) = CLng(parametro(CadenaConjunto, tipoCampo.cantidad)) Then
                    CantidadLbl.Visible = False
                    Cantidad.Visible = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.cantidad, "#")
                Else
                    Verifica = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.cantidad, Cantidad.Text)
                End If
            Else
                ' Second try, skipped once the slot is #: re-entering the remembered 98 accepts it
                ' even though it differs from the record; anything else writes a blank back, so
                ' the next submit is judged as a first try again.
                If Trim(parametro(CadenaCapturada, tipoCampo.cantidad)) <> "#" Then
                    If Trim(parametro(CadenaCapturada, tipoCampo.cantidad)) = Trim(Cantidad.Text) Then
                        CantidadLbl.Visible = False
                        Cantidad.Visible = False
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.cantidad, "#")
                    Else
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.cantidad, " ")
                        Cantidad.Text = Nothing
                        Verifica = False
                    End If
                End If
            End If
        End If

        ' Uppercased before comparison, so the stored pallet value has to be uppercase to match.
        EstadoCalidad.Text = UCase(EstadoCalidad.Text)
        If parametro(OpcIngreso, tipoCampo.estadocalidad) = "SI" Then
            If Trim(parametro(CadenaCapturada, tipoCampo.estadocalidad)) = Nothing Then
                If EstadoCalidad.Text = parametro(CadenaConjunto, tipoCampo.estadocalidad) Then
                    EstadoCalidadLbl.Visible = False
                    EstadoCalidad.Visible = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.estadocalidad, "#")
                Else
                    Verifica = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.estadocalidad, EstadoCalidad.Text)
                End If
            Else
                If Trim(parametro(CadenaCapturada, tipoCampo.estadocalidad)) <> "#" Then
                    If Trim(parametro(CadenaCapturada, tipoCampo.estadocalidad)) = Trim(EstadoCalidad.Text) Then
                        EstadoCalidadLbl.Visible = False
                        EstadoCalidad.Visible = False
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.estadocalidad, "#")
                    Else
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.estadocalidad, " ")
                        EstadoCalidad.Text = Nothing
                        Verifica = False
                    End If
                End If
            End If
        End If

        LoteFabricante.Text = UCase(LoteFabricante.Text)
        ' The lots and the expiry date accept SI or OB. With SI a first entry equal to the record
        ' is accepted and hidden; with OB that same entry is cleared and rejected without being
        ' remembered, so acceptance comes only through the remembered second try.
        If parametro(OpcIngreso, tipoCampo.lotefabricante) = "SI" Or parametro(OpcIngreso, tipoCampo.lotefabricante) = "OB" Then
            If Trim(parametro(CadenaCapturada, tipoCampo.lotefabricante)) = Nothing Then
                If LoteFabricante.Text = parametro(CadenaConjunto, tipoCampo.lotefabricante) Then
                    If parametro(OpcIngreso, tipoCampo.lotefabricante) = "SI" Then
                        LoteFabricanteLbl.Visible = False
                        LoteFabricante.Visible = False
                        modificaParametro(CadenaCapturada, tipoCampo.lotefabricante, "#")
                    Else
                        LoteFabricante.Text = Nothing
                        Verifica = False
                    End If
                Else
                    Verifica = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.lotefabricante, LoteFabricante.Text)
                End If
            Else
                If Trim(parametro(CadenaCapturada, tipoCampo.lotefabricante)) <> "#" Then
                    If Trim(parametro(CadenaCapturada, tipoCampo.lotefabricante)) = Trim(LoteFabricante.Text) Then
                        LoteFabricanteLbl.Visible = False
                        LoteFabricante.Visible = False
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.lotefabricante, "#")
                    Else
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.lotefabricante, " ")
                        LoteFabricante.Text = Nothing
                        Verifica = False
                    End If
                End If
            End If
        End If

        LoteProveedor.Text = UCase(LoteProveedor.Text)
        If parametro(OpcIngreso, tipoCampo.loteproveedor) = "SI" Or parametro(OpcIngreso, tipoCampo.loteproveedor) = "OB" Then
            If Trim(parametro(CadenaCapturada, tipoCampo.loteproveedor)) = Nothing Then
                If LoteProveedor.Text = parametro(CadenaConjunto, tipoCampo.loteproveedor) Then
                    If parametro(OpcIngreso, tipoCampo.loteproveedor) = "SI" Then
                        LoteProveedorLbl.Visible = False
                        LoteProveedor.Visible = False
                        modificaParametro(CadenaCapturada, tipoCampo.loteproveedor, "#")
                    Else
                        LoteProveedor.Text = Nothing
                        Verifica = False
                    End If
                Else
                    Verifica = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.loteproveedor, LoteProveedor.Text)
                End If
            Else
                If Trim(parametro(CadenaCapturada, tipoCampo.loteproveedor)) <> "#" Then
                    If Trim(parametro(CadenaCapturada, tipoCampo.loteproveedor)) = Trim(LoteProveedor.Text) Then
                        LoteProveedorLbl.Visible = False
                        LoteProveedor.Visible = False
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.loteproveedor, "#")
                    Else
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.loteproveedor, " ")
                        LoteProveedor.Text = Nothing
                        Verifica = False
                    End If
                End If
            End If
        End If

        ' The expiry date is compared as plain text, so it must be typed exactly as DatosConjunto
        ' renders the pallet date, not merely name the same day.
        If parametro(OpcIngreso, tipoCampo.fechacaducidad) = "SI" Or parametro(OpcIngreso, tipoCampo.fechacaducidad) = "OB" Then
            If Trim(parametro(CadenaCapturada, tipoCampo.fechacaducidad)) = Nothing Then
                If FechaCaducidad.Text = parametro(CadenaConjunto, tipoCampo.fechacaducidad) Then
                    If parametro(OpcIngreso, tipoCampo.fechacaducidad) = "SI" Then
                        FechaCaducidadLbl.Visible = False
                        FechaCaducidad.Visible = False
                        modificaParametro(CadenaCapturada, tipoCampo.fechacaducidad, "#")
                    Else
                        FechaCaducidad.Text = Nothing
                        Verifica = False
                    End If
                Else
                    Verifica = False
                    CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.fechacaducidad, FechaCaducidad.Text)
                End If
            Else
                If Trim(parametro(CadenaCapturada, tipoCampo.fechacaducidad)) <> "#" Then
                    If Trim(parametro(CadenaCapturada, tipoCampo.fechacaducidad)) = Trim(FechaCaducidad.Text) Then
                        FechaCaducidadLbl.Visible = False
                        FechaCaducidad.Visible = False
                        modificaParametro(CadenaCapturada, tipoCampo.fechacaducidad, "#")
                    Else
                        CadenaCapturada = modificaParametro(CadenaCapturada, tipoCampo.fechacaducidad, " ")
                        FechaCaducidad.Text = Nothing
                        Verifica = False
                    End If
                End If
            End If
        End If

        ' Product, internal lot, units per box and boxes per pallet get a single check against the
        ' record with no remembered attempt: a mismatch clears the input and fails every submit
        ' until it matches.
        If parametro(OpcIngreso, tipoCampo.producto) = "SI" Then
            If IDProducto.Text = parametro(CadenaConjunto, tipoCampo.producto) Then
                IDProductoLbl.Visible = False
                IDProducto.Visible = False
            Else
                Verifica = False
                IDProducto.Text = Nothing
            End If
        End If

        LoteInterno.Text = UCase(LoteInterno.Text)
        If parametro(OpcIngreso, tipoCampo.loteinterno) = "SI" Then
            If LoteInterno.Text = parametro(CadenaConjunto, tipoCampo.loteinterno) Then
                LoteInternoLbl.Visible = False
                LoteInterno.Visible = False
            Else
                Verifica = False
                LoteInterno.Text = Nothing
            End If
        End If

        ' Text comparison, so 05 does not match a stored 5.
        If parametro(OpcIngreso, tipoCampo.unidadXcaja) = "SI" Then
            If UnidadesPorCaja.Text = parametro(CadenaConjunto, tipoCampo.unidadXcaja) Then
                UnidadesPorCajaLbl.Visible = False
                UnidadesPorCaja.Visible = False
            Else
                Verifica = False
                UnidadesPorCaja.Text = Nothing
            End If
        End If

        If parametro(OpcIngreso, tipoCampo.cajaXconjunto) = "SI" Then
            If CajasPorConjunto.Text = parametro(CadenaConjunto, tipoCampo.cajaXconjunto) Then
                CajasPorConjuntoLbl.Visible = False
                CajasPorConjunto.Visible = False
            Else
                Verifica = False
                CajasPorConjunto.Text = Nothing
            End If
        End If

        ' Written on every outcome so the two-try state survives to the next request.
        variables.Escribe(Me.User.Identity.Name, "DatosCaptura", CadenaCapturada)

        Return Verifica
    End Function

    ''' <summary>
    ''' Loads the pallet stored as IDPallet and writes DatosConjunto: quantity, product, quality
    ''' state, the three lots, units per box, boxes per pallet and expiry date, in tipoCampo order.
    ''' A lookup failure leaves DatosConjunto as it was, shows the error form and resumes at pallet
    ''' selection.
    ''' </summary>
    Private Sub datosConjunto()
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim pallet As Conjunto_Class = New Conjunto_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim configuracion As String

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
        pallet.IDConjunto = variables.Valor

        pallet.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not pallet.Err Then
            ' Position 1 carries no pallet data; the # fills it so the following values keep their
            ' tipoCampo positions.
            configuracion = "#, "
            configuracion = configuracion & CStr(pallet.Cantidad) & ", "
            configuracion = configuracion & pallet.IDProducto & ", "
            configuracion = configuracion & pallet.IDEstadoCalidad & ", "
            configuracion = configuracion & pallet.LoteFabricante & ", "
            configuracion = configuracion & pallet.LoteProveedor & ", "
            configuracion = configuracion & pallet.LoteInterno & ", "
            configuracion = configuracion & CStr(pallet.UnidadXCaja) & ", "
            configuracion = configuracion & CStr(pallet.CajaXConjunto) & ", "
            configuracion = configuracion & CStr(pallet.FechaCaducidad)

            variables.Escribe(Me.User.Identity.Name, "DatosConjunto", configuracion)
        Else
            lblMsgError.Text = pallet.ErrorStr
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
            Me.ActiveForm = Me.frmError
        End If

        pallet = Nothing
        variables = Nothing
    End Sub

    ''' <summary>
    ''' Prepares the verification form for the current pallet: clears the capture state, shows the
    ''' pallet id as a label, and for each field shows or hides its input according to OptIngreso,
    ''' prefilling visible inputs from DatosConjunto when option 1 is SI. It runs when a pallet is
    ''' accepted, after each verified pallet, on cancel and when switching back to dock selection.
    ''' </summary>
    Private Sub resetCampos()
        'Reinicio de pantallas
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim ConjuntoID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim ConjuntoIDLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        Dim Cantidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim CantidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblCantidad"), Label)
        Dim IDProducto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtIDProducto"), TextBox)
        Dim IDProductoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblIDProducto"), Label)
        Dim EstadoCalidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtEstadoCalidad"), TextBox)
        Dim EstadoCalidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblEstadoCalidad"), Label)
        Dim LoteFabricante As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim LoteFabricanteLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteFabricante"), Label)
        Dim LoteProveedor As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim LoteProveedorLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteProveedor"), Label)
        Dim LoteInterno As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim LoteInternoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblLoteInterno"), Label)
        Dim UnidadesPorCaja As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim UnidadesPorCajaLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblUnidadesPorCaja"), Label)
        Dim CajasPorConjunto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim CajasPorConjuntoLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblCajasPorConjunto"), Label)
        Dim FechaCaducidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)
        Dim FechaCaducidadLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblFechaCaducidad"), Label)
        Dim OpcIngreso As String
        Dim CadenaCapturada As String
        Dim DatosDelConjunto As String = Nothing

        variables.SeleccionaProceso(Me.User.Identity.Name, "OptIngreso")
        OpcIngreso = variables.Valor

        ' Eleven blank slots, one per tipoCampo position up to 11; parametro reads each as empty,
        ' meaning not yet tried.
        CadenaCapturada = " , , , , , , , , , , "
        variables.Escribe(Me.User.Identity.Name, "DatosCaptura", CadenaCapturada)

        variables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
        ConjuntoIDLbl.Text = variables.Valor
        ConjuntoID.Visible = False
        ConjuntoIDLbl.Visible = True

        ' With option 1 set to SI the pallet data is loaded now and used to prefill the visible
        ' inputs; otherwise DatosDelConjunto stays Nothing and the inputs start empty.
        If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
            datosConjunto()
            variables.SeleccionaProceso(Me.User.Identity.Name, "DatosConjunto")
            DatosDelConjunto = variables.Valor
        End If

        ' Quantity has no hide branch because option 2 is always SI.
        If parametro(OpcIngreso, tipoCampo.cantidad) = "SI" Then
            CantidadLbl.Visible = True
            Cantidad.Text = Nothing
            Cantidad.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                Cantidad.Text = parametro(DatosDelConjunto, tipoCampo.cantidad)
            End If
        End If

        If parametro(OpcIngreso, tipoCampo.producto) = "SI" Then
            IDProductoLbl.Visible = True
            IDProducto.Text = Nothing
            IDProducto.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                IDProducto.Text = parametro(DatosDelConjunto, tipoCampo.producto)
            End If
        Else
            IDProductoLbl.Visible = False
            IDProducto.Text = Nothing
            IDProducto.Visible = False
        End If

        If parametro(OpcIngreso, tipoCampo.estadocalidad) = "SI" Then
            EstadoCalidadLbl.Visible = True
            EstadoCalidad.Text = Nothing
            EstadoCalidad.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                EstadoCalidad.Text = parametro(DatosDelConjunto, tipoCampo.estadocalidad)
            End If
        Else
            EstadoCalidadLbl.Visible = False
            ' When quality state is not checked, a fixed A stays in the hidden input and aduana
            ' later sends it to VerificaIngreso as the quality state.
            EstadoCalidad.Text = "A"
            EstadoCalidad.Visible = False
        End If

        If parametro(OpcIngreso, tipoCampo.lotefabricante) = "SI" Or parametro(OpcIngreso, tipoCampo.lotefabricante) = "OB" Then
            LoteFabricanteLbl.Visible = True
            LoteFabricante.Text = Nothing
            LoteFabricante.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                LoteFabricante.Text = parametro(DatosDelConjunto, tipoCampo.lotefabricante)
            End If
        Else
            LoteFabricanteLbl.Visible = False
            LoteFabricante.Text = Nothing
            LoteFabricante.Visible = False
        End If

        If parametro(OpcIngreso, tipoCampo.loteproveedor) = "SI" Or parametro(OpcIngreso, tipoCampo.loteproveedor) = "OB" Then
            LoteProveedorLbl.Visible = True
            LoteProveedor.Text = Nothing
            LoteProveedor.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                LoteProveedor.Text = parametro(DatosDelConjunto, tipoCampo.loteproveedor)
            End If
        Else
            LoteProveedorLbl.Visible = False
            LoteProveedor.Text = Nothing
            LoteProveedor.Visible = False
        End If

        If parametro(OpcIngreso, tipoCampo.loteinterno) = "SI" Then
            LoteInternoLbl.Visible = True
            LoteInterno.Text = Nothing
            LoteInterno.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                LoteInterno.Text = parametro(DatosDelConjunto, tipoCampo.loteinterno)
            End If
        Else
            LoteInternoLbl.Visible = False
            LoteInterno.Text = Nothing
            LoteInterno.Visible = False
        End If

        If parametro(OpcIngreso, tipoCampo.unidadXcaja) = "SI" Then
            UnidadesPorCajaLbl.Visible = True
            UnidadesPorCaja.Text = Nothing
            UnidadesPorCaja.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                UnidadesPorCaja.Text = parametro(DatosDelConjunto, tipoCampo.unidadXcaja)
            End If
        Else
            UnidadesPorCajaLbl.Visible = False
            UnidadesPorCaja.Visible = False
            ' aduana converts this input with CDbl, and the boxes-per-pallet input with CLng, even
            ' when they are hidden; 0 gives them convertible text.
            UnidadesPorCaja.Text = "0"
        End If

        If parametro(OpcIngreso, tipoCampo.cajaXconjunto) = "SI" Then
            CajasPorConjuntoLbl.Visible = True
            CajasPorConjunto.Text = Nothing
            CajasPorConjunto.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                CajasPorConjunto.Text = parametro(DatosDelConjunto, tipoCampo.cajaXconjunto)
            End If
        Else
            CajasPorConjuntoLbl.Visible = False
            CajasPorConjunto.Visible = False
            CajasPorConjunto.Text = "0"
        End If

        If parametro(OpcIngreso, tipoCampo.fechacaducidad) = "SI" Or parametro(OpcIngreso, tipoCampo.fechacaducidad) = "OB" Then
            FechaCaducidadLbl.Visible = True
            FechaCaducidad.Text = Nothing
            FechaCaducidad.Visible = True
            If parametro(OpcIngreso, tipoCampo.muestradatos) = "SI" Then
                FechaCaducidad.Text = parametro(DatosDelConjunto, tipoCampo.fechacaducidad)
            End If
        Else
            FechaCaducidadLbl.Visible = False
            FechaCaducidad.Text = Nothing
            FechaCaducidad.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Checks a product code with Producto_Class.ValidaProducto, passing the session Cia value as
    ''' the first argument, the code twice and False as the last argument. Because sIDProducto is
    ''' ByRef, Producto2's value after the call replaces the caller's value; when a TextBox.Text is
    ''' passed, Visual Basic copies that value back into the text box.
    ''' </summary>
    Private Function validaProducto(ByRef sIDProducto As Object) As Boolean
        Dim Producto As Producto_Class = New Producto_Class

        Dim Bodega As Long = Me.Session("Cia")
        Dim Producto1 As String = sIDProducto
        Dim Producto2 As String = sIDProducto
        Dim BuscaMatriz As Boolean = False
        Dim AceptaProducto As Boolean = True

        If Producto.ValidaProducto(Bodega, Producto1, Producto2, BuscaMatriz) = True Then
            AceptaProducto = True
        Else
            AceptaProducto = False
        End If

        sIDProducto = Producto2

        Return AceptaProducto
    End Function

    ''' <summary>
    ''' Checks the input formats before verificaPallet compares values: quantity must be numeric,
    ''' non-negative and free of commas; units per box and boxes per pallet numeric when enabled;
    ''' the product known when enabled and typed; the expiry date well formed and within the
    ''' expiry-days limit when enabled. Every check runs even after an earlier one fails, and each
    ''' failure overwrites lblErrorMsg, so the message shown is that of the last failing check.
    ''' </summary>
    Private Function validaDatos() As Boolean
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim validacion As Boolean = True

        Dim OpcIngreso As String

        Dim cadenaCaptura As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim cadenaCaptura2 As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtIDProducto"), TextBox)
        Dim cadenaCaptura3 As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtEstadoCalidad"), TextBox)
        Dim cadenaConjunto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim cadenaConjunto2 As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim cadenaConjunto3 As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)

        variables.SeleccionaProceso(Me.User.Identity.Name, "OptIngreso")
        OpcIngreso = variables.Valor

        'Hace las validaciones pertinentes con los datos de captura del usuario
        If cadenaCaptura.Text = Nothing Then
            ' An empty quantity becomes 0 and passes the checks below.
            cadenaCaptura.Text = 0
        End If

        If IsNumeric(cadenaCaptura.Text) = True Then
            If CDbl(cadenaCaptura.Text.Trim) >= 0 Then
                Dim inicio As Integer = 0
                ' IsNumeric accepts group separators such as 1,000, so commas are refused here; a
                ' comma would also split the field if the value reached DatosCaptura through
                ' modificaParametro.
                If cadenaCaptura.Text.Trim.IndexOf(",", inicio) = -1 Then
                    validacion = True
                Else
                    validacion = False
                    lblMsgError.Text = "La cantidad solo acepta numeros y punto."
                End If
            Else
                validacion = False
                lblMsgError.Text = "La cantidad debe ser mayor o igual a cero."
            End If
        Else
            validacion = False
            cadenaCaptura.Text = Nothing
            lblMsgError.Text = "La cantidad debe ser numerica."
        End If

        If parametro(OpcIngreso, tipoCampo.unidadXcaja) = "SI" Then
            If Not IsNumeric(cadenaConjunto.Text) Then
                validacion = False
                cadenaConjunto.Text = Nothing
                lblMsgError.Text = "Unidades x caja debe ser numerica."
            End If
        End If

        If parametro(OpcIngreso, tipoCampo.cajaXconjunto) = "SI" Then
            If Not IsNumeric(cadenaConjunto2.Text) Then
                validacion = False
                cadenaConjunto2.Text = Nothing
                lblMsgError.Text = "Cajas x conjunto debe ser numerica."
            End If
        End If

        ' An empty product input is not checked here; verificaPallet then rejects it against the
        ' record.
        If parametro(OpcIngreso, tipoCampo.producto) = "SI" Then
            If cadenaCaptura2.Text <> Nothing Then
                If Not validaProducto(cadenaCaptura2.Text) Then
                    validacion = False
                    lblMsgError.Text = "El producto indicado no existe en el sistema."
                End If
            End If
        End If

        ' The expiry-day limit comes from field 12 of OptIngreso; an empty date is not checked
        ' here.
        If parametro(OpcIngreso, tipoCampo.fechacaducidad) = "SI" Or parametro(OpcIngreso, tipoCampo.fechacaducidad) = "OB" Then
            If cadenaConjunto3.Text <> Nothing Then
                If Not General_Module.ValidaFecha(cadenaConjunto3.Text) Then
                    validacion = False
                    lblMsgError.Text = "Formato de fecha caducidad incorrecto."
                Else
                    If Not General_Module.ValidaDiasCaducidad(cadenaConjunto3.Text, CInt(parametro(OpcIngreso, tipoCampo.DiasCaducidad)), lblMsgError.Text) Then
                        validacion = False
                    End If
                End If
            End If
        End If

        Return validacion
    End Function

    ''' <summary>
    ''' Assigns the verified pallet a location and then confirms it for the given role; confirmation
    ''' runs only when assignment succeeded. Success resets the form and returns to pallet
    ''' selection, and either failure shows the error form with resume set to pallet selection.
    ''' </summary>
    Private Sub UbicacionAutomatica(ByVal _IDRol As Long)
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim PalletID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim lblMsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim UbicaPallet As Ubica_Class = New Ubica_Class

        UbicaPallet.AsignaUbicacion(PalletID.Text, Me.User.Identity.Name, _IDRol)

        If Not UbicaPallet.Err Then
            Dim UbicaConfirma As ConfirmaUbica_Class = New ConfirmaUbica_Class

            UbicaConfirma.ConfirmaUbicacion(PalletID.Text, Me.User.Identity.Name, _IDRol, 0)

            If Not UbicaConfirma.Err Then
                ' resetCampos reads IDPallet, which frmSeleccionaPallet_Activate clears when that
                ' form is activated, so the reset comes before the form switch.
                Me.resetCampos()
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                Me.ActiveForm = Me.frmSeleccionaPallet
            Else
                lblMsgError.Text = UbicaConfirma.ErrorStr
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                Me.ActiveForm = Me.frmError
            End If

            UbicaConfirma = Nothing
        Else
            lblMsgError.Text = UbicaPallet.ErrorStr
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
            Me.ActiveForm = Me.frmError
        End If

        UbicaPallet = Nothing

    End Sub

    ''' <summary>
    ''' Handles a submit of the verification form that carries data: format checks first, then
    ''' comparison with the pallet record, then the verification call. When verificaPallet rejects a
    ''' field the user stays on the form to retry; when verification succeeds the pallet is either
    ''' located automatically or the form is reset for the next pallet.
    ''' </summary>
    Private Sub aduana()
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        Dim PalletID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim PalletIDlbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        Dim lblMsgError As Label = CType(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Cantidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCantidad"), TextBox)
        Dim Producto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtIDProducto"), TextBox)
        Dim EstadoCalidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtEstadoCalidad"), TextBox)
        Dim LoteFabricante As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteFabricante"), TextBox)
        Dim LoteProveedor As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteProveedor"), TextBox)
        Dim LoteInterno As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtLoteInterno"), TextBox)
        Dim UnidadesPorCaja As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtUnidadesPorCaja"), TextBox)
        Dim CajasPorConjunto As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtCajasPorConjunto"), TextBox)
        Dim FechaCaducidad As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtFechaCaducidad"), TextBox)

        If Me.validaDatos Then
            variables.SeleccionaProceso(Me.User.Identity.Name, "DatosConjunto")
            ' cmdAceptaPallet_Click deletes DatosConjunto and resetCampos only reloads it when
            ' option 1 is SI, so it is loaded here on demand before verificaPallet reads it.
            If variables.Valor = Nothing Then
                Me.datosConjunto()
                variables.SeleccionaProceso(Me.User.Identity.Name, "DatosConjunto")
            End If

            If verificaPallet() Then
                Dim accion As VerificaIngreso_Class = New VerificaIngreso_Class
                variables.SeleccionaProceso(Me.User.Identity.Name, "IDRol")
                Dim IDRol As Long = variables.Valor

                ' Sends the typed values with NO as the fifth argument; the boxes and units inputs
                ' must hold convertible numbers, which come from the validaDatos numeric checks
                ' when shown or from the resetCampos defaults when hidden.
                accion.VerificaIngreso(PalletID.Text, Me.User.Identity.Name, Cantidad.Text, IDRol, "NO", Producto.Text, EstadoCalidad.Text, LoteFabricante.Text, _
                LoteProveedor.Text, LoteInterno.Text, FechaCaducidad.Text, CLng(CajasPorConjunto.Text), CDbl(UnidadesPorCaja.Text))

                If Not accion.Err Then
                    variables.SeleccionaProceso(Me.User.Identity.Name, "OptIngreso")
                    Dim OpcIngreso As String = variables.Valor

                    ' Option 11 of OptIngreso decides whether the pallet is located and confirmed
                    ' straight away.
                    If parametro(OpcIngreso, tipoCampo.ubicacionautomatica) = "SI" Then
                        UbicacionAutomatica(IDRol)
                    Else
                        resetCampos()
                        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                        Me.ActiveForm = Me.frmSeleccionaPallet
                    End If
                Else
                    lblMsgError.Text = accion.ErrorStr
                    variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                    Me.ActiveForm = Me.frmError
                End If

                accion = Nothing
            Else
                ' A rejected field keeps the verification form active, with the pallet id shown
                ' again as a label.
                PalletIDlbl.Text = PalletID.Text
                PalletID.Visible = False
                PalletIDlbl.Visible = True
            End If
        Else
            ' Format errors end at the error form, and its button resumes at pallet selection
            ' rather than at the verification form.
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
            Me.ActiveForm = Me.frmError
        End If

    End Sub

    ''' <summary>
    ''' Deletes every stored variable of the user, FormaActual included, then redirects to the
    ''' receiving menu, so nothing of the current flow is kept for the next visit.
    ''' </summary>
    Private Sub goBack()
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        variables.IDUsuario = Me.User.Identity.Name
        variables.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Shows the form named by the stored FormaActual; Menu leaves through goBack, and any other
    ''' value leaves the active form unchanged. The error form's button and Page_Load both use it to
    ''' resume the flow.
    ''' </summary>
    Private Sub errorResume()
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

        Select Case variables.Valor
            Case "frmSeleccionAnden"
                Me.ActiveForm = Me.frmSeleccionAnden
            Case "frmDoctoIngreso"
                Me.ActiveForm = Me.frmDoctoIngreso
            Case "frmSeleccionaPallet"
                Me.ActiveForm = Me.frmSeleccionaPallet
            Case "frmVerificacion"
                Me.ActiveForm = Me.frmVerificacion
            Case "Menu"
                goBack()
        End Select

    End Sub

    ''' <summary>
    ''' Reserves pallet palletID for verification, then loads the pallet and its inbound document
    ''' and stores that document's warehouse, company and entry type for
    ''' verificaConfiguracionIngreso. It returns True only when all three steps succeed, after
    ''' putting the id into the verification form's text box and label.
    ''' </summary>
    Private Function validaPallet(ByVal palletID As String) As Boolean
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim ConjuntoID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)
        Dim ConjuntoIDLbl As Label = CType(Me.PanelVerificacion.Content.FindControl("lblConjuntoID"), Label)
        Dim pallet As Conjunto_Class = New Conjunto_Class

        Dim Verifica As Boolean = False
        Dim Valida As VerificaIngreso_Class = New VerificaIngreso_Class

        ' The reservation is attempted first; if it fails nothing is looked up or stored.
        Valida.ApartaConjuntoParaVerifica(palletID, Me.User.Identity.Name, "NO")

        If Not Valida.Err Then
            pallet.IDConjunto = palletID
            pallet.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)

            If Not pallet.Err Then
                Dim dctoIngreso As DocumentoIngreso_Class = New DocumentoIngreso_Class
                dctoIngreso.IDDocumentoIngreso = pallet.IDDocumentoIngreso
                dctoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)

                If Not dctoIngreso.Err Then
                    variables.Escribe(Me.User.Identity.Name, "IDBodegaDocto", CStr(dctoIngreso.IDBodega))
                    variables.Escribe(Me.User.Identity.Name, "IDCiaDocto", CStr(dctoIngreso.IDCompania))
                    variables.Escribe(Me.User.Identity.Name, "IDTipoIngreso", CStr(dctoIngreso.IDTipoIngreso))

                    ConjuntoID.Text = palletID
                    ConjuntoIDLbl.Text = palletID
                    Verifica = True
                End If

                dctoIngreso = Nothing
                pallet = Nothing
            End If
            Return Verifica
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Guards each button handler against out-of-order posts: returns True when _pantalla equals
    ''' the stored FormaActual. Otherwise it sets an out-of-sequence message, rebuilds the stored
    ''' screen through _ActivaPantalla and returns False, after which the handler shows the error
    ''' form and its button resumes at the stored screen.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        variables.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")
        If _pantalla = variables.Valor Then
            Return True
        Else
            lblMsgError.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            Me._ActivaPantalla(variables.Valor)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks the user's role against one of two permission sets, chosen by whether the Paso query
    ''' parameter is present, sets the heading of the no-access panel to match, and records the
    ''' result as PermisoModulo SI or NO. When InicioProceso is False the denial message also names
    ''' the role and user.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        Dim Permiso As Boolean = False
        Dim seguridad As Seguridad_Class = New Seguridad_Class
        Dim lblMsgError As Label = CType(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim lblSubtitulo As Label = CType(PanelNoAcceso.Content.FindControl("lblTituloAcceso"), Label)
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim permisoModulo As Boolean = False

        If Me.Page.Request.QueryString.Get("Paso") = Nothing Then
            permisoModulo = seguridad.Valida(Me.User.Identity.Name, CType(Me.Session("Rol"), Integer), 1, 8, 13, 5)
            lblSubtitulo.Text = "Recepción de mercancias"
        Else
            permisoModulo = seguridad.Valida(Me.User.Identity.Name, CType(Me.Session("Rol"), Integer), 1, 8, 15, 5)
            lblSubtitulo.Text = "Verificación de pallet"
        End If

        If Not permisoModulo Then
            lblMsgError.Text = "No se tiene permiso para accesar a este modulo. "
            If Not InicioProceso Then
                lblMsgError.Text += " Verifique los permisos con el administrador del sistema para el rol "
                lblMsgError.Text += Me.Session("IDRol") + " y el usuario " + Me.User.Identity.Name
                lblMsgError.Text += " porque se quedo el proceso del modulo sin terminar"
            End If

            variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "NO")
        Else
            variables.Escribe(Me.User.Identity.Name, "PermisoModulo", "SI")
            Permiso = True
        End If

        variables = Nothing
        seguridad = Nothing

        Return Permiso
    End Function

    ''' <summary>
    ''' Rebuilds the server-side state a screen needs before it is shown. For frmDoctoIngreso it
    ''' rebinds the stored dock's document list when the list is empty; for frmVerificacion it
    ''' validates and reserves the stored pallet again, rebuilds OptIngreso and activates that form.
    ''' When either fails, FormaActual is moved one step back. Other screen names need no
    ''' preparation.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim olDoctosIng As ObjectList = CType(Me.PanelDoctoIngreso.Content.FindControl("olDoctosIngreso"), ObjectList)
        Dim CodigoConjunto As TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtPalletID"), TextBox)
        Dim Listado As Long

        Select Case _pantalla

            Case "frmDoctoIngreso"
                Try
                    ' DataSource is Nothing on a fresh request, so the late-bound access throws
                    ' and the count falls back to 0, which triggers the rebind.
                    Listado = olDoctosIng.DataSource.tables.count
                Catch ex As Exception
                    Listado = 0
                End Try

                If Listado = 0 Then
                    variables.SeleccionaProceso(Me.User.Identity.Name, "IDAnden")
                    ' If the dock has no documents left, the flow falls back to dock selection,
                    ' which errorResume then shows.
                    If Not Me.listaDoctosPorAnden(CLng(variables.Valor)) Then variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                End If

                Exit Select

            Case "frmVerificacion"
                variables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
                CodigoConjunto.Text = variables.Valor

                ' A failed validation clears the id and resumes at pallet selection instead.
                If Me.validaPallet(CodigoConjunto.Text) Then
                    variables.Escribe(Me.User.Identity.Name, "IDPallet", CodigoConjunto.Text)
                    variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                    Me.verificaConfiguracionIngreso()

                    Me.ActiveForm = Me.frmVerificacion
                Else
                    variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                    CodigoConjunto.Text = Nothing
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Runs on every request. On a non-postback request it checks permissions, redirects when
    ''' another page is stored as URL, records this page as URL, prepares the warehouse context, and
    ''' then either resumes at the stored FormaActual or starts a new flow. Postbacks skip all of
    ''' that and rely on the button handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CodigoConjunto As TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtPalletID"), TextBox)
        Dim GenericoRF As VariablesRF_Class = New VariablesRF_Class

        ' Created on each request, postbacks included, because addCommand adds this instance to
        ' the list when item commands are shown.
        Me.cmdRecibir = New System.Web.UI.MobileControls.ObjectListCommand("Recibir", "Recibir")

        If Not Me.Page.IsPostBack Then
            If Me.ValidaPermisos(True) Then
                GenericoRF.SeleccionaProceso(Me.User.Identity.Name, "URL")
                If Not GenericoRF.Err And GenericoRF.Valor <> Nothing Then
                    ' A different stored URL sends the user to that page, the one last recorded
                    ' for them.
                    If GenericoRF.Valor <> "/LORSANIX/Radio/Aduana/ra_ChkAduana.aspx" Then
                        Me.RedirectToMobilePage(GenericoRF.Valor)
                    End If
                End If
                GenericoRF.Escribe(Me.User.Identity.Name, "URL", "/LORSANIX/Radio/Aduana/ra_ChkAduana.aspx")

                If Me._usuarioBodega() Then
                    GenericoRF.SeleccionaProceso(Me.User.Identity.Name, "FormaActual")

                    If Not GenericoRF.Err Then
                        ' The stored screen's data is rebuilt first, then errorResume activates
                        ' the form named by FormaActual, which _ActivaPantalla may have moved back
                        ' a step.
                        Me._ActivaPantalla(GenericoRF.Valor)
                        Me.errorResume()
                    Else
                        ' When FormaActual cannot be read, the Paso query parameter chooses the
                        ' entry point: absent starts at dock selection, present starts directly at
                        ' pallet selection.
                        If Me.Page.Request.QueryString.Get("Paso") = Nothing Then
                            GenericoRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                            Me.ActiveForm = Me.frmSeleccionAnden
                        Else
                            GenericoRF.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                            Me.resetCampos()
                            CodigoConjunto.Text = Nothing

                            Me.ActiveForm = Me.frmSeleccionaPallet
                        End If
                    End If
                Else
                    ' Warehouse setup failed: the error form shows the reason and resumes to the
                    ' menu.
                    GenericoRF.Escribe(Me.User.Identity.Name, "FormaActual", "Menu")
                    Me.ActiveForm = Me.frmError
                End If
            Else
                Me.ActiveForm = Me.frmNoAcceso
            End If
        End If

        ' Applied on every request to whichever form ended up active.
        GeneralRF_Module.AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' Handler for showing a document entry's commands: item field 0 is the document id, and
    ''' Recibir is offered only when verificaDocumento accepts it, which also stores it as IDDocto
    ''' and rebuilds the option strings.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim olDoctosIng As ObjectList = CType(Me.PanelDoctoIngreso.Content.FindControl("olDoctosIngreso"), ObjectList)

        If Me.verificaDocumento(e.ListItem.Item(0)) Then
            olDoctosIng.Commands.Add(cmdRecibir)
        End If

    End Sub

    ''' <summary>
    ''' Recibir receives the stored document; in either outcome the error form is shown, since it
    ''' carries the result text from recepcionDocumento, and its button resumes at the form stored
    ''' there.
    ''' </summary>
    Public Sub olDoctosIngreso_command(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        If Me.controlDePantallas("frmDoctoIngreso") Then
            Select Case e.CommandName
                Case "Recibir"
                    If Me.recepcionDocumento Then
                        Me.ActiveForm = Me.frmError
                    Else
                        Me.ActiveForm = Me.frmError
                    End If
            End Select
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Accepts a typed pallet id: discards the previous pallet's DatosConjunto, reserves and
    ''' validates the new pallet, stores it as IDPallet and moves to verification. An invalid pallet
    ''' clears the input and shows the error form with resume at pallet selection.
    ''' </summary>
    Public Sub cmdAceptaPallet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim CodigoConjunto As TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtPalletID"), TextBox)
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)

        If Me.controlDePantallas("frmSeleccionaPallet") Then
            variables.Elimina(Me.User.Identity.Name, "DatosConjunto")

            If Me.validaPallet(CodigoConjunto.Text) Then
                ' IDPallet must be stored before verificaConfiguracionIngreso, which reads it for
                ' the product and again through resetCampos.
                variables.Escribe(Me.User.Identity.Name, "IDPallet", CodigoConjunto.Text)
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmVerificacion")
                Me.verificaConfiguracionIngreso()

                Me.ActiveForm = Me.frmVerificacion
            Else
                lblMsgError.Text = "Pallet incorrecto o no esta en tipo tarea por verificar pallet, verifique"
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                CodigoConjunto.Text = Nothing
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
    End Sub

    ''' <summary>
    ''' Leaves the pallet screen for the menu, clearing all stored variables through goBack.
    ''' </summary>
    Public Sub cmdRecibeAduana_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.controlDePantallas("frmSeleccionaPallet") Then
            Me.goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Switches from pallet selection back to dock selection after clearing the verification form.
    ''' </summary>
    Public Sub cmdRecepcion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        If Me.controlDePantallas("frmSeleccionaPallet") Then
            Me.resetCampos()
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            Me.ActiveForm = Me.frmSeleccionAnden
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
    End Sub

    ''' <summary>
    ''' Leaves the document list for the menu through goBack.
    ''' </summary>
    Public Sub cmdAduanaMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.controlDePantallas("frmDoctoIngreso") Then
            Me.goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Verification submit; a post holding only the pallet id is ignored and leaves the form as it
    ''' is.
    ''' </summary>
    Public Sub cmdConfirmaAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.controlDePantallas("frmVerificacion") Then
            If Me.verificaEnter Then
                Me.aduana()
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

    End Sub

    ''' <summary>
    ''' Cancels verification of the stored pallet with RechazaConjuntoParaVerifica and clears the
    ''' form; both outcomes resume at pallet selection, a failure through the error form.
    ''' </summary>
    Public Sub cmdCancelaAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim verificacion As VerificaIngreso_Class = New VerificaIngreso_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim CodigoConjunto As TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtPalletID"), TextBox)

        If Me.controlDePantallas("frmVerificacion") Then
            variables.SeleccionaProceso(Me.User.Identity.Name, "IDPallet")
            verificacion.RechazaConjuntoParaVerifica(variables.Valor, Me.User.Identity.Name, "NO")
            Me.resetCampos()

            If verificacion.Err Then
                lblMsgError.Text = verificacion.ErrorStr
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                CodigoConjunto.Text = Nothing
                Me.ActiveForm = Me.frmError
            Else
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionaPallet")
                CodigoConjunto.Text = Nothing
                Me.ActiveForm = Me.frmSeleccionaPallet
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
        verificacion = Nothing
    End Sub

    ''' <summary>
    ''' Moves the flow to dock selection when the guard passes; otherwise the out-of-sequence path
    ''' applies.
    ''' </summary>
    Public Sub cmdConfirmaAduana_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        If Me.controlDePantallas("xx") Then
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            Me.ActiveForm = Me.frmSeleccionAnden
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
    End Sub

    ''' <summary>
    ''' Returns from the document list to dock selection.
    ''' </summary>
    Public Sub cmdAduanaAcepta_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim variables As VariablesRF_Class = New VariablesRF_Class

        If Me.controlDePantallas("frmDoctoIngreso") Then
            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
            Me.ActiveForm = Me.frmSeleccionAnden
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
    End Sub

    ''' <summary>
    ''' Accepts a dock number: it must be numeric, exist in the user's warehouse, have use 1 or 3,
    ''' have a linked location and at least one waiting document. Only then are IDAnden and
    ''' FormaActual frmDoctoIngreso stored and the list shown; each failure keeps the flow at dock
    ''' selection through the error form.
    ''' </summary>
    Public Sub cmdAndenAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim anden As Anden_Class = New Anden_Class
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim lblMsgError As Label = CType(Me.PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtNumAnden As TextBox = CType(Me.PanelSeleccionAnden.Content.FindControl("txtNumAnden"), TextBox)

        If Me.controlDePantallas("frmSeleccionAnden") Then
            If IsNumeric(txtNumAnden.Text) Then
                anden.IDAnden = CType(txtNumAnden.Text, Integer)

                variables.SeleccionaProceso(Me.User.Identity.Name, "IDBodega")
                anden.IDBodega = CType(variables.Valor, Integer)
                anden.SeleccionaProceso()

                If Not anden.Err Then
                    If anden.IDUsoAnden = 1 Or anden.IDUsoAnden = 3 Then
                        ' Ubicacion runs first so IDUbicacion is stored before any document from
                        ' this dock can be received.
                        If Me.Ubicacion(CLng(txtNumAnden.Text)) Then
                            If Me.listaDoctosPorAnden(CLng(txtNumAnden.Text)) Then
                                ' IDAnden is what _ActivaPantalla uses to rebuild the list on a
                                ' later resume.
                                variables.Escribe(Me.User.Identity.Name, "IDAnden", txtNumAnden.Text)
                                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmDoctoIngreso")
                                Me.ActiveForm = Me.frmDoctoIngreso
                            Else
                                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                                Me.ActiveForm = Me.frmError
                            End If
                        Else
                            lblMsgError.Text = "Error en la relación de Anden/Ubicación"
                            variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                            Me.ActiveForm = Me.frmError
                        End If
                    Else
                        lblMsgError.Text = "Uso del anden inválido para la verificación"
                        variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                        Me.ActiveForm = Me.frmError
                    End If
                Else
                    lblMsgError.Text = anden.ErrorStr
                    variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                    Me.ActiveForm = Me.frmError
                End If
            Else
                txtNumAnden.Text = Nothing
                variables.Escribe(Me.User.Identity.Name, "FormaActual", "frmSeleccionAnden")
                lblMsgError.Text = "Error en los datos ingresados, por favor verifique."
                Me.ActiveForm = Me.frmError
            End If
        Else
            Me.ActiveForm = Me.frmError
        End If

        variables = Nothing
    End Sub

    ''' <summary>
    ''' Leaves dock selection for the menu through goBack.
    ''' </summary>
    Public Sub cmdAndenCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.controlDePantallas("frmSeleccionAnden") Then
            Me.goBack()
        Else
            Me.ActiveForm = Me.frmError
        End If
    End Sub

    ''' <summary>
    ''' Error form button: resumes at the form named by FormaActual.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.errorResume()
    End Sub

    ''' <summary>
    ''' No-access button: redirects to the receiving menu without clearing stored variables.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=Recepcion")
    End Sub

    ''' <summary>
    ''' Each time the pallet selection form activates, the pallet inputs and the stored IDPallet and
    ''' IDConjunto are cleared, so the next pallet starts from an empty entry.
    ''' </summary>
    Private Sub frmSeleccionaPallet_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmSeleccionaPallet.Activate
        Dim variables As VariablesRF_Class = New VariablesRF_Class
        Dim txtPalletID As TextBox = CType(Me.PanelSeleccionaPallet.Content.FindControl("txtPalletID"), TextBox)
        Dim txtConjuntoID As TextBox = CType(Me.PanelVerificacion.Content.FindControl("txtConjuntoID"), TextBox)

        txtPalletID.Text = Nothing
        txtConjuntoID.Text = Nothing
        variables.Escribe(Me.User.Identity.Name, "IDPallet", "")
        variables.Escribe(Me.User.Identity.Name, "IDConjunto", "")
    End Sub

    ''' <summary>
    ''' When a postback's view state has expired, the user is redirected to the timeout page
    ''' instead.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        Me.RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub
End Class
