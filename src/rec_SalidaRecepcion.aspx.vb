''' <summary>
''' Lists the transport receptions of one warehouse and registers their exit, for the company held
''' in the session. On first load, Page_Load checks permissions, fills the option combo and calls
''' Inicializa, which restores the user's last filter values and loads the grid. Combo changes, the
''' filter button and column sorting all go through AplicaFiltro. AplicaFiltro checks that the
''' warehouse/company uses the yard module, turns the chosen option into a state code and calls one
''' of the two refreshGrid overloads. Those overloads share the sort through lblSort and ViewState.
''' The exit button runs ValidaSalidaRecepcion, then VerificaSalidaRecepcion, then SalidaRecepcion,
''' which registers every checked row inside one shared transaction. When a confirmation is needed,
''' the exit is deferred until a postback arrives with txtConfirma set to "SI".
''' </summary>
Public Class rec_SalidaRecepcion
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Codes compared with grid cell 5 in VerificaSalidaRecepcion to see whether a unit still holds
    ''' its load.
    ''' </summary>
    Private Enum EstadoOperacion
        Cargado = 1
        Descargado = 2
    End Enum

    ''' <summary>
    ''' Numeric state codes written into txtIDEstadoRecepcion as the grid filter and compared with
    ''' grid cell 3; only EsperaAndenCajon (6) allows an exit.
    ''' </summary>
    Private Enum EstadoRecepcion
        AsignacionAnden = 1
        ConfirmacionAnden = 2
        ComienzaDescarga = 3
        ComienzaCarga = 4
        PendientePorLiberar = 5
        EsperaAndenCajon = 6
        AsignacionCajon = 7
        ConfirmacionCajon = 8
        RegistraEntrada = 9
    End Enum

    ''' <summary>
    ''' Codes compared with grid cell 1; they choose both the operation-state check and the
    ''' confirmation text.
    ''' </summary>
    Private Enum TipoRecepcion
        Descarga = 1
        Carga = 2
        DescargaCarga = 3
    End Enum

#Region " OK - Código generado por el Diseñador de Web Forms "

    'El Diseñador de Web Forms requiere esta llamada.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTA: el Diseñador de Web Forms requiere la siguiente declaración del marcador de posición.
    'No se debe eliminar o mover.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Saves the three filter textboxes under keys built from the user name plus the page path and
    ''' a suffix, so ObtieneValores can read them back on the next first load. The refresh routines
    ''' call it only when the grid has rows.
    ''' </summary>
    Private Sub EscribeValores()
        Dim VarPC As New LORSANIX.VariablesPC_Class

        With VarPC
            .Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega", Me.txtIDBodega.Text)
            .Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDTipoRecepcion", Me.txtIDTipoRecepcion.Text)
            .Escribe(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDEstadoRecepcion", Me.txtIDEstadoRecepcion.Text)

            ' Err is checked once, after all three writes.
            If .Err Then
                LORSANIX.Common_Class.DisplayError(Me, "No se escribieron los valores de las variables de la pagina", False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reloads the grid using the sort stored in ViewState by the other overload, or
    ''' IDRecepcionTransporte ascending when no column has been sorted yet.
    ''' </summary>
    Private Sub refreshGrid()
        Dim RecepcionTransporte As New LORSANIX.RecepcionTransporte_Class
        Dim ds As System.Data.DataSet

        RecepcionTransporte.CampoOrdena = "IDRecepcionTransporte"
        ' Setting lblSort to the default column means the first header click on
        ' IDRecepcionTransporte matches it in refreshGrid(String) and sorts descending.
        If ViewState("CampoOrdena") Is Nothing Then Me.lblSort.Text = RecepcionTransporte.CampoOrdena
        RecepcionTransporte.TipoOrdena = "ASC"
        If ViewState("CampoOrdena") IsNot Nothing Then
            RecepcionTransporte.CampoOrdena = CStr(ViewState("CampoOrdena"))
            RecepcionTransporte.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        ' Callers check that the warehouse text is not empty first; non-numeric text throws here.
        RecepcionTransporte.IDBodega = CInt(CLng(Me.txtIDBodega.Text))

        ' An empty TextBox compares equal to Nothing in VB, so blank filters leave the property
        ' unset.
        If Me.txtIDTipoRecepcion.Text <> Nothing Then
            RecepcionTransporte.IDTipoRecepcion = CInt(Me.txtIDTipoRecepcion.Text)
        End If

        If Me.txtIDEstadoRecepcion.Text <> Nothing Then
            RecepcionTransporte.IDEstadoRecepcion = CInt(Me.txtIDEstadoRecepcion.Text)
        End If

        ' "Lista para salir" uses the exit query; every other option uses the andén/cajón query,
        ' filtered by the state code that OpcionEstadoRecepcion set.
        If Me.ddlOpcion.SelectedValue = "Lista para salir" Then
            ds = RecepcionTransporte.Selecciona(LORSANIX.RecepcionTransporte_Class.OpcionConsulta.SeleccionaXSalir)
        Else
            ds = RecepcionTransporte.Selecciona(LORSANIX.RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAccionAndenCajon)
        End If

        If RecepcionTransporte.Err Then
            LORSANIX.Common_Class.DisplayError(Me, RecepcionTransporte.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            ' A page index left over from a larger result makes the DataGrid throw on bind, so the
            ' catch rebinds from the first page.
            Try
                Me.DGDatos.DataBind()
            Catch Excptn As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try

            ' Filter values are saved only when the result has rows; an empty result also unbinds
            ' the grid.
            If Me.DGDatos.Items.Count > 0 Then
                Me.EscribeValores()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End If

        RecepcionTransporte = Nothing

        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sorts by a header column and toggles the direction. Display names are mapped to query column
    ''' expressions; the mapped expression and direction are stored in ViewState for the no-argument
    ''' overload.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim RecepcionTransporte As New LORSANIX.RecepcionTransporte_Class
        Dim ds As System.Data.DataSet

        ' Example: "TipoTransporte" becomes "TT.Nombre"; any unlisted name is used unchanged.
        Select Case _CampoOrdena
            Case "IDTipoTransporte"
                RecepcionTransporte.CampoOrdena = "R.IDTipoTransporte"
            Case "TipoTransporte"
                RecepcionTransporte.CampoOrdena = "TT.Nombre"
            Case Else
                RecepcionTransporte.CampoOrdena = _CampoOrdena
        End Select

        ' lblSort keeps the raw column name. For example, with "IDTipoTransporte": the first click
        ' gives ASC and stores the name, the second matches and gives DESC and clears lblSort, and
        ' the third gives ASC again.
        If _CampoOrdena = Me.lblSort.Text Then
            Me.lblSort.Text = Nothing
            RecepcionTransporte.TipoOrdena = "DESC"
        Else
            Me.lblSort.Text = _CampoOrdena
            RecepcionTransporte.TipoOrdena = "ASC"
        End If
        ViewState("CampoOrdena") = RecepcionTransporte.CampoOrdena
        ViewState("TipoOrdena") = RecepcionTransporte.TipoOrdena

        ' From here on, the loading and binding steps are the same as in the no-argument overload.
        RecepcionTransporte.IDBodega = CInt(CLng(Me.txtIDBodega.Text))

        If Me.txtIDTipoRecepcion.Text <> Nothing Then
            RecepcionTransporte.IDTipoRecepcion = CInt(Me.txtIDTipoRecepcion.Text)
        End If

        If Me.txtIDEstadoRecepcion.Text <> Nothing Then
            RecepcionTransporte.IDEstadoRecepcion = CInt(Me.txtIDEstadoRecepcion.Text)
        End If

        If Me.ddlOpcion.SelectedValue = "Lista para salir" Then
            ds = RecepcionTransporte.Selecciona(LORSANIX.RecepcionTransporte_Class.OpcionConsulta.SeleccionaXSalir)
        Else
            ds = RecepcionTransporte.Selecciona(LORSANIX.RecepcionTransporte_Class.OpcionConsulta.SeleccionaXAccionAndenCajon)
        End If


        If RecepcionTransporte.Err Then
            LORSANIX.Common_Class.DisplayError(Me, RecepcionTransporte.ErrorStr, False)
        Else
            Me.DGDatos.DataSource = ds
            Try
                Me.DGDatos.DataBind()
            Catch Excptn As System.Exception
                Me.DGDatos.CurrentPageIndex = 0
                Me.DGDatos.DataBind()
            End Try

            If Me.DGDatos.Items.Count > 0 Then
                Me.EscribeValores()
            Else
                Me.DGDatos.DataSource = Nothing
                Me.DGDatos.DataBind()
            End If
        End If

        RecepcionTransporte = Nothing

        If Not (ds Is Nothing) Then
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns the combo text into the state filter code. "En espera de andén/cajón" and "Lista para
    ''' salir" both give 6 and differ only in the query refreshGrid picks. "Todas" clears the
    ''' filter, and text not listed leaves the previous value.
    ''' </summary>
    Private Sub OpcionEstadoRecepcion()

        Select Case Me.ddlOpcion.SelectedValue
            Case "Todas"
                Me.txtIDEstadoRecepcion.Text = Nothing
            Case "En espera de andén/cajón"
                ' The enum value is stored as its number text, here "6".
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.EsperaAndenCajon
            Case "Lista para salir"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.EsperaAndenCajon
            Case "Con andén asignado"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.AsignacionAnden
            Case "Con andén confirmado"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.ConfirmacionAnden
            Case "En comienza descarga"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.ComienzaDescarga
            Case "En comienza carga"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.ComienzaCarga
            Case "Con andén pendiente de liberar"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.PendientePorLiberar
            Case "Con cajón asignado"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.AsignacionCajon
            Case "Con cajón confirmado"
                Me.txtIDEstadoRecepcion.Text = EstadoRecepcion.ConfirmacionCajon
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the process configuration of the warehouse and company has
    ''' AplicaModuloPatios set to "SI". On a read error or any other value, it hides the exit button
    ''' and shows a message.
    ''' </summary>
    Private Function ConfiguracionBodegaCompania() As Boolean
        Dim AplicaModulo As Boolean = False
        Dim ConfigBodComp As New LORSANIX.ConfiguracionBodegaCompania_Class

        ConfigBodComp.IDBodega = Me.txtIDBodega.Text
        ConfigBodComp.IDCompania = Me.txtIDCompania.Text
        ConfigBodComp.SeleccionaProceso()
        If ConfigBodComp.Err Then
            Me.cmdAceptar.Visible = False
            LORSANIX.Common_Class.DisplayError(Me, ConfigBodComp.ErrorStr, False)
        Else
            If ConfigBodComp.AplicaModuloPatios = "SI" Then
                AplicaModulo = True
            Else
                Me.cmdAceptar.Visible = False
                LORSANIX.Common_Class.DisplayError(Me, "Para esta bodega/compania no aplica modulo de anden/patio", False)
            End If
        End If

        ConfigBodComp = Nothing

        Return AplicaModulo
    End Function

    ''' <summary>
    ''' The shared refresh path for combo changes, the filter button and sorting. With no warehouse,
    ''' it just clears the grid. Otherwise the configuration check comes first, and nothing is
    ''' reloaded if it fails.
    ''' </summary>
    Private Sub AplicaFiltro(Optional ByVal _CampoOrdena As String = Nothing)
        If Me.txtIDBodega.Text <> Nothing Then
            ' Inicia Configuracion empresa
            If Me.ConfiguracionBodegaCompania = True Then
                ' Finaliza Configuracion empresa
                Me.OpcionEstadoRecepcion()
                Me.txtNombreBodega.Text = LORSANIX.Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))

                If Me.txtIDTipoRecepcion.Text <> Nothing Then
                    ' The reception type name is looked up only when a type filter is present.
                    Me.txtNombreTipoRecepcion.Text = LORSANIX.EntidadC_Class.readIndex(CInt(Me.txtIDTipoRecepcion.Text), LORSANIX.EntidadC_Class.Entidad.TipoRecepcion)
                End If

                ' An empty sort expression reloads with the last column sort (ascending by
                ' IDRecepcionTransporte until one is chosen).
                If _CampoOrdena = Nothing Then
                    Me.refreshGrid()
                Else
                    Me.refreshGrid(_CampoOrdena)
                End If
            End If
        Else
            Me.DGDatos.DataSource = Nothing
            Me.DGDatos.DataBind()
        End If
    End Sub

    ''' <summary>
    ''' Registers the exit of one reception under the current user's name. On failure it shows the
    ''' error and returns False. _TransaccionDB is ByRef, so whatever RegistroSalida places in it
    ''' comes back to SalidaRecepcion and is handed to the later calls.
    ''' </summary>
    Private Function SalidaRecepcionTransporte(ByVal _IDRecepcionTransporte As String, ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim RtnValue As Boolean
        Dim RegSalida As New LORSANIX.RegistraSalida_Class
        Dim Usuario As String = User.Identity.Name

        RegSalida.RegistroSalida(_IDRecepcionTransporte, Usuario, _InicioTransaccion, _FinTransaccion, _TransaccionDB)

        If RegSalida.Err Then
            LORSANIX.Common_Class.DisplayError(Me, RegSalida.ErrorStr, False)
            RtnValue = False
        Else
            RtnValue = True
        End If

        Return RtnValue
    End Function

    ''' <summary>
    ''' Registers every checked row within one transaction, controlled by the start/end flags.
    ''' Example with rows A and B checked: A gets ("SI","NO"), B gets ("NO","NO"), then a closing
    ''' call for B gets ("NO","SI"). If nothing is checked, or a row fails, Realizado is False and
    ''' the closing call is skipped.
    ''' </summary>
    Private Sub SalidaRecepcion()
        Dim c As Long
        Dim IDRecepcion As String
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        Dim Realizado As Boolean = False

        For c = 0 To DGDatos.Items.Count - 1
            ' The selection checkbox is expected at Controls(1) of the last column's cell; a
            ' different template layout makes this CType fail.
            If CType(Me.DGDatos.Items.Item(c).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                IDRecepcion = Me.DGDatos.Items(c).Cells(0).Text
                Realizado = Me.SalidaRecepcionTransporte(IDRecepcion, InicioTransaccion, FinTransaccion, TransaccionDB)
                If Realizado Then
                    InicioTransaccion = "NO"
                    FinTransaccion = "NO"
                Else
                    Realizado = False
                    Exit For
                End If
            End If
        Next

        ' The closing call reuses the ID of the last row processed, with only the end flag set.
        If Realizado Then
            InicioTransaccion = "NO"
            FinTransaccion = "SI"
            Realizado = SalidaRecepcionTransporte(IDRecepcion, InicioTransaccion, FinTransaccion, TransaccionDB)
            If Realizado Then
                ' Reloads the grid with the current filter and sort, and resets the confirmation
                ' flag so a later postback does not repeat the exit.
                Me.AplicaFiltro()
                Me.txtConfirma.Text = "NO"
                LORSANIX.Common_Class.DisplayMsg(Me, "Salida recepcion de transporte", "Salida de la unidad de transporte terminada con exito", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the confirmation text from the reception type and the tractor plate, then opens the
    ''' confirm window. Descarga and DescargaCarga share the "not unloaded" wording; an unlisted
    ''' type leaves Mensaje as Nothing.
    ''' </summary>
    Private Sub ConfirmarSalida(ByVal _IDTipoRecepcion As Integer, ByVal _PlacaTractor As String)
        Dim Titulo As String = "Confirmar Salida"
        Dim CaptionOk As String = "Aceptar"
        Dim CaptionCancel As String = "Cancelar"
        Dim Mensaje As String

        Select Case _IDTipoRecepcion
            Case TipoRecepcion.Descarga
                Mensaje = "¿Desea registrar la salida de la unidad de transporte con placas " + _PlacaTractor + " aun cuando la unidad de transporte no este descargada?"
            Case TipoRecepcion.Carga
                Mensaje = "¿Desea registrar la salida de la unidad de transporte con placas " + _PlacaTractor + " aun cuando la unidad de transporte no este cargada?"
            Case TipoRecepcion.DescargaCarga
                Mensaje = "¿Desea registrar la salida de la unidad de transporte con placas " + _PlacaTractor + " aun cuando la unidad de transporte no este descargada?"
        End Select

        LORSANIX.Common_Class.confirmWindow(Me, Titulo, CaptionOk, CaptionCancel, Mensaje)
    End Sub

    ''' <summary>
    ''' Scans the checked rows for a unit whose load does not match its finished work: Descarga or
    ''' DescargaCarga still Cargado, or Carga still Descargado. The first such row stops the scan,
    ''' and only its plate is shown in the confirmation. Otherwise the exit runs at once. Cells 0,
    ''' 1, 5 and 17 depend on the grid's column order.
    ''' </summary>
    Private Sub VerificaSalidaRecepcion()
        Dim c As Long
        Dim IDRecepcion As String
        Dim IDTipoRecepcion As Integer
        Dim IDEstadoOperacion As Integer
        Dim PlacaTractor As String
        Dim Pregunta As Boolean = False

        For c = 0 To DGDatos.Items.Count - 1
            If CType(Me.DGDatos.Items.Item(c).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                IDRecepcion = Me.DGDatos.Items(c).Cells(0).Text
                ' The implicit conversion of cell text to Integer throws on non-numeric text.
                IDTipoRecepcion = Me.DGDatos.Items(c).Cells(1).Text
                IDEstadoOperacion = Me.DGDatos.Items(c).Cells(5).Text
                PlacaTractor = Me.DGDatos.Items(c).Cells(17).Text

                Select Case IDTipoRecepcion
                    Case TipoRecepcion.Descarga
                        If IDEstadoOperacion = EstadoOperacion.Cargado Then
                            Pregunta = True
                        End If
                    Case TipoRecepcion.Carga
                        If IDEstadoOperacion = EstadoOperacion.Descargado Then
                            Pregunta = True
                        End If
                    Case TipoRecepcion.DescargaCarga
                        If IDEstadoOperacion = EstadoOperacion.Cargado Then
                            Pregunta = True
                        End If
                End Select

                If Pregunta Then
                    Exit For
                End If
            End If
        Next

        ' When confirmation is asked, no exit is registered in this request; Page_Load runs
        ' SalidaRecepcion on a later postback whose txtConfirma is "SI".
        If Pregunta Then
            Me.ConfirmarSalida(IDTipoRecepcion, PlacaTractor)
        Else
            Me.SalidaRecepcion()
        End If

    End Sub

    ''' <summary>
    ''' Requires at least one checked row, and every checked row must be in state EsperaAndenCajon.
    ''' The first row in any other state stops the scan, and its plate and state name go into the
    ''' message. Only then does VerificaSalidaRecepcion run.
    ''' </summary>
    Private Sub ValidaSalidaRecepcion()
        Dim c As Long
        Dim IDEstadoRecepcion As Integer
        Dim NombreEstadoRecepcion As String
        Dim PlacaTractor As String
        Dim SeleccionoMniObra As Boolean = False
        Dim PuedeRegistrarSalida As Boolean = True

        For c = 0 To DGDatos.Items.Count - 1
            If CType(Me.DGDatos.Items.Item(c).Cells(Me.DGDatos.Columns.Count - 1).Controls(1), System.Web.UI.WebControls.CheckBox).Checked Then
                SeleccionoMniObra = True
                IDEstadoRecepcion = Me.DGDatos.Items(c).Cells(3).Text
                NombreEstadoRecepcion = Me.DGDatos.Items(c).Cells(4).Text
                PlacaTractor = Me.DGDatos.Items(c).Cells(17).Text

                If IDEstadoRecepcion <> EstadoRecepcion.EsperaAndenCajon Then
                    PuedeRegistrarSalida = False
                    Exit For
                End If
            End If
        Next

        If SeleccionoMniObra Then
            If PuedeRegistrarSalida Then
                Me.VerificaSalidaRecepcion()
            Else
                LORSANIX.Common_Class.DisplayMsg(Me, "Salida recepcion de transporte", "El estado de la unidad de transporte con placas " + PlacaTractor + " es " + NombreEstadoRecepcion + " por lo cual no se puede registrar su salida", False)
            End If
        Else
            LORSANIX.Common_Class.DisplayMsg(Me, "Salida recepcion de transporte", "Seleccionar al menos una unidad de transporte", False)
        End If
    End Sub

    ''' <summary>
    ''' Selects the combo entry for a restored state code, the reverse of OpcionEstadoRecepcion.
    ''' Code 6 always gives "Lista para salir", since both 6 options share it. Inicializa calls this
    ''' only when the text is not empty, because CInt of empty text throws.
    ''' </summary>
    Private Sub BuscaEnComboOpcion()
        Dim ValEstadoRecepcion As Integer

        ValEstadoRecepcion = CInt(Me.txtIDEstadoRecepcion.Text)
        Select Case ValEstadoRecepcion
            Case EstadoRecepcion.EsperaAndenCajon
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Lista para salir")
            Case EstadoRecepcion.AsignacionAnden
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Con andén asignado")
            Case EstadoRecepcion.ConfirmacionAnden
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Con andén confirmado")
            Case EstadoRecepcion.ComienzaDescarga
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "En comienza descarga")
            Case EstadoRecepcion.ComienzaCarga
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "En comienza carga")
            Case EstadoRecepcion.PendientePorLiberar
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Con andén pendiente de liberar")
            Case EstadoRecepcion.AsignacionCajon
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Con cajón asignado")
            Case EstadoRecepcion.ConfirmacionCajon
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Con cajón confirmado")
        End Select
    End Sub

    ''' <summary>
    ''' Reads the values saved by EscribeValores using the same keys, so lblUsuario must already
    ''' hold the user name; Page_Load sets it before Inicializa.
    ''' </summary>
    Private Sub ObtieneValores()
        Dim VarPC As New LORSANIX.VariablesPC_Class

        Me.txtIDBodega.Text = VarPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDBodega")
        Me.txtIDTipoRecepcion.Text = VarPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDTipoRecepcion")
        Me.txtIDEstadoRecepcion.Text = VarPC.ObtieneValor(Me.lblUsuario.Text, Me.Page.Request.Url.AbsolutePath.ToString + ".IDEstadoRecepcion")

        VarPC = Nothing
    End Sub

    ''' <summary>
    ''' First-load setup: company from Session("Cia"), restored filters, the combo position, then
    ''' the grid, but only if the configuration check passes. With no stored warehouse, the grid is
    ''' left unbound. The restored state code is used as stored, without going through
    ''' OpcionEstadoRecepcion.
    ''' </summary>
    Private Sub Inicializa()
        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = LORSANIX.Compania_Class.readIndex(CLng(Me.txtIDCompania.Text))

        Me.ObtieneValores()

        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = LORSANIX.Bodega_Class.readIndex(CLng(Me.txtIDBodega.Text))
            ' Inicia Estado recepcion
            If Me.txtIDEstadoRecepcion.Text = Nothing Then
                LORSANIX.Common_Class.BuscaEnCombo(Me.ddlOpcion, "Lista para salir")
            Else
                Me.BuscaEnComboOpcion()
            End If
            ' Finaliza Estado recepcion
            If Me.ConfiguracionBodegaCompania = True Then
                Me.refreshGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' These texts must match the strings compared in OpcionEstadoRecepcion, refreshGrid and
    ''' BuscaEnComboOpcion exactly. Index 1 is "Lista para salir".
    ''' </summary>
    Private Sub InicializaOpcion()
        Me.ddlOpcion.Items.Add("Todas")
        Me.ddlOpcion.Items.Add("Lista para salir")
        Me.ddlOpcion.Items.Add("En espera de andén/cajón")
        Me.ddlOpcion.Items.Add("Con andén asignado")
        Me.ddlOpcion.Items.Add("Con andén confirmado")
        Me.ddlOpcion.Items.Add("En comienza descarga")
        Me.ddlOpcion.Items.Add("En comienza carga")
        Me.ddlOpcion.Items.Add("Con andén pendiente de liberar")
        Me.ddlOpcion.Items.Add("Con cajón asignado")
        Me.ddlOpcion.Items.Add("Con cajón confirmado")
        Me.ddlOpcion.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Runs on every request. On postback it removes the cookie first. Without the base permission
    ''' the user is redirected; the second check, with the extra argument 2, sets whether the exit
    ''' button is visible.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim Permiso As New LORSANIX.Seguridad_Class

        If Me.Page.IsPostBack Then
            Permiso.EliminaCookie(Me.Page)
        End If

        If Not Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 13) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        Else
            Me.cmdAceptar.Visible = Permiso.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 2, 13, 2)
        End If

        Permiso = Nothing
    End Sub

    ''' <summary>
    ''' Permissions run first so that cmdAceptar.Visible is set before the confirmed-exit check
    ''' below. lblUsuario is set before Inicializa because the stored filter keys include it.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Inicializar permisos de usuario
        Me.ValidaPermisos()

        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = User.Identity.Name
            Me.txtConfirma.Text = "NO"
            Me.InicializaOpcion()
            Me.Inicializa()
        Else
            ' The confirmed exit runs only while the user may still see the exit button, and the
            ' flag is cleared before it runs.
            If Me.txtConfirma.Text = "SI" AndAlso Me.cmdAceptar.Visible Then
                Me.txtConfirma.Text = "NO"
                Me.SalidaRecepcion()
            End If
        End If
    End Sub

    ''' <summary>
    ''' AplicaFiltro recomputes the state code after its configuration check; with no sort argument,
    ''' the last sort is kept.
    ''' </summary>
    Private Sub ddlOpcion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlOpcion.SelectedIndexChanged
        Me.OpcionEstadoRecepcion()
        Me.AplicaFiltro()
    End Sub

    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' The footer shows Items.Count, which counts the rows bound on the current page.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Header
                System.Web.UI.WebControls.Unit.Pixel(1)
                System.Web.UI.WebControls.Unit.Pixel(1)
                System.Web.UI.WebControls.Unit.Pixel(1)
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & Me.DGDatos.Items.Count.ToString
        End Select
    End Sub

    ''' <summary>
    ''' Sends the header's sort expression through AplicaFiltro to the toggling refreshGrid
    ''' overload.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.AplicaFiltro(e.SortExpression)
    End Sub

    ''' <summary>
    ''' Starts the exit chain: validate states, then ask for confirmation if needed, then register.
    ''' </summary>
    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        Me.ValidaSalidaRecepcion()
    End Sub

End Class
