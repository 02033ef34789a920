' Runs an RF (handheld) workflow with several screens for loading pallets ("conjuntos") into an
' empty container and then placing each pallet in a warehouse location. Progress is stored per
' user in VariablesRF rows such as FormaActual, IDContenedor, IDConjunto, IDUbicacion,
' CantidadDisponible and CantidadASurtir. Page_Load, errorResume and controlDePantallas read those
' rows to bring back the right screen after an error or a return visit. The normal path is: scan a
' container, scan pallets into it, then press UbicarPallets, which calls
' UbicaPalletsPasilloSurtido. That method picks the next pallet for a picking-aisle slot that is
' short of stock, or for a general location. The scanned location then goes through
' ValidaTipoArrastre, which assigns and confirms it (splitting the pallet when the confirmed
' quantity differs) and loops back until no pallet is left. Errors show frmError with lblErrorMsg,
' and its Aceptar button resumes the stored screen.
Imports System.Web.UI.MobileControls
Public Class ra_ArrastreContenedor
    Inherits System.Web.UI.MobileControls.MobilePage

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
    ''' <summary>
    ''' Designer-declared controls. Most handlers do not use these fields; they reach the text boxes
    ''' and labels they need with FindControl on each form's panel.
    ''' </summary>
    Protected WithEvents lblTituloSeleccionaUbicacionManual As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaSinUbicacionSugerida As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaUbicacionManual As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioSeleccionaUbicacionManual As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaUbicacionManual As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloSeleccionContenedor As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaContenedorVacio As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioSeleccionContenedor As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaContendedor As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdMenuInicio As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloUbicacionTemporal As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaUbicacionTemporal As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioUbicacionTemporal As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaUbicacionTemporal As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdMenuInicioUbicacionTemporal As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTitulo As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaPalletConjunto As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioSeleccionaConjunto As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaConjunto As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdCancelaConjunto As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdVerLista As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdUbicarPallets As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloVistaConjuntos As System.Web.UI.MobileControls.Label
    Protected WithEvents olConjuntos As System.Web.UI.MobileControls.ObjectList
    Protected WithEvents cmdCancelarConjuntos As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloConfirmaUbicacion As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaArea As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaSector As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaPasillo As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaLado As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaXY As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaNombreUbicacion As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaConfirmaUbicacion As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioConfirmaUbicacion As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaUbicacion As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdIniciaCancelaProceso As System.Web.UI.MobileControls.Command
    Protected WithEvents DevicespecificCancelar As System.Web.UI.MobileControls.DeviceSpecific
    Protected WithEvents lblTituloCancelaProceso As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaCancelaProceso As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioCancelaProceso As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaCancelaProceso As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdCancelaCancelaProceso As System.Web.UI.MobileControls.Command
    Protected WithEvents lblLeyendaPallet As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaIDProducto As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaNombreProducto As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaCantidad As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaIDConjuntoUbica As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaCantidadUbica As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioUbicaPallet As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioUbicaPallet2 As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdUbicaProducto As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloUbicaGeneral As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaAreaG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaSectorG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaPasilloG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaLadoG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaXYG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaNombreUbicacionG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaPalletG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaIProductoG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaDescripcionG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaCantidadG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaConfirmaUbicacionG As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioUbicaGeneral As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaUbicacionG As System.Web.UI.MobileControls.Command
    Protected WithEvents cmdCancelaUbicacionG As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloFinal As System.Web.UI.MobileControls.Label
    Protected WithEvents lblLeyendaFinal As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioFinal As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaFin As System.Web.UI.MobileControls.Command
    Protected WithEvents lblTituloError As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioError As System.Web.UI.MobileControls.Label
    Protected WithEvents lblTituloNoAcceso As System.Web.UI.MobileControls.Label
    Protected WithEvents lblMsgAcceso As System.Web.UI.MobileControls.Label
    Protected WithEvents lblEspacioNoAcceso As System.Web.UI.MobileControls.Label
    Protected WithEvents cmdAceptaNoAcceso As System.Web.UI.MobileControls.Command
    ''' <summary>
    ''' Buffer of internal-movement document ids that Calidad fills and RecorreCalidad exports, with
    ''' 1000 slots (indexes 0 to 999). TotalDocumentos is both the count and the next free index.
    ''' ASP.NET creates a new page instance for each request, so both start empty on every postback.
    ''' </summary>
    Public ArregloDocumentos(999) As String
    Public TotalDocumentos As Integer = 0
    Public TipoCancelacion As Integer

    ''' <summary>
    ''' Entry point. It checks permission, stores this page as the user's current process URL, and
    ''' either resumes the stored screen or starts at container selection. The style is applied on
    ''' every request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clase As New VariablesRF_Class

        ' Setup runs only on the first request. Postbacks are handled by the command handlers,
        ' which set ActiveForm themselves.
        If Not Page.IsPostBack Then

            If ValidaPermisos(True) Then
                clase.SeleccionaProceso(User.Identity.Name, "URL")
                ' In VB, comparing a String with Nothing treats Nothing as an empty string. So an
                ' empty stored URL counts as "no pending process", and only a different non-empty
                ' URL sends the user back to that page.
                If Not clase.Err And clase.Valor <> Nothing And clase.Valor <> "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreContenedor.aspx" Then
                    RedirectToMobilePage(clase.Valor)
                End If
                ' Stores this page as the user's process URL. A later first request to this page
                ' then matches it in the check above and stays here instead of redirecting.
                clase.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/TareaAutomatica/ra_ArrastreContenedor.aspx")
                ' The submenu from the query string is kept so that goBack can return to the same
                ' menu when the module ends or is cancelled.
                clase.Escribe(User.Identity.Name, "FormaSubMenu", Page.Request.QueryString.Get("FormaSubMenu"))

                ' Continues only if the user has exactly one warehouse and valid company and role
                ' values. If FormaActual cannot be read, the process starts fresh at container
                ' selection.
                If _usuarioBodega() Then
                    clase.SeleccionaProceso(User.Identity.Name, "FormaActual")
                    If Not clase.Err Then
                        _ActivaPantalla(clase.Valor)
                    Else
                        clase.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionContenedor")
                        ActiveForm = frmSeleccionContenedor
                    End If
                Else
                    ' FormaActual is set to "Menu" so that pressing Aceptar on the error screen
                    ' makes errorResume leave the module through goBack.
                    clase.Escribe(User.Identity.Name, "FormaActual", "Menu")
                    ActiveForm = frmError
                End If
            Else
                ActiveForm = frmNoAcceso
            End If
        End If
        ' Runs on postbacks too, so whatever form a handler activated gets the RF style.
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' Checks the role's access to this module through Seguridad_Class, stores the outcome as
    ''' PermisoModulo "SI" or "NO", and fills the no-access message. The numeric arguments are
    ''' passed through unchanged.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean

        Dim objSeguridad As New Seguridad_Class
        Dim lblMsg As Label = DirectCast(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), Label)
        Dim objVariables As New VariablesRF_Class
        ValidaPermisos = False
        If objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, 8, 10, 5) = False Then
            lblMsg.Text = "No se tiene permiso para accesar a este modulo. "
            ' When the check happens in the middle of a process rather than at its start, the
            ' message names the role and user and explains that a process was left unfinished.
            If Not InicioProceso Then
                lblMsg.Text &= " Verifique los permisos con el administrador del sistema para el rol "
                lblMsg.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                lblMsg.Text &= " porque se quedo el proceso del modulo sin terminar"
            End If

            objVariables.Escribe(User.Identity.Name, "PermisoModulo", "NO")

        Else
            objVariables.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            ValidaPermisos = True
        End If

        objVariables = Nothing
    End Function

#Region "Datos del Usuario"
    ''' <summary>
    ''' Loads the user's warehouse and makes the company and role consistent between the Session and
    ''' the per-user VariablesRF store. Every failure writes FormaActual = "Menu" so that the error
    ''' screen leads out of the module.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim strIDUsuario As String = User.Identity.Name
        Dim objUsuariosCia As New UsuarioBodegaCompania_Class, dsDatos As DataSet
        Dim objDatosUsuario As New VariablesRF_Class, intIDBodega As Int64 = 0, blnOK As Boolean = True
        lblMsg.Text = Nothing

        objUsuariosCia.IDUsuario = strIDUsuario
        dsDatos = objUsuariosCia.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If Not objUsuariosCia.Err Then
            ' Exactly one warehouse row is required. Any other count, including zero, takes the
            ' configuration-error branch below.
            If dsDatos.Tables(0).Rows.Count = 1 Then
                intIDBodega = dsDatos.Tables(0).Rows(0).Item("IDBodega")
                objDatosUsuario.Escribe(User.Identity.Name, "IDBodega", intIDBodega.ToString)

                ' If the Session has no company, it is restored from the stored variable.
                ' Otherwise the Session value is written to the store, so the two stay in sync.
                ' The role is handled the same way below.
                If Session("Cia") = Nothing Then
                    objDatosUsuario.SeleccionaProceso(User.Identity.Name, "IDCompania")
                    If Not objDatosUsuario.Err Then
                        Session("Cia") = CLng(objDatosUsuario.Valor)
                    Else
                        blnOK = False
                    End If
                Else
                    objDatosUsuario.Escribe(User.Identity.Name, "IDCompania", Session("Cia").ToString)
                End If

                If Session("Rol") = Nothing Then
                    objDatosUsuario.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Not objDatosUsuario.Err Then
                        Session("Rol") = CLng(objDatosUsuario.Valor)
                    Else
                        blnOK = False
                    End If
                Else
                    objDatosUsuario.Escribe(User.Identity.Name, "IDRol", Session("Rol").ToString)
                End If

                If blnOK = False Then
                    lblMsg.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                    objDatosUsuario.Escribe(User.Identity.Name, "FormaActual", "Menu")
                End If
            Else
                blnOK = False
                lblMsg.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
                objDatosUsuario.Escribe(User.Identity.Name, "FormaActual", "Menu")
            End If
        Else
            blnOK = False
            lblMsg.Text = objUsuariosCia.ErrorStr
            objDatosUsuario.Escribe(User.Identity.Name, "FormaActual", "Menu")
        End If
        ' Selecciona may have returned no DataSet when it failed, so the dispose is guarded.
        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        Return blnOK
    End Function
#End Region

#Region "Control Calidad"

    ''' <summary>
    ''' Runs the quality review for one pallet and, when the review succeeds, processes it through
    ''' RecorreCalidad. Returns False and shows frmError when RevisaCalidad fails. An exception puts
    ''' its message in lblErrorMsg and returns False.
    ''' </summary>
    Private Function VerificaCambioCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        VerificaCambioCalidad = False
        Dim RecorreQuery As Boolean
        Try
            If Not RevisaCalidad(_IDConjunto, _Cantidad, RecorreQuery) Then
                ActiveForm = frmError
                Exit Function
            Else
                If RecorreQuery Then
                    RecorreCalidad(_IDConjunto, _Cantidad)
                Else
                    RecorreCalidad(_IDConjunto, _Cantidad)
                End If
            End If
            VerificaCambioCalidad = True
        Catch ex As Exception
            VerificaCambioCalidad = False
            lblMsg.Text = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Moves every pallet of the stored container to the stored temporary location, then sends each
    ''' pallet whose quality state is not "A" through VerificaCambioCalidad. Company, container and
    ''' location all come from VariablesRF.
    ''' </summary>
    Private Function CambiaEstadoCalidad() As Boolean

        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        CambiaEstadoCalidad = False

        Dim ObjVar As New VariablesRF_Class
        Dim Ejecuta As New DBNew_Class
        Dim Query As String
        Dim DsDatos As DataSet
        Try
            Dim Compania As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDCompania")
            Dim IDContenedor As String = ObjVar.ObtieneValor(User.Identity.Name, "IDContenedor")
            Dim UbicacionTemporal As String = ObjVar.ObtieneValor(User.Identity.Name, "IDUbicacionTemporal")
            ' The location is updated before the pallets are read back, so the rows loaded below
            ' already show the temporary location.
            Query = "update conjunto set idubicacion = '" & TextoSql(UbicacionTemporal) & "' where idcontenedor = '" & TextoSql(IDContenedor) & "' and idcompania = '" & Compania & "'"
            Ejecuta.EjecutaQuery(Query)
            Query = "Select * from conjunto where idcontenedor = '" & TextoSql(IDContenedor) & "' and idcompania = '" & Compania & "'"
            DsDatos = Ejecuta.ObtienConsulta(Query)
            If DsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = DsDatos.Tables(0)

                For Each Row As DataRow In Tabla.Rows

                    Dim IDConjunto As String = Row("IDConjunto").ToString
                    Dim cantiduuud As Double = (Row("Cantidad").ToString)

                    ' Pallets already in state "A" are skipped. The return value is set only by
                    ' processed rows, so it reflects the last non-"A" pallet. If every pallet is
                    ' "A", it stays False.
                    If Row("IDEstadoCalidad").ToString <> "A" Then

                        If VerificaCambioCalidad(IDConjunto, cantiduuud) Then
                            CambiaEstadoCalidad = True
                        Else
                            CambiaEstadoCalidad = False
                        End If
                    End If
                Next Row

            Else
                lblMsg.Text = "No hay pallets disponibles."
                CambiaEstadoCalidad = False
            End If

        Catch ex As Exception
            lblMsg.Text = ex.Message
            CambiaEstadoCalidad = False

        Finally
            ObjVar = Nothing
            Ejecuta = Nothing
            DsDatos = Nothing
        End Try


    End Function

    ''' <summary>
    ''' Asks ControlCalidad_Class whether the pallet needs a quality notice. The answer goes back
    ''' through BanderaAviso; the return value only reports whether the check itself ran without
    ''' error.
    ''' </summary>
    Private Function RevisaCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef BanderaAviso As Boolean) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        RevisaCalidad = False

        Dim ClaseCalidad As New ControlCalidad_Class
        BanderaAviso = False
        Dim _Aviso As Boolean = ClaseCalidad.RevisaControlCalidadConjunto(_IDConjunto, _Cantidad)
        If Not ClaseCalidad.Err Then
            BanderaAviso = _Aviso
            RevisaCalidad = True
        Else
            lblMsg.Text = ClaseCalidad.ErrorStr
            RevisaCalidad = False
        End If

    End Function

    ''' <summary>
    ''' Performs one quality-control movement for a pallet. The transaction flags and the ByRef
    ''' transaction object let several calls share one database transaction. Any internal-movement
    ''' document produced is appended to ArregloDocumentos.
    ''' </summary>
    Private Function Calidad(ByVal _IDConjunto As String, ByVal _Cantidad As Double, ByRef _CadenaEtiqueta As String, ByRef _Extension As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Calidad = False

        Dim IDUsuario As String
        Dim EstadoCalidadOriginal As String
        Dim TipoMovimientoInv As Integer
        Dim ClaseCalidad As New ControlCalidad_Class
        Dim ObjVariables As New VariablesRF_Class

        IDUsuario = User.Identity.Name
        ' The original quality state "A" and movement type 6 are fixed for this screen and passed
        ' through unchanged.
        EstadoCalidadOriginal = "A"
        TipoMovimientoInv = 6
        Dim IDRol As Integer = Session("Rol")

        ClaseCalidad.ControlCalidadConjunto(_IDConjunto, IDUsuario, TipoMovimientoInv, EstadoCalidadOriginal, _Cantidad, IDRol, Nothing, 1, _CadenaEtiqueta, _Extension, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        ' The document id is recorded before the error check, so a document produced by a call
        ' that also reports an error is still counted and later exported.
        If ClaseCalidad.IDDocumentoMovimientoInterno <> Nothing Then
            ArregloDocumentos(TotalDocumentos) = ClaseCalidad.IDDocumentoMovimientoInterno
            TotalDocumentos += 1
        End If
        If ClaseCalidad.Err Then
            lblMsg.Text = ClaseCalidad.ErrorStr
            ClaseCalidad = Nothing
            Calidad = False
            Exit Function
        End If
        ClaseCalidad = Nothing

        Calidad = True
    End Function

    ''' <summary>
    ''' Sends one internal-movement document through the default interface as a
    ''' MovimientoInternoExportacion exchange.
    ''' </summary>
    Private Sub Interfaz(ByVal _IDDocumentoMovimientoInterno As String)
        Dim objInterfaz As New Interfaz_Class
        objInterfaz.InterfazPredeterminada(InterfazComun_Class.TipoIntercambio.MovimientoInternoExportacion, _IDDocumentoMovimientoInterno, Nothing)
    End Sub

    ''' <summary>
    ''' Runs Calidad twice inside one transaction: the first call opens it ("SI", "NO") and the
    ''' second closes it ("NO", "SI"). TransaccionDB carries the open transaction between the two
    ''' calls. On success every collected document is exported.
    ''' </summary>
    Private Sub RecorreCalidad(ByVal _IDConjunto As String, ByVal _Cantidad As String)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ObjVariables As New VariablesRF_Class
        Dim blnCal As Boolean
        Dim strCadenaEtiqueta As String, strExtension As String
        Dim strIniciaTransaccion As String = "SI", strFinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim strDocMovInterno As String
        Dim intIncremento As Integer
        ' Passing TransaccionDB ByRef lets Calidad hand back the transaction it opened, so the
        ' second call can join it and commit.
        blnCal = Calidad(_IDConjunto, _Cantidad, strCadenaEtiqueta, strExtension, strIniciaTransaccion, strFinTransaccion, TransaccionDB)

        If blnCal Then
            strIniciaTransaccion = "NO"
            strFinTransaccion = "NO"
        Else
            blnCal = False
        End If

        If blnCal Then
            strIniciaTransaccion = "NO"
            strFinTransaccion = "SI"
            blnCal = Calidad(_IDConjunto, _Cantidad, strCadenaEtiqueta, strExtension, strIniciaTransaccion, strFinTransaccion, TransaccionDB)
            If blnCal Then
                ' Exports each document in collection order and builds a comma list; documents
                ' "D1" and "D2" give "D1,D2". The list is started only when the first document
                ' arrives.
                For intIncremento = 0 To TotalDocumentos - 1
                    Interfaz(ArregloDocumentos(intIncremento))
                    If strDocMovInterno = Nothing Then
                        strDocMovInterno = ArregloDocumentos(intIncremento)
                    Else
                        strDocMovInterno = strDocMovInterno + "," + ArregloDocumentos(intIncremento)
                    End If
                Next

            End If
        Else
            lblMsg.Text = "Control de calidad NO completado con exito"
            ActiveForm = frmError
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Starts placement once the container holds pallets. It first checks that an IDContenedor
    ''' variable exists, then that at least one pallet references it.
    ''' </summary>
    Public Sub cmdUbicarPallets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim ObjVariables As New VariablesRF_Class, ObjEjecuta As New DBNew_Class, Query As String = Nothing
        Dim IDContenedor As String = Nothing
        Try
            ' The row count is checked first so that the container id is read only when the
            ' variable exists; otherwise the "no container" message is shown.
            Query = "select count(*) from variablesrf where idusuario = '" & User.Identity.Name & "' and nombrevariable = 'IDContenedor'"
            If CInt(ObjEjecuta.ObtienePrimerDato(Query)) > 0 Then
                IDContenedor = ObjVariables.ObtieneValor(User.Identity.Name, "IDContenedor")

                Query = "select count(*) from conjunto where idcontenedor = '" & TextoSql(IDContenedor) & "'"
                If CInt(ObjEjecuta.ObtienePrimerDato(Query)) > 0 Then
                    ' The EliminaContenedor marker is read by ValidaPermisoCancelar, which hides
                    ' the cancel button on the pallet screen once placement has begun.
                    ObjVariables.Escribe(User.Identity.Name, "EliminaContenedor", "1")
                    UbicaPalletsPasilloSurtido()
                Else
                    lblMsg.Text = "No ha seleccionado Pallets."
                    ActiveForm = frmError
                End If
            Else
                lblMsg.Text = "No ha seleccionado el Contenedor."
                ActiveForm = frmError
            End If
        Catch exc As Exception
            lblMsg.Text = exc.Message
            ActiveForm = frmError
        End Try
    End Sub

    Public Sub cmdAceptaFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        goBack()
    End Sub

    ''' <summary>
    ''' Confirms a general-location placement. The scanned location must equal the stored
    ''' IDUbicacion before ConfirmaUbicacion runs for the stored pallet. Then the next pallet is
    ''' chosen.
    ''' </summary>
    Public Sub cmdAceptaUbicacionG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDUbicacionG As TextBox = DirectCast(PanelUbicaGeneral.Content.FindControl("txtIDUbicacionG"), TextBox)
        Dim ObjVariables As New VariablesRF_Class, ObjEjecuta As New DBNew_Class, IDConjunto As String, IDCompania As String
        Dim objConfirmaUbica As New ConfirmaUbica_Class
        Dim IDRol As Integer

        Try
            IDRol = ObjVariables.ObtieneValor(User.Identity.Name, "IDRol")
            IDConjunto = ObjVariables.ObtieneValor(User.Identity.Name, "IDConjunto")
            IDCompania = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            Dim IDContenedor As String = ObjVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
            ' Both values go through CInt, so the comparison is numeric: "0042" matches 42.
            ' Non-numeric input throws and ends in the catch, which shows frmError.
            If CInt(ObjVariables.ObtieneValor(User.Identity.Name, "IDUbicacion")) = CInt(txtIDUbicacionG.Text) Then
                objConfirmaUbica.ConfirmaUbicacion(IDConjunto, User.Identity.Name, IDRol, 0)
                If Not objConfirmaUbica.Err Then
                    txtIDUbicacionG.Text = Nothing
                    ' The pallet and location variables are removed before
                    ' UbicaPalletsPasilloSurtido, which writes them again for the next pallet.
                    ObjVariables.Elimina(User.Identity.Name, "IDConjunto")
                    ObjVariables.Elimina(User.Identity.Name, "IDUbicacion")
                    UbicaPalletsPasilloSurtido()
                Else
                    lblMsg.Text = objConfirmaUbica.ErrorStr
                    ActiveForm = frmError
                End If
            Else
                lblMsg.Text = "La Ubicación escaneada es incorrecta."
                ActiveForm = frmError
            End If
        Catch exc As Exception
            lblMsg.Text = exc.Message
            ActiveForm = frmError
        Finally
            ObjVariables = Nothing
            objConfirmaUbica = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a location typed in for a pallet that had no suggestion. It validates the location
    ''' against the user's warehouse and hands over to ValidaTipoArrastre with TipoUbicacion still
    ''' "Manual".
    ''' </summary>
    Public Sub cmdAceptaUbicacionManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDUbicacionManual As TextBox = DirectCast(pnlfrmSeleccionaUbicacionManual.Content.FindControl("txtIDUbicacionManual"), TextBox)
        Dim txtCantidad As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtCantidad"), TextBox)
        Dim txtIDConjuntoUbica As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtIDConjuntoUbica"), TextBox)
        Dim lblPallet As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblPallet"), Label)
        Dim lblCantidad As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblCantidad"), Label)
        Dim ObjEjecuta As New DBNew_Class, ObjVariables As New VariablesRF_Class, Query As String = Nothing
        Dim objConfirmaUbica As New ConfirmaUbica_Class, objUbicaManual As New UbicaManual_Class, intIDBodega As Integer
        Dim strIDUbicacion As String
        Dim strIDConjunto As String
        Try
            intIDBodega = ObjVariables.ObtieneValor(User.Identity.Name, "IDBodega")
            strIDConjunto = ObjVariables.ObtieneValor(User.Identity.Name, "IDConjunto")
            Dim IDRol As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDRol")
            Dim strCantidadDispobible As String = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadDisponible")
            ' Refills the pallet screen's fields from the stored pallet and quantity.
            ' ValidaTipoArrastre compares these fields, so both must already hold matching values.
            txtIDConjuntoUbica.Text = strIDConjunto
            lblPallet.Text = strIDConjunto
            lblCantidad.Text = strCantidadDispobible
            txtCantidad.Text = strCantidadDispobible

            ' Empty input is rejected before IsNumeric, so the user gets the more specific
            ' message.
            If txtIDUbicacionManual.Text = "" Then
                lblMsg.Text = "Indique la Ubicación."

                ActiveForm = frmError
                Exit Sub
            End If

            If IsNumeric(txtIDUbicacionManual.Text) = False Then
                lblMsg.Text = "Indique un valor númerico."
                ActiveForm = frmError
                Exit Sub
            End If

            strIDUbicacion = txtIDUbicacionManual.Text.Trim
            ' The location must belong to the user's warehouse and have block state 1 and location
            ' state 1. Its usage code must not be 2 or 3. A count of zero gets the "not for
            ' general storage" message.
            Query = "Select count(*) from Ubicacion where IDUbicacion = '" & strIDUbicacion & "'" & vbNewLine
            Query += " and IDBodega = '" & CStr(intIDBodega) & "' and IDUsoUbicacion not in (2,3)" & vbNewLine
            Query += " and IDBloqueo = 1 and IDEstadoUbicacion = 1"

            If CInt(ObjEjecuta.ObtienePrimerDato(Query)) = 0 Then
                lblMsg.Text = "La Ubicacion no existe o no es para Alamacen General."
                ActiveForm = frmError
            Else

                ' The stored IDUbicacion is replaced with the typed one. ValidaTipoArrastre then
                ' sees a value greater than 0 and does the assignment instead of returning to this
                ' screen.
                txtCantidad.Text = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadDisponible")
                ObjVariables.Modifica(User.Identity.Name, "IDUbicacion", strIDUbicacion)
                ValidaTipoArrastre()

            End If
        Catch exc As Exception
            ' On an exception, FormaActual is set back to the manual screen so that Aceptar on the
            ' error screen returns here for another try.
            txtIDUbicacionManual.Text = ""
            ObjVariables.Modifica(User.Identity.Name, "FormaActual", "frmSeleccionaUbicacionManual")
            lblMsg.Text = exc.Message
            ActiveForm = frmError
        Finally
            ObjEjecuta = Nothing
            ObjVariables = Nothing
            ' The text box is cleared in every outcome, so a failed entry is never resubmitted.
            txtIDUbicacionManual.Text = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Fills the general-placement confirmation screen with the stored pallet, its product and its
    ''' current location, read by joining Conjunto, Ubicacion and Producto.
    ''' </summary>
    Private Sub CargaDatosUbicacionG()
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim lblAreaG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblAreaG"), Label)
        Dim lblSectorG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblSectorG"), Label)
        Dim lblPasilloG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblPasilloG"), Label)
        Dim lblLadoG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblLadoG"), Label)
        Dim lblXYG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblXYG"), Label)
        Dim lblNombreUbicacionG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblNombreUbicacionG"), Label)
        Dim lblPalletG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblPalletG"), Label)
        Dim lblIProductoG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblIProductoG"), Label)
        Dim lblCantidadG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblCantidadG"), Label)
        Dim lblDescripcionG As Label = DirectCast(PanelUbicaGeneral.Content.FindControl("lblDescripcionG"), Label)

        Dim ObjVar As New VariablesRF_Class
        Dim Query As String = ""
        Dim Ejecuta As New DBNew_Class
        Dim dsDatos As DataSet

        Try
            Dim IDCompania As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDCompania")
            Dim IDBodega As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDBodega")
            Dim IDUbicacion As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDUbicacion")
            Dim IDConjunto As String = ObjVar.ObtieneValor(User.Identity.Name, "IDConjunto")

            Query = "Select C.IDConjunto,C.IDProducto,P.Nombre,C.Cantidad,U.IDUbicacion,U.IDArea,U.IDSector,U.IDPasillo,U.IDLado,U.PosX,U.PosY,U.NombreUbicacion From Conjunto C"
            ' The tab characters act as whitespace between the SQL fragments; without them "C" and
            ' "INNER" would run together.
            Query &= vbTab & "INNER JOIN Ubicacion U on C.IDBodega = U.IDBodega and C.IDUbicacion = U.IDUbicacion "
            Query &= vbTab & "INNER JOIN Producto P on P.IDCompania = C.IDCompania and P.IDProducto = C.IDProducto"
            Query &= " Where C.IDConjunto = '" & IDConjunto & "' And C.IDBodega = '" & CStr(IDBodega) & "' and U.IDUbicacion = '" & CStr(IDUbicacion) & "'"

            dsDatos = Ejecuta.ObtienConsulta(Query)
            If dsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = dsDatos.Tables(0)
                ' The labels are overwritten on each pass, so if the join returns several rows the
                ' last one is shown.
                For Each Row As DataRow In Tabla.Rows
                    lblAreaG.Text = Row("IDArea").ToString
                    lblSectorG.Text = Row("IDSector").ToString
                    lblPasilloG.Text = Row("IDPasillo").ToString
                    lblLadoG.Text = Row("IDLado").ToString
                    lblXYG.Text = Row("PosX").ToString & "," & Row("PosY").ToString
                    lblNombreUbicacionG.Text = Row("NombreUbicacion").ToString
                    lblPalletG.Text = Row("IDConjunto").ToString
                    lblIProductoG.Text = Row("IDProducto").ToString
                    lblCantidadG.Text = Row("Cantidad").ToString
                    lblDescripcionG.Text = Row("Nombre").ToString
                Next
            End If


        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Ejecuta = Nothing
            dsDatos = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure the pallet has a ConjuntoTarea row of task type 2 in the warehouse. If none
    ''' exists, it creates one with the fixed location and state values below. Returns True when the
    ''' row exists or was added.
    ''' </summary>
    Private Function ValidaConjuntoTarea(ByVal IDConjunto As String, ByVal IDBodega As Integer) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim Consultas As String = Nothing
        Dim Ejecuta As New DBNew_Class
        Dim ObjConjuntoTarea As New ConjuntoTarea_Class
        ValidaConjuntoTarea = True
        Try
            Consultas = "Select Count(*) From ConjuntoTarea Where IDBodega = '" & CStr(IDBodega) & "'" & vbNewLine
            Consultas &= "and IDConjunto = '" & IDConjunto & "' and IDTipoTarea = 2"
            ' The insert happens only when the count is zero, so calling this again for the same
            ' pallet adds no duplicate.
            If CInt(Ejecuta.ObtienePrimerDato(Consultas)) = 0 Then
                ObjConjuntoTarea.IDBodega = IDBodega
                ObjConjuntoTarea.IDConjunto = IDConjunto
                ObjConjuntoTarea.IDTipoTarea = 2
                ObjConjuntoTarea.IDUbicacionActual = 90
                ObjConjuntoTarea.IDEstadoTarea = 4
                ObjConjuntoTarea.Agrega()
                If ObjConjuntoTarea.Err Then ValidaConjuntoTarea = False : lblMsg.Text = ObjConjuntoTarea.ErrorStr
            End If
        Catch ex As Exception
            ValidaConjuntoTarea = False
            lblMsg.Text = ex.Message
            ObjConjuntoTarea = Nothing
            Ejecuta = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Places the current pallet at the stored location after checking the scanned pallet and the
    ''' confirmed quantity. A quantity below what the pallet holds splits the pallet and places only
    ''' the new part. Without a location it opens the manual location screen.
    ''' </summary>
    Private Sub ValidaTipoArrastre()

        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtCantidad As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtCantidad"), TextBox)
        Dim txtIDConjuntoUbica As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtIDConjuntoUbica"), TextBox)
        Dim lblPallet As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblPallet"), Label)
        Dim lblCantidad As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblCantidad"), Label)
        Dim IDUbicacion As Integer
        Dim IDCompania As Integer
        Dim IDContenedor As String
        Dim CantidadASurtir As Double
        Dim ObjEjecuta As New DBNew_Class
        Dim ObjVariables As New VariablesRF_Class
        Dim objConfirmaUbica As New ConfirmaUbica_Class
        Dim objUbicaManual As New UbicaManual_Class
        Dim IDConjunto As String
        Dim strQuery As String = Nothing
        Dim strIDBodega As String = Nothing
        Dim IDRol As Integer
        Dim CantidadConjuntoSalida As String = Nothing
        Dim CantidadDisponible As Double = 0

        Try
            Dim TipoUbicacion As String = ObjVariables.ObtieneValor(User.Identity.Name, "TipoUbicacion")
            CantidadDisponible = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadDisponible")
            IDConjunto = ObjVariables.ObtieneValor(User.Identity.Name, "IDConjunto")

            ' The manual screen has no pallet scan, so both fields are filled from the stored
            ' pallet and the match check below passes.
            If TipoUbicacion = "Manual" Then
                txtIDConjuntoUbica.Text = IDConjunto
                lblPallet.Text = IDConjunto
            End If

            ' The scanned pallet id must match the one shown, ignoring surrounding spaces.
            If txtIDConjuntoUbica.Text.Trim = lblPallet.Text.Trim Then

                strIDBodega = ObjVariables.ObtieneValor(User.Identity.Name, "IDBodega")
                IDCompania = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
                IDUbicacion = ObjVariables.ObtieneValor(User.Identity.Name, "IDUbicacion")
                IDContenedor = ObjVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
                CantidadASurtir = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadASurtir")
                IDRol = ObjVariables.ObtieneValor(User.Identity.Name, "IDRol")
                Dim CantidadAceptada As Double = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadDisponible")
                ' Comparing a String with a Double makes VB convert the text to Double, so "60"
                ' and "60.0" both match 60. Non-numeric text throws and ends in the catch.
                If txtCantidad.Text = CDbl(lblCantidad.Text.Trim) Then

                    ' An IDUbicacion of 0 means neither the picking-aisle query nor Asignacion
                    ' found a location, so the user must type one.
                    If IDUbicacion > 0 Then

                        ' The shown quantity comes from CargaDatosUbicaProducto (at most
                        ' CantidadDisponible). For example, 60 shown against 100 available takes
                        ' the split path. 100 against 100 places the whole pallet.
                        If CDbl(lblCantidad.Text.Trim) <> CantidadAceptada Then
                            'Dividir Pallet
                            strQuery = "Delete ConjuntoTarea Where IDConjunto = '" & IDConjunto & "' And IDBodega = '" & strIDBodega & "' And IDTipoTarea = 2"
                            ' Before splitting, the pallet's type-2 task is deleted, the pallet is
                            ' set to the target location, and that location is marked with state
                            ' 2. Once the new pallet's task is recreated, the state is set back to
                            ' 1.
                            ObjEjecuta.EjecutaQuery(strQuery)
                            strQuery = "Update Conjunto Set IDUbicacion = '" & IDUbicacion & "' Where IDConjunto = '" & IDConjunto & "' And IDBodega = '" & strIDBodega & "' And IDCompania = '" & IDCompania & "'"
                            ObjEjecuta.EjecutaQuery(strQuery)

                            strQuery = "Update Ubicacion Set IDEstadoUbicacion = 2 Where IDUbicacion = " & IDUbicacion
                            ObjEjecuta.EjecutaQuery(strQuery)
                            ' DividirConjunto returns the id of the pallet it creates in
                            ' CantidadConjuntoSalida. That id is the one assigned and confirmed
                            ' below.
                            If Not DividirConjunto(IDConjunto, CDbl(lblCantidad.Text.Trim), CantidadConjuntoSalida) Then
                                ActiveForm = frmError
                                Exit Sub
                            Else
                                If ValidaConjuntoTarea(CantidadConjuntoSalida, strIDBodega) Then
                                    strQuery = "Update Ubicacion Set IDEstadoUbicacion = 1 Where IDUbicacion = " & IDUbicacion
                                    ObjEjecuta.EjecutaQuery(strQuery)
                                    ' Both the original and the new pallet lose their location, so
                                    ' AsignaUbicacion starts from an unplaced pallet.
                                    strQuery = "Update Conjunto Set IDUbicacion = NULL Where IDConjunto in ('" & IDConjunto & "','" & CantidadConjuntoSalida & "')"
                                    ObjEjecuta.EjecutaQuery(strQuery)

                                    ' Assignment, reservation and confirmation must happen in this
                                    ' order, and each step runs only if the previous one reported
                                    ' no error.
                                    objUbicaManual.AsignaUbicacion(CantidadConjuntoSalida, User.Identity.Name, IDRol, strIDBodega, IDUbicacion)
                                    If Not objUbicaManual.Err Then
                                        objConfirmaUbica.ApartaConjuntoParaConfirmaUbica(CantidadConjuntoSalida, User.Identity.Name)
                                        If Not objConfirmaUbica.Err Then
                                            Dim ClaseAlmacenGeneralConjunto As New ConfirmaUbica_Class
                                            objConfirmaUbica.ConfirmaUbicacion(CantidadConjuntoSalida, User.Identity.Name, IDRol, 0)
                                            If Not objConfirmaUbica.Err Then
                                                ' These variables are cleared so that
                                                ' UbicaPalletsPasilloSurtido can store the next
                                                ' pallet.
                                                ObjVariables.Elimina(User.Identity.Name, "CantidadASurtir")
                                                ObjVariables.Elimina(User.Identity.Name, "CantidadDisponible")
                                                ObjVariables.Elimina(User.Identity.Name, "IDConjunto")
                                                ObjVariables.Elimina(User.Identity.Name, "IDUbicacion")
                                                ' The remainder of the original pallet goes back
                                                ' into the container with no location, and its task
                                                ' loses its final location and in-transit quantity.
                                                ' This makes it eligible again for the next pass.
                                                strQuery = "Update Conjunto Set IDUbicacion = NULL,"
                                                strQuery &= " IDContenedor = '" & TextoSql(IDContenedor) & "'"
                                                strQuery &= " Where IDConjunto = '" & IDConjunto & "' And IDCompania = '" & IDCompania & "'"
                                                ObjEjecuta.EjecutaQuery(strQuery)
                                                strQuery = "Update Ubicacion Set IDEstadoUbicacion = 1 Where IDUbicacion = " & IDUbicacion
                                                ObjEjecuta.EjecutaQuery(strQuery)
                                                strQuery = "Update ConjuntoTarea Set IDUbicacionFinal = NULL,CantidadTransito = 0 Where IDConjunto = '" & IDConjunto & "' And IDBodega = '" & strIDBodega & "'"
                                                ObjEjecuta.EjecutaQuery(strQuery)

                                                UbicaPalletsPasilloSurtido()
                                            Else
                                                lblMsg.Text = objConfirmaUbica.ErrorStr
                                                ' If confirmation fails, the reservation is released
                                                ' with a separate ConfirmaUbica_Class instance, and
                                                ' any release error is appended to the message.
                                                ClaseAlmacenGeneralConjunto.RechazaConjuntoParaConfirmaUbica(CantidadConjuntoSalida, User.Identity.Name)
                                                If ClaseAlmacenGeneralConjunto.Err Then lblMsg.Text &= ClaseAlmacenGeneralConjunto.ErrorStr
                                                ActiveForm = frmError
                                            End If
                                        Else
                                            lblMsg.Text = objConfirmaUbica.ErrorStr
                                            ActiveForm = frmError
                                        End If
                                    Else
                                        lblMsg.Text = objUbicaManual.ErrorStr
                                        ActiveForm = frmError
                                    End If
                                Else
                                    ActiveForm = frmError
                                End If
                            End If
                        Else
                            ' Whole-pallet path: it recreates the task if needed, then assigns,
                            ' reserves and confirms the original pallet without touching the
                            ' container.
                            If ValidaConjuntoTarea(IDConjunto, strIDBodega) Then
                                objUbicaManual.AsignaUbicacion(IDConjunto, User.Identity.Name, IDRol, strIDBodega, IDUbicacion)
                                If Not objUbicaManual.Err Then
                                    objConfirmaUbica.ApartaConjuntoParaConfirmaUbica(IDConjunto, User.Identity.Name)
                                    If Not objConfirmaUbica.Err Then
                                        Dim ClaseAlmacenGeneralConjunto As New ConfirmaUbica_Class
                                        objConfirmaUbica.ConfirmaUbicacion(IDConjunto, User.Identity.Name, IDRol, 0)
                                        If Not objConfirmaUbica.Err Then
                                            ObjVariables.Elimina(User.Identity.Name, "CantidadASurtir")
                                            ObjVariables.Elimina(User.Identity.Name, "CantidadDisponible")
                                            ObjVariables.Elimina(User.Identity.Name, "IDConjunto")
                                            ObjVariables.Elimina(User.Identity.Name, "IDUbicacion")

                                            UbicaPalletsPasilloSurtido()
                                        Else
                                            ' _RechazaConjuntoConfirma releases the reservation
                                            ' for the stored pallet and returns its error text, or
                                            ' nothing on success.
                                            lblMsg.Text = objConfirmaUbica.ErrorStr & _RechazaConjuntoConfirma()
                                            ActiveForm = frmError
                                        End If
                                    Else
                                        lblMsg.Text = objConfirmaUbica.ErrorStr
                                        ActiveForm = frmError
                                    End If
                                Else
                                    lblMsg.Text = objUbicaManual.ErrorStr
                                    ActiveForm = frmError
                                End If
                            Else
                                lblMsg.Text = "Error al recrear ConjuntoTarea."
                                ActiveForm = frmError
                            End If
                        End If

                    Else

                        ' Resets the quantity fields to the full available amount and switches to
                        ' manual location entry, updating FormaActual so that errorResume agrees.
                        txtCantidad.Text = CantidadDisponible
                        lblCantidad.Text = CantidadDisponible
                        ObjVariables.Modifica(User.Identity.Name, "FormaActual", "frmSeleccionaUbicacionManual")
                        _ActivaPantalla("frmSeleccionaUbicacionManual")

                    End If

                Else
                    lblMsg.Text = "Cantidad confirmada incorrecta."
                    ActiveForm = frmError
                End If

            Else
                lblMsg.Text = "El Pallet escaneado no es el correcto."
                ActiveForm = frmError
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            ' The scan fields are cleared in every outcome, so the next attempt needs a fresh
            ' scan.
            ObjEjecuta = Nothing
            txtIDConjuntoUbica.Text = Nothing
            txtCantidad.Text = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Scan handler of the pallet screen. It rejects a mismatched pallet before calling
    ''' ValidaTipoArrastre, which repeats the check itself.
    ''' </summary>
    Public Sub cmdUbicaProducto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim txtIDConjuntoUbica As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtIDConjuntoUbica"), TextBox)
        Dim lblPallet As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblPallet"), Label)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Try
            If txtIDConjuntoUbica.Text.Trim = lblPallet.Text.Trim Then
                ValidaTipoArrastre()
            Else
                lblMsg.Text = "El Pallet no es el correcto."
                ActiveForm = frmError
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        End Try
    End Sub

    ''' <summary>
    ''' Releases the confirmation reservation of the stored pallet and returns the error text. It
    ''' clears lblErrorMsg on success, so callers can append the result to a message.
    ''' </summary>
    Private Function _RechazaConjuntoConfirma() As String

        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim objConfirma As New ConfirmaUbica_Class
        Dim objVariables As New VariablesRF_Class
        Dim IDConjunto As String

        IDConjunto = Trim$(objVariables.ObtieneValor(User.Identity.Name, "IDConjunto"))

        objConfirma.RechazaConjuntoParaConfirmaUbica(IDConjunto, User.Identity.Name)
        If Not objConfirma.Err Then
            lblMsg.Text = Nothing
        Else
            lblMsg.Text = objConfirma.ErrorStr
        End If
        objConfirma = Nothing

        Return lblMsg.Text
    End Function

    ''' <summary>
    ''' Chooses the next pallet of the container and the screen for it. It stores the pallet,
    ''' quantities, location and TipoUbicacion in VariablesRF. When no unplaced pallet remains, it
    ''' shows frmFinal.
    ''' </summary>
    Private Sub UbicaPalletsPasilloSurtido()
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim objVariables As New VariablesRF_Class, objValida As New Ubica_Class
        Dim strQuery As String = ""
        Dim Ejecuta As New DBNew_Class
        Dim IDCompania As Integer = 0
        Dim IDContenedor As String = Nothing
        Dim IDRol As Integer = 0
        Dim IDUbicacion As Integer
        Dim objConjuntoTarea As New ConjuntoTarea_Class
        Dim objConfirmaUbica As New ConfirmaUbica_Class
        Dim dsDatos As DataSet

        'realiza la consulta de los datos
        Try
            IDCompania = objVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            IDContenedor = objVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
            IDRol = objVariables.ObtieneValor(User.Identity.Name, "IDRol")

            'Ubica conjunto en pasillo con jalado de producto
            strQuery &= "select c.idconjunto,c.Cantidad 'CantidadDisponible',ps.idproducto,ps.IDUbicacion,ps.minimo,ps.reordenar,ps.prioridad," & vbNewLine
            ' CantidadASurtir = (minimo + reordenar - boxes already at the slot) * the pallet's
            ' UnidadXCaja, where boxes are summed as ceiling(Cantidad / UnidadXCaja). Example:
            ' minimo 10, reordenar 5, slot holds 25 and 10 units at 12 per box gives 3 + 1 = 4
            ' boxes, and (15 - 4) * 12 = 132.
            strQuery &= "CAST((round(((ps.minimo + ps.reordenar) - (select isnull(sum(CEILING(convert(float,Cantidad) / convert(float,UnidadXCaja))),0) Existenica from conjunto" & vbNewLine
            strQuery &= "where idubicacion = ps.IDUbicacion and IDProducto = ps.IDProducto and idcompania = ps.IDCompania)),0)) * c.UnidadXCaja  as numeric(8,0)) as CantidadASurtir" & vbNewLine
            strQuery &= "from conjunto c" & vbNewLine
            strQuery &= "inner join pasillosurtido ps on ps.idcompania = c.idcompania and c.idproducto = ps.idproducto" & vbNewLine
            strQuery &= "inner join ubicacion u on ps.idubicacion = u.idubicacion" & vbNewLine
            strQuery &= "where c.idcontenedor = '" & TextoSql(IDContenedor) & "' and c.idcompania = '" & IDCompania & "'" & vbNewLine
            ' Only slots whose minimo + reordenar is greater than the boxes present are returned.
            ' In the example above, 15 > 4 qualifies; a slot holding 15 boxes would not.
            strQuery &= "and ((ps.minimo + ps.reordenar) > (select isnull(sum(CEILING(convert(float,Cantidad) / convert(float,UnidadXCaja))),0) Existenica from conjunto" & vbNewLine
            strQuery &= "where idubicacion = ps.IDUbicacion and IDProducto = ps.IDProducto and idcompania = ps.IDCompania))" & vbNewLine
            strQuery &= "order by ps.prioridad" & vbNewLine

            dsDatos = Ejecuta.ObtienConsulta(strQuery)
            If dsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = dsDatos.Tables(0)
                ' Only the first row, the lowest prioridad, is used. The loop exits after storing
                ' it, and the whole method returns without checking general placement.
                For Each Row As DataRow In Tabla.Rows
                    objVariables.Escribe(User.Identity.Name, "IDUbicacion", Row("IDUbicacion").ToString)
                    objVariables.Escribe(User.Identity.Name, "IDConjunto", Row("IDConjunto").ToString)
                    objVariables.Escribe(User.Identity.Name, "CantidadDisponible", Row("CantidadDisponible").ToString)
                    objVariables.Escribe(User.Identity.Name, "CantidadASurtir", Row("CantidadASurtir").ToString)
                    objVariables.Modifica(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                    objVariables.Escribe(User.Identity.Name, "TipoUbicacion", "Automatica")
                    _ActivaPantalla("frmConfirmaUbicacion")
                    Exit For
                Next
                Exit Sub
            End If
            ' Second phase, reached only when no picking slot needs stock: pallets in the
            ' container that have no location yet.
            strQuery = "select IDConjunto,IDUbicacion,IDContenedor,Cantidad from Conjunto Where IDContenedor = '" & TextoSql(IDContenedor) & "' And IDCompania = '" & IDCompania & "' and IDUbicacion is NULL"
            dsDatos = Ejecuta.ObtienConsulta(strQuery)
            If dsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = dsDatos.Tables(0)
                For Each Row As DataRow In Tabla.Rows
                    ' Asignacion sets IDUbicacion to a location that can take the pallet, or to 0.
                    ' Only the first pallet is handled, on either branch.
                    If Asignacion(Row("IDConjunto").ToString, IDUbicacion) Then
                        ' A location found leads to the confirm screen. Zero leads to the pallet
                        ' screen in "Manual" mode, and from there ValidaTipoArrastre opens manual
                        ' location entry.
                        If IDUbicacion > 0 Then
                            objVariables.Escribe(User.Identity.Name, "CantidadDisponible", Row("Cantidad").ToString)
                            objVariables.Escribe(User.Identity.Name, "CantidadASurtir", Row("Cantidad").ToString)
                            objVariables.Escribe(User.Identity.Name, "IDUbicacion", CStr(IDUbicacion))
                            objVariables.Escribe(User.Identity.Name, "IDConjunto", Row("IDConjunto").ToString)
                            objVariables.Escribe(User.Identity.Name, "TipoUbicacion", "Automatica")
                            objVariables.Modifica(User.Identity.Name, "FormaActual", "frmConfirmaUbicacion")
                            _ActivaPantalla("frmConfirmaUbicacion")
                            Exit For
                        Else
                            objVariables.Escribe(User.Identity.Name, "CantidadDisponible", Row("Cantidad").ToString)
                            objVariables.Escribe(User.Identity.Name, "CantidadASurtir", Row("Cantidad").ToString)
                            objVariables.Escribe(User.Identity.Name, "IDUbicacion", CStr(IDUbicacion))
                            objVariables.Escribe(User.Identity.Name, "IDConjunto", Row("IDConjunto").ToString)
                            objVariables.Escribe(User.Identity.Name, "TipoUbicacion", "Manual")
                            objVariables.Modifica(User.Identity.Name, "FormaActual", "frmUbicaPallet")
                            _ActivaPantalla("frmUbicaPallet")
                            Exit For
                        End If
                    Else
                        ' Asignacion returns False only on an exception, and it has already put
                        ' the message in lblErrorMsg.
                        ActiveForm = frmError
                        Exit For
                    End If
                Next

            Else
                ' No unplaced pallets remain in the container, so the process is finished.
                ActiveForm = frmFinal
            End If

        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Ejecuta = Nothing
            dsDatos = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the stored IDEstadoCalidad back to the given pallet. Together with EstadoCalidadTemp
    ''' it forms a save-and-restore pair. Exceptions are ignored.
    ''' </summary>
    Private Sub ActualizaEstadoCalidad(ByVal IDConjunto As String)
        Dim obEjecuta As New DBNew_Class
        Dim obCalidad As New VariablesRF_Class
        Dim consultas As String = Nothing


        Try

            Dim EstadoCalidad As String = obCalidad.ObtieneValor(User.Identity.Name, "IDEstadoCalidad")
            consultas = "Update Conjunto set idestadocalidad = '" & EstadoCalidad & "' where idconjunto = '" & IDConjunto & "'"
            obEjecuta.EjecutaQuery(consultas)
        Catch ex As Exception

        Finally
            obEjecuta = Nothing
            obCalidad = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Saves the pallet's current quality state in the IDEstadoCalidad variable, and if that state
    ''' is not "A", sets the pallet to "A". ActualizaEstadoCalidad can later restore the saved
    ''' value.
    ''' </summary>
    Private Function EstadoCalidadTemp(ByVal IDConjunto As String) As Boolean
        EstadoCalidadTemp = False
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim obCalidad As New VariablesRF_Class
        Dim consultas As String = Nothing
        Dim obEjecuta As New DBNew_Class


        Try

            Dim EstadoCalidad As String = obEjecuta.ObtienePrimerDato("Select IDEstadoCalidad from conjunto where idconjunto = '" & IDConjunto & "'")
            'Guardar el estado original en variablesrf
            If EstadoCalidad <> "A" Then
                ' The variable is updated when a row already exists and created otherwise, so
                ' repeated calls keep a single row.
                If CInt(obEjecuta.ObtienePrimerDato("select count(*) from variablesrf where idusuario = '" & User.Identity.Name & "' and nombrevariable = 'IDEstadoCalidad'")) > 0 Then
                    obCalidad.Modifica(User.Identity.Name, "IDEstadoCalidad", EstadoCalidad)
                Else
                    obCalidad.Escribe(User.Identity.Name, "IDEstadoCalidad", EstadoCalidad)
                End If
                'Cambiar a estado de calidad "A"
                consultas = "update conjunto set idestadocalidad = 'A' where idconjunto = '" & IDConjunto & "'"
                obEjecuta.EjecutaQuery(consultas)
            Else
                If CInt(obEjecuta.ObtienePrimerDato("select count(*) from variablesrf where idusuario = '" & User.Identity.Name & "' and nombrevariable = 'IDEstadoCalidad'")) > 0 Then
                    obCalidad.Modifica(User.Identity.Name, "IDEstadoCalidad", EstadoCalidad)
                Else
                    obCalidad.Escribe(User.Identity.Name, "IDEstadoCalidad", EstadoCalidad)
                End If
            End If
            EstadoCalidadTemp = True

        Catch ex As Exception
            EstadoCalidadTemp = False
            lblMsg.Text = ex.Message

        Finally
            obCalidad = Nothing
            obEjecuta = Nothing

        End Try


    End Function

    ''' <summary>
    ''' Looks for a location in the user's warehouse that already holds the same product and has
    ''' enough free room for this pallet's quantity. The result goes into IDUbicacion (0 if none).
    ''' Returns False only when an exception occurs.
    ''' </summary>
    Private Function Asignacion(ByVal _IDConjunto As String, ByRef IDUbicacion As Integer) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim blnOK As Boolean = True
        Dim objConsulta As New DBNew_Class
        Dim strIDUsuario As String = User.Identity.Name
        Dim intIDRol As Integer
        Dim objVariables As New VariablesRF_Class
        intIDRol = objVariables.ObtieneValor(User.Identity.Name, "IDRol")
        Dim dblCantidad As Double = 0, strSql As String = Nothing
        Dim intIDBodega As Integer = 0, IDCOMPANIA As Integer = 0, dsDatos As DataSet, dsConjunto As DataSet
        Dim strIDProducto As String = Nothing
        IDUbicacion = 0
        Asignacion = True
        Try
            intIDBodega = objVariables.ObtieneValor(User.Identity.Name, "IDBodega")
            IDCOMPANIA = objVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            strSql = "Select * from conjunto where idconjunto = '" & _IDConjunto & "' and idcompania = '" & IDCOMPANIA & "' and idbodega = '" & intIDBodega & "'"
            dsConjunto = objConsulta.ObtienConsulta(strSql)
            If dsConjunto.Tables(0).Rows.Count > 0 Then
                strIDProducto = dsConjunto.Tables(0).Rows(0).Item("IDProducto").ToString

                dblCantidad = CDbl(dsConjunto.Tables(0).Rows(0).Item("Cantidad").ToString)
                ' Product and quantity are placed in T-SQL variables, so the search conditions
                ' below refer to them by name.
                strSql = "DECLARE @IDProducto VARCHAR(50),@Cantidad Numeric(16,2)" & vbNewLine
                strSql &= "SET @IDProducto='" & strIDProducto & "'" & vbNewLine
                strSql &= "SET @Cantidad='" & CStr(dblCantidad) & "'" & vbNewLine
                strSql &= "Select C.IDUbicacion" & vbNewLine
                strSql &= "FROM Conjunto C(NOLOCK)" & vbNewLine
                strSql &= "INNER JOIN Ubicacion U(NOLOCK)ON C.IDBodega=U.IDBodega AND C.IDUbicacion=U.IDUbicacion" & vbNewLine
                strSql &= "WHERE C.IDBodega=" & intIDBodega & " AND C.IDCompania=" & IDCOMPANIA & " AND C.IDProducto=@IDProducto" & vbNewLine
                ' Pallets with any task other than type 5 are excluded, so their locations are
                ' never offered.
                strSql &= "AND C.IDConjunto NOT IN(SELECT IDConjunto FROM ConjuntoTarea WHERE IDTipoTarea NOT IN(5))" & vbNewLine
                ' Free room is UnidadXCaja * CajaXConjunto - Cantidad of the pallet already
                ' stored. For example, 12 * 10 - 80 = 40 leaves room for 30 units but not for 50.
                strSql &= "AND ((C.UnidadXCaja*C.CajaXConjunto)-C.Cantidad)>=@Cantidad" & vbNewLine
                ' The location must have block state 1 and usage code 1 or 6.
                strSql &= "AND U.IDBloqueo=1 AND U.IDUsoUbicacion IN(1,6)" & vbNewLine
                dsDatos = objConsulta.ObtienConsulta(strSql)

                ' The query has no ORDER BY, so when several locations qualify, the first row the
                ' server returns is used.
                If dsDatos.Tables(0).Rows.Count > 0 Then IDUbicacion = CInt(dsDatos.Tables(0).Rows(0).Item("IDUbicacion").ToString)
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            blnOK = False
        Finally
            dsConjunto = Nothing
            dsDatos = Nothing
            objConsulta = Nothing
            objVariables = Nothing
            ' Setting the result in Finally makes an exception return False while still releasing
            ' the objects.
            Asignacion = blnOK
        End Try
    End Function

    ''' <summary>
    ''' Fills the confirm-location screen with the area, sector, aisle, side, X,Y position and name
    ''' of the stored location in the user's warehouse.
    ''' </summary>
    Private Sub CargaDatosUbicacion()
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        Dim lblArea As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblArea"), Label)
        Dim lblSector As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblXY"), Label)
        Dim lblNombreUbicacion As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion"), Label)

        Dim ObjVar As New VariablesRF_Class
        Dim Query As String = ""
        Dim Ejecuta As New DBNew_Class
        Dim DsDatos As DataSet

        Try
            Dim IDCompania As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDCompania")
            Dim IDBodega As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDBodega")
            Dim IDUbicacion As Integer = ObjVar.ObtieneValor(User.Identity.Name, "IDUbicacion")
            Dim IDConjunto As String = ObjVar.ObtieneValor(User.Identity.Name, "IDConjunto")
            Dim CantidadDisponible As Double = ObjVar.ObtieneValor(User.Identity.Name, "CantidadDisponible")
            Dim CantidadASurtir As Double = ObjVar.ObtieneValor(User.Identity.Name, "CantidadASurtir")

            Query &= "Select * From Ubicacion Where IDBodega = '" & CStr(IDBodega) & "' and IDUbicacion = '" & CStr(IDUbicacion) & "'"
            DsDatos = Ejecuta.ObtienConsulta(Query)
            If DsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = DsDatos.Tables(0)
                For Each Row As DataRow In Tabla.Rows
                    lblArea.Text = Row("IDArea").ToString
                    lblSector.Text = Row("IDSector").ToString
                    lblPasillo.Text = Row("IDPasillo").ToString
                    lblLado.Text = Row("IDLado").ToString
                    lblXY.Text = Row("PosX").ToString & "," & Row("PosY").ToString
                    lblNombreUbicacion.Text = Row("NombreUbicacion").ToString
                Next
            End If


        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Ejecuta = Nothing
            DsDatos = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the pallet screen with the stored pallet, its product and name, and the quantity to
    ''' move.
    ''' </summary>
    Private Sub CargaDatosUbicaProducto()
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblIDConjunto As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblPallet"), Label)
        Dim lblProducto As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblIDProducto"), Label)
        Dim lblNombreProducto As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblNombreProducto"), Label)
        Dim lblCantidad As Label = DirectCast(panelUbicaPallet.Content.FindControl("lblCantidad"), Label)
        Dim txtIDConjuntoUbica As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtIDConjuntoUbica"), TextBox)
        Dim txtCantidad As TextBox = DirectCast(panelUbicaPallet.Content.FindControl("txtCantidad"), TextBox)

        Dim ObjVariables As New VariablesRF_Class
        Dim Ejecuta As New DBNew_Class

        Try
            Dim IDCompania As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            Dim IDUbicacion As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDUbicacion")
            lblIDConjunto.Text = ObjVariables.ObtieneValor(User.Identity.Name, "IDConjunto")
            lblProducto.Text = Ejecuta.ObtienePrimerDato("select idproducto from conjunto where idconjunto = '" & lblIDConjunto.Text.Trim & "'")
            lblNombreProducto.Text = Ejecuta.ObtienePrimerDato("select nombre from producto where idproducto = '" & lblProducto.Text.Trim & "'")

            Dim CantidadASurtir As String = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadASurtir")
            Dim CantidadDisponible As String = ObjVariables.ObtieneValor(User.Identity.Name, "CantidadDisponible")

            ' The quantity shown is the smaller of what the slot needs and what the pallet holds:
            ' 132 needed and 100 available shows 100. CInt rounds fractions half to even.
            If CDbl(CantidadASurtir) <= CDbl(CantidadDisponible) Then
                lblCantidad.Text = CInt(CantidadASurtir)
            Else
                lblCantidad.Text = CInt(CantidadDisponible)
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Ejecuta = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks that the scanned location equals the stored one numerically, then moves FormaActual
    ''' to the pallet screen and loads it.
    ''' </summary>
    Public Sub cmdAceptaUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim lblArea As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblArea"), Label)
        Dim lblSector As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblSector"), Label)
        Dim lblPasillo As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblPasillo"), Label)
        Dim lblLado As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblLado"), Label)
        Dim lblXY As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblXY"), Label)
        Dim lblNombreUbicacion As Label = DirectCast(PanelConfirmaUbicacion.Content.FindControl("lblNombreUbicacion"), Label)
        Dim txtIDUbicacion As TextBox = DirectCast(PanelConfirmaUbicacion.Content.FindControl("txtIDUbicacion"), TextBox)
        Dim ObjVariables As New VariablesRF_Class, ObjEjecuta As New DBNew_Class

        Try
            Dim IDUbicacion As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDUbicacion")
            If CInt(txtIDUbicacion.Text) = IDUbicacion Then
                ObjVariables.Modifica(User.Identity.Name, "FormaActual", "frmUbicaPallet")
                txtIDUbicacion.Text = Nothing
                _ActivaPantalla("frmUbicaPallet")
            Else
                lblMsg.Text = "La Ubicación escaneada es incorrecta."
                ActiveForm = frmError
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Accepts a temporary location and stores it as IDUbicacionTemporal, which CambiaEstadoCalidad
    ''' uses. Then it moves on to pallet scanning.
    ''' </summary>
    Public Sub cmdAceptaUbicacionTemporal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtUbicacionTemporal As TextBox = DirectCast(PanelUbicacionTemporal.Content.FindControl("txtUbicacionTemporal"), TextBox)
        Dim ObjVariables As New VariablesRF_Class
        Dim Query As String
        Dim ObjEjecuta As New DBNew_Class

        Try
            Dim IDCompania As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")

            ' With a stored company of 0, nothing happens and the current form stays.
            If IDCompania <> 0 Then
                ' Only locations with usage code 3 or 6 are accepted; any other is rejected with
                ' the "not Andén/Staging" message.
                Query = "Select count(*) From Ubicacion Where IDUbicacion = '" & txtUbicacionTemporal.Text.Trim.Replace("'", "''") & "' and idusoubicacion in(3,6)"
                If CInt(ObjEjecuta.ObtienePrimerDato(Query)) > 0 Then
                    ObjVariables.Escribe(User.Identity.Name, "IDUbicacionTemporal", txtUbicacionTemporal.Text.Trim)
                    ObjVariables.Modifica(User.Identity.Name, "FormaActual", "frmSeleccionaConjunto")
                    txtUbicacionTemporal.Text = Nothing
                    ActiveForm = frmSeleccionaConjunto
                Else
                    txtUbicacionTemporal.Text = Nothing
                    lblMsg.Text = "La Ubicación no existe o no es de Andén/Staging."
                    ActiveForm = frmError
                End If
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            ObjVariables = Nothing
            ObjEjecuta = Nothing
        End Try
    End Sub

    Public Sub cmdMenuInicioUbicacionTemporal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Accepts the container scan. The container must exist for the company and hold no pallets
    ''' yet. Its id is stored and pallet scanning starts.
    ''' </summary>
    Public Sub cmdAceptaContendedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDContendor As TextBox = DirectCast(PanelSeleccionContendor.Content.FindControl("txtIDContendor"), TextBox)
        Dim ObjVariables As New VariablesRF_Class
        Dim ObjEjecuta As New DBNew_Class
        Dim IDCompania As Integer = 0

        Try
            IDCompania = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            If CInt(ObjEjecuta.ObtienePrimerDato("Select Count(*) From Contenedor Where IDContenedor = '" & txtIDContendor.Text.Trim.Replace("'", "''") & "' And IDCompania = '" & CStr(IDCompania) & "'")) > 0 Then
                If CInt(ObjEjecuta.ObtienePrimerDato("Select Count(*) From Conjunto Where IDContenedor = '" & txtIDContendor.Text.Trim.Replace("'", "''") & "' And IDCompania = '" & CStr(IDCompania) & "'")) = 0 Then
                    ObjVariables.Escribe(User.Identity.Name, "IDContenedor", txtIDContendor.Text.Trim)
                    ' FormaActual is written here, so errorResume and controlDePantallas return to
                    ' pallet scanning from now on.
                    ObjVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaConjunto")
                    ActiveForm = frmSeleccionaConjunto
                Else
                    txtIDContendor.Text = Nothing
                    ActiveForm = frmError
                    lblMsg.Text = "El Contenedor no está vacío."
                End If
            Else
                txtIDContendor.Text = Nothing
                ActiveForm = frmError
                lblMsg.Text = "El Contenedor no existe."
            End If
        Catch ex As Exception
            txtIDContendor.Text = Nothing
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            ObjEjecuta = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Cancels before placement. Every pallet of the container gets its own id as its container id,
    ''' the module variables are deleted, and the user returns to the menu.
    ''' </summary>
    Public Sub cmdCancelaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDConjunto As TextBox = DirectCast(pnlSeleccionaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim ObjVariables As New VariablesRF_Class
        Dim strQuery As String = Nothing
        Dim ObjEjecuta As New DBNew_Class

        'realiza la consulta de los datos

        Try
            Dim IDContenedor As String = ObjVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
            Dim IDCompania As Integer = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            If IDContenedor <> Nothing Then
                ' Setting IDContenedor to IDConjunto takes the pallets out of this container
                ' without leaving the column empty.
                strQuery = "update conjunto set idcontenedor = idconjunto where idcontenedor = '" & TextoSql(IDContenedor) & "' and idcompania = '" & IDCompania & "'"
                ObjEjecuta.EjecutaQuery(strQuery)
                ObjVariables.Elimina(User.Identity.Name, "FormaActual")
                ObjVariables.Elimina(User.Identity.Name, "FormaSubMenu")
                ObjVariables.Elimina(User.Identity.Name, "IDBodega")
                ObjVariables.Elimina(User.Identity.Name, "IDCompania")
                ObjVariables.Elimina(User.Identity.Name, "IDContenedor")
                ObjVariables.Elimina(User.Identity.Name, "IDRol")
                ObjVariables.Elimina(User.Identity.Name, "PermisoModulo")
                ObjVariables.Elimina(User.Identity.Name, "URL")
                goBack()
            Else
                goBack()
            End If
        Catch exc As Exception
            lblMsg.Text = exc.Message
            ActiveForm = frmError
        Finally
            ObjEjecuta = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds a scanned pallet to the stored container. Pallets with a type-1 task are rejected, and
    ''' the pallet must have no location. On success the form stays open for the next scan.
    ''' </summary>
    Public Sub cmdAceptaConjunto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDConjunto As TextBox = DirectCast(pnlSeleccionaConjunto.Content.FindControl("txtIDConjunto"), TextBox)
        Dim ObjVariables As New VariablesRF_Class
        Dim strQuery As String = Nothing
        Dim ObjEjecuta As New DBNew_Class
        Dim IDCompania%
        Dim IDContenedor As String = Nothing
        Try
            ' A pending type-1 task means the pallet must be verified first, so it cannot be
            ' loaded.
            If CInt(ObjEjecuta.ObtienePrimerDato("Select Count(*) From ConjuntoTarea Where IDConjunto = '" & txtIDConjunto.Text.Trim.Replace("'", "''") & "' And IDTipoTarea = 1")) > 0 Then
                txtIDConjunto.Text = Nothing
                lblMsg.Text = "El Conjunto debe ser verificado primero."
                ActiveForm = frmError
            Else
                strQuery = "Select count(*) from conjunto where idconjunto = '" & txtIDConjunto.Text.Trim.Replace("'", "''") & "' and idubicacion is null"
                If CInt(ObjEjecuta.ObtienePrimerDato(strQuery)) > 0 Then
                    IDCompania = ObjVariables.ObtieneValor(User.Identity.Name, "IDCompania")
                    IDContenedor = ObjVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
                    ' The pallet joins the container only within the stored company.
                    strQuery = "Update Conjunto Set IDContenedor = '" & TextoSql(IDContenedor) & "' Where IDConjunto = '" & txtIDConjunto.Text.Trim.Replace("'", "''") & "' And IDCompania = '" & CStr(IDCompania) & "'"
                    ObjEjecuta.EjecutaQuery(strQuery)
                    txtIDConjunto.Text = Nothing
                Else
                    lblMsg.Text = "El Pallet no existe."
                    ActiveForm = frmError
                End If
            End If
        Catch ex As Exception
            txtIDContendor.Text = Nothing
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            ObjEjecuta = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shows the list of pallets already loaded in the container.
    ''' </summary>
    Public Sub cmdVerLista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ActivaVistaConjuntos()
    End Sub

    ''' <summary>
    ''' Leaves the list view and returns to pallet scanning, keeping FormaActual in step.
    ''' </summary>
    Public Sub cmdCancelarConjuntos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim txtIDConjunto As TextBox = DirectCast(PanelSeleccionContendor.Content.FindControl("txtIDContendor"), TextBox)
        Dim clase As New VariablesRF_Class
        Dim ObjEjecuta As New DBNew_Class

        Try
            ActiveForm = frmSeleccionaConjunto
            clase.Modifica(User.Identity.Name, "FormaActual", "frmSeleccionaConjunto")
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Binds the container's pallets to the list. Each row's IDConjunto column shows id, product
    ''' name and quantity, for example "P1 || Bolt || 20".
    ''' </summary>
    Private Sub _ActivaVistaConjuntos()
        Dim ObjetoVariables As New VariablesRF_Class
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim olConjuntos As ObjectList = DirectCast(PanelVistaConjuntos.Content.FindControl("olConjuntos"), ObjectList)
        Dim Ejecuta As New DBNew_Class
        Dim IDCompania As String = Nothing
        Dim IDContenedor As String = Nothing
        Dim DsDatos As DataSet
        Dim Query As String = Nothing

        IDCompania = ObjetoVariables.ObtieneValor(User.Identity.Name, "IDCompania")
        IDContenedor = ObjetoVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
        Query = "SELECT (C.IDConjunto + ' || ' + P.Nombre + ' || ' + CONVERT(varchar(20),C.Cantidad)) IDConjunto,P.Nombre,C.Cantidad "
        Query &= " FROM Conjunto C"
        Query &= " INNER JOIN Producto P on C.IDCompania = P.IDCompania and C.IDProducto = P.IDProducto"
        Query &= " WHERE C.IDCompania = '" & TextoSql(IDCompania) & "' AND C.IDContenedor = '" & TextoSql(IDContenedor) & "'"
        DsDatos = Ejecuta.ObtienConsulta(Query)
        If DsDatos.Tables(0).Rows.Count > 0 Then
            olConjuntos.DataSource = DsDatos
            olConjuntos.DataBind()
            ActiveForm = frmVistaConjuntos
        Else
            lblMsg.Text = "No existen Conjuntos en el Contenedor."
            ' With an empty container, FormaActual is set to pallet scanning so that Aceptar on
            ' the error screen returns there.
            ObjetoVariables.Escribe(User.Identity.Name, "FormaActual", "frmSeleccionaConjunto")
            ActiveForm = frmError
        End If

        DsDatos = Nothing
        ObjetoVariables = Nothing
        Ejecuta = Nothing
    End Sub

    ''' <summary>
    ''' Returns from the error screen to the screen stored in FormaActual.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        errorResume()
    End Sub

    ''' <summary>
    ''' Without permission, the user is sent to the TareaAutomatica submenu.
    ''' </summary>
    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=TareaAutomatica")
    End Sub

    ''' <summary>
    ''' Leaves only when the user is really on container selection. Otherwise controlDePantallas
    ''' shows the stored screen, and then frmError replaces it so that the out-of-sequence message
    ''' is visible.
    ''' </summary>
    Public Sub cmdMenuInicio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If controlDePantallas("frmSeleccionContenedor") Then
            goBack()
        Else
            ActiveForm = frmError
        End If
    End Sub

    ''' <summary>
    ''' Compares the expected screen with FormaActual. On a mismatch it writes the out-of-sequence
    ''' message, activates the stored screen and returns False.
    ''' </summary>
    Private Function controlDePantallas(ByVal _pantalla As String) As Boolean
        Dim ObjV As New VariablesRF_Class
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)

        ObjV.SeleccionaProceso(User.Identity.Name, "FormaActual")

        If _pantalla <> ObjV.Valor Then
            lblMsg.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla correspondiente de la secuencia del proceso actual."
            _ActivaPantalla(ObjV.Valor)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Activates a screen by name and loads its data. Names that are not listed leave ActiveForm
    ''' unchanged.
    ''' </summary>
    Public Sub _ActivaPantalla(ByVal _pantalla As String)
        Dim ObjVar As New VariablesRF_Class
        Select Case _pantalla
            Case "frmSeleccionContenedor"
                ActiveForm = frmSeleccionContenedor
            Case "frmSeleccionaConjunto"
                ActiveForm = frmSeleccionaConjunto
                ' Shows or hides the cancel button according to whether placement has started.
                ValidaPermisoCancelar()
            Case "frmConfirmaUbicacion"
                ActiveForm = frmConfirmaUbicacion
                CargaDatosUbicacion()
            Case "frmUbicaGeneral"
                ' Here the data is loaded before the form is activated. If loading fails, its
                ' catch sets frmError, and that is then overwritten by the target form.
                CargaDatosUbicacionG()
                ActiveForm = frmUbicaGeneral
            Case "frmUbicaPallet"
                CargaDatosUbicaProducto()
                ActiveForm = frmUbicaPallet
            Case "frmUbicacionTemporal"
                ActiveForm = frmUbicacionTemporal
            ' The name "frmIniciaCancelacion" maps to frmCancelaProceso. It is never stored in
            ' FormaActual, so cancelling with cmdCancelaCancelaProceso returns to the screen the
            ' user came from.
            Case "frmIniciaCancelacion"
                ActiveForm = frmCancelaProceso
            Case "frmSeleccionaUbicacionManual"
                ActiveForm = frmSeleccionaUbicacionManual
        End Select
    End Sub

    ''' <summary>
    ''' Hides the cancel button once EliminaContenedor exists, which cmdUbicarPallets_Click writes
    ''' when placement starts. After that the pallets are no longer released through this button.
    ''' </summary>
    Private Sub ValidaPermisoCancelar()
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim cmdCancelaConjunto As Command = DirectCast(pnlSeleccionaConjunto.Content.FindControl("cmdCancelaConjunto"), Command)
        Dim ClaseVariables As New VariablesRF_Class
        Dim consulta As String = Nothing
        Dim ClaseEjecuta As New DBNew_Class

        Try
            consulta = "select count(*) from variablesrf where idusuario = '" & User.Identity.Name & "' and nombrevariable = 'EliminaContenedor'"
            If CInt(ClaseEjecuta.ObtienePrimerDato(consulta)) > 0 Then
                cmdCancelaConjunto.Visible = False
            Else
                cmdCancelaConjunto.Visible = True

            End If

        Catch exc As Exception
            lblMsg.Text = exc.Message
            ActiveForm = frmError
        Finally
            ClaseEjecuta = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Resumes the screen stored in FormaActual after an error. Unlike _ActivaPantalla, the
    ''' confirm-location screen is not reloaded and keeps the labels it showed before. "Menu" leaves
    ''' the module.
    ''' </summary>
    Private Sub errorResume()
        Dim ObjVar As New VariablesRF_Class
        ObjVar.SeleccionaProceso(User.Identity.Name, "FormaActual")
        Select Case ObjVar.Valor
            Case "frmSeleccionContenedor"
                ActiveForm = frmSeleccionContenedor
            Case "frmSeleccionaConjunto"
                ActiveForm = frmSeleccionaConjunto
            Case "frmConfirmaUbicacion"
                ActiveForm = frmConfirmaUbicacion
            Case "frmUbicaPallet"
                CargaDatosUbicaProducto()
                ActiveForm = frmUbicaPallet
            Case "frmUbicaGeneral"
                CargaDatosUbicacionG()
                ActiveForm = frmUbicaGeneral
            Case "frmUbicacionTemporal"
                ActiveForm = frmUbicacionTemporal
            Case "frmSeleccionaUbicacionManual"
                ActiveForm = frmSeleccionaUbicacionManual
            Case "Menu"
                goBack()
        End Select
    End Sub

    ''' <summary>
    ''' Deletes all of the user's VariablesRF rows and returns to the index page, opening the stored
    ''' submenu if there is one.
    ''' </summary>
    Private Sub goBack()
        Dim ObjV As New VariablesRF_Class With {.IDUsuario = User.Identity.Name}
        ' The submenu is read before the per-user delete, which also removes FormaSubMenu. An
        ' empty value counts as Nothing and opens the plain index.
        Dim Regresa As String = ObjV.ObtieneValor(User.Identity.Name, "FormaSubMenu")
        ObjV.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        If Regresa = Nothing Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=" & Regresa)
        End If
    End Sub

    ''' <summary>
    ''' When the page's view state has expired, the user is sent to the timeout page instead of a
    ''' broken postback.
    ''' </summary>
    Protected Overrides Sub OnViewStateExpire(ByVal e As System.EventArgs)
        RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
    End Sub

#Region "Division de Conjunto"
    ''' <summary>
    ''' Splits a pallet through DivisionConjunto_Class and returns the new pallet's id in
    ''' IDConjuntoNuevo. It also copies or creates its ConjuntoTarea row. Returns True when the
    ''' division reports no error.
    ''' </summary>
    Private Function DividirConjunto(ByRef _IDConjunto As String, ByRef _Cantidad As Double, ByRef IDConjuntoNuevo As String) As Boolean
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim objDivisionConjunto As New DivisionConjunto_Class
        Dim strSIDUsuario As String = User.Identity.Name
        Dim intIDRol As Integer = Session("Rol")
        Dim strComentario As String = "Division de pallet, opcion traspaso pieza."
        Dim intTipoDivision As Integer = 1
        Dim objDocumentoIngreso As New DocumentoIngreso_Class
        Dim objConjunto As New Conjunto_Class
        Dim ObjConjuntoTarea As New ConjuntoTarea_Class
        Dim ObjConjuntoTareaInsert As New ConjuntoTarea_Class
        Dim objConfiguracionIngreso As New ConfiguracionIngreso_Class
        Dim blnPermite As Boolean
        Dim ClaseEjecuta As New DBNew_Class
        Dim ClaseVariables As New VariablesRF_Class
        objConjunto.IDConjunto = _IDConjunto
        ' The chain pallet → entry document → entry configuration decides blnPermite. Any failed
        ' lookup leaves it False, and so does any value other than "SI".
        objConjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
        If Not objConjunto.Err Then
            objDocumentoIngreso.IDDocumentoIngreso = objConjunto.IDDocumentoIngreso
            objDocumentoIngreso.SeleccionaProceso(DocumentoIngreso_Class.OpcionConsulta.SeleccionaLlave)
            If Not objDocumentoIngreso.Err Then
                objConfiguracionIngreso.IDBodega = objDocumentoIngreso.IDBodega
                objConfiguracionIngreso.IDCompania = objDocumentoIngreso.IDCompania
                objConfiguracionIngreso.IDTipoIngreso = objDocumentoIngreso.IDTipoIngreso
                objConfiguracionIngreso.SeleccionaProceso()
                If Not objConfiguracionIngreso.Err Then
                    If objConfiguracionIngreso.NuevoLoteArmadoIncompleto = "SI" Then
                        blnPermite = True
                    End If
                End If
            End If
        End If

        DividirConjunto = False
        ' Division type 1 with a fixed comment. The quantity and permission flag are passed as
        ' they stand.
        objDivisionConjunto.ControlDivisionConjunto(_IDConjunto, strSIDUsuario, _Cantidad, intIDRol, strComentario, intTipoDivision, blnPermite)
        If objDivisionConjunto.Err Then
            DividirConjunto = False
            lblMsg.Text = objDivisionConjunto.ErrorStr
        Else
            DividirConjunto = True
            ObjConjuntoTarea.IDConjunto = _IDConjunto
            ObjConjuntoTarea.SeleccionaProceso()

            If Not ObjConjuntoTarea.Err Then
                ' If the original pallet has a task, it is copied and the copy is re-keyed to the
                ' new pallet before insertion.
                ObjConjuntoTareaInsert.Copia(ObjConjuntoTarea)
                ' The new pallet is taken as the highest IDConjunto whose ConjuntoOrigen is the
                ' original. The ordering is by the id column, so "P10" sorts before "P9" when ids
                ' are strings.
                Dim StrQuery As String = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & _IDConjunto & "' ORDER BY IDConjunto DESC"
                Dim IDConjuntoDivision As String = ClaseEjecuta.ObtienePrimerDato(StrQuery)
                ObjConjuntoTareaInsert.IDConjunto = IDConjuntoDivision
                IDConjuntoNuevo = IDConjuntoDivision
                ObjConjuntoTareaInsert.Agrega()
            Else
                ' Without an existing task, a type-2 record is built with the split quantity in
                ' transit and fixed location and state values, keyed to the original pallet id.
                Dim StrQuery As String = "SELECT IDConjunto FROM Conjunto(NOLOCK)WHERE ConjuntoOrigen ='" & _IDConjunto & "' ORDER BY IDConjunto DESC"
                Dim IDConjuntoDivision As String = ClaseEjecuta.ObtienePrimerDato(StrQuery)
                'Agrega Registro ConjuntoTarea
                IDConjuntoNuevo = IDConjuntoDivision
                ObjConjuntoTareaInsert.IDBodega = ClaseVariables.ObtieneValor(User.Identity.Name, "IDBodega")
                ObjConjuntoTareaInsert.CantidadTransito = _Cantidad
                ObjConjuntoTareaInsert.IDTipoTarea = 2
                ObjConjuntoTareaInsert.IDUbicacionActual = 71
                ObjConjuntoTareaInsert.IDEstadoTarea = 4
                IDConjuntoNuevo = IDConjuntoDivision
                ObjConjuntoTareaInsert.IDConjunto = _IDConjunto
                ObjConjuntoTareaInsert.Agrega()
            End If
        End If
        objDocumentoIngreso = Nothing
        objConjunto = Nothing
        objConfiguracionIngreso = Nothing
        objDivisionConjunto = Nothing
    End Function
#End Region

    ''' <summary>
    ''' Opens the cancel confirmation screen without changing FormaActual.
    ''' </summary>
    Public Sub cmdIniciaCancelaProceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _ActivaPantalla("frmIniciaCancelacion")
    End Sub

    ''' <summary>
    ''' Confirms cancellation. It releases every pallet of the container and clears the current
    ''' pallet's location if cancelling started from general placement, then leaves the module.
    ''' </summary>
    Public Sub cmdAceptaCancelaProceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        Dim objVariables As New VariablesRF_Class
        Dim strQuery As String = Nothing
        Dim Ejecuta As New DBNew_Class
        Dim strIDContenedor As String = Nothing
        Dim dsDatos As DataSet
        Dim strIDConjunto As String = Nothing
        Dim strIDBodega As String = Nothing
        Dim strIDCompania As String = Nothing

        'realiza la consulta de los datos
        Try
            strIDContenedor = objVariables.ObtieneValor(User.Identity.Name, "IDContenedor")
            strIDConjunto = objVariables.ObtieneValor(User.Identity.Name, "IDConjunto")
            strIDBodega = objVariables.ObtieneValor(User.Identity.Name, "IDBodega")
            strIDCompania = objVariables.ObtieneValor(User.Identity.Name, "IDCompania")
            strQuery = "Select * From Conjunto Where IDContenedor = '" & TextoSql(strIDContenedor) & "'"
            dsDatos = Ejecuta.ObtienConsulta(strQuery)
            If dsDatos.Tables(0).Rows.Count > 0 Then
                Dim Tabla As DataTable = dsDatos.Tables(0)
                For Each Row As DataRow In Tabla.Rows
                    ' Each pallet gets its own id as its container id, one update per row.
                    strQuery = "Update Conjunto Set IDContenedor = '" & TextoSql(Row("IDConjunto").ToString) & "' Where IDContenedor = '" & TextoSql(strIDContenedor) & "' and idconjunto = '" & TextoSql(Row("IDConjunto").ToString) & "'"
                    Ejecuta.EjecutaQuery(strQuery)
                Next
            End If

            ' The "1" in lblErrorMsg is the marker that cmdCancelaUbicacionG_Click sets. Only in
            ' that case is the assigned location of the stored pallet cleared.
            If lblMsg.Text = "1" Then
                strQuery = "Update Conjunto Set IDUbicacion = NULL Where IDConjunto = '" & strIDConjunto & "'" & vbNewLine
                strQuery &= "and IDBodega = '" & strIDBodega & "' and IDCompania = '" & strIDCompania & "'" & vbNewLine
                Ejecuta.EjecutaQuery(strQuery)
            End If
            ' The marker is cleared so that it cannot affect a later cancellation.
            lblMsg.Text = ""
            goBack()
        Catch ex As Exception
            lblMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            Ejecuta = Nothing
            objVariables = Nothing
            dsDatos = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the cancellation and reactivates the screen stored in FormaActual.
    ''' </summary>
    Public Sub cmdCancelaCancelaProceso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objVariables As New VariablesRF_Class
        Dim strFormaActual As String = Nothing

        Try
            strFormaActual = objVariables.ObtieneValor(User.Identity.Name, "FormaActual")
            _ActivaPantalla(strFormaActual)
        Catch ex As Exception
            lblErrorMsg.Text = ex.Message
            ActiveForm = frmError
        Finally
            objVariables = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Marks that cancellation started from general placement by putting "1" in lblErrorMsg, which
    ''' cmdAceptaCancelaProceso_Click checks later.
    ''' </summary>
    Public Sub cmdCancelaUbicacionG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lblMsg As Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), Label)
        lblMsg.Text = "1"
        _ActivaPantalla("frmIniciaCancelacion")
    End Sub

    ''' <summary>
    ''' Doubles single quotes for use inside a SQL string literal, so "A'B" becomes "A''B". Nothing
    ''' is returned as Nothing.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As String) As String
        If valor Is Nothing Then Return Nothing
        Return valor.Replace("'", "''")
    End Function
End Class
