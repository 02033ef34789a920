''' <summary>
''' Drives a handheld screen flow that collects one or more containers or pallets bound for the same
''' destination. It then turns them into an exit document and, depending on the exit type's
''' configuration, an automatically built and released shipment. Progress is kept in per-user
''' variables through VariablesRF_Class: URL records which page owns the user's unfinished process,
''' FormaActual the form to show, and IDBodega, IDDestino and IDContenedor hold the warehouse, the
''' destination and the comma-terminated container list. Handlers check through _ValidaForma that
''' the stored form matches the one posting, which enforces container selection, then exit type
''' selection, then creation. The document header and its lines are written in one database
''' transaction and committed before the shipment steps open and commit a second one, so a failed
''' shipment leaves the committed document in place.
''' </summary>
Public Class ra_SalidaPalletXDestino
    Inherits System.Web.UI.MobileControls.MobilePage

    ''' <summary>
    ''' Rebuilt on every load in Page_Load and attached to the exit type list by addCommand; its
    ''' command name Seleccionar is what olTipoSalida_command tests before acting.
    ''' </summary>
    Public cmdSelTipoSalida As System.Web.UI.MobileControls.ObjectListCommand

    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum

    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum

    Private Enum UsoAnden
        ''' <summary>
        ''' The only member read in this page: ObtieneAnden sends it as the dock use when asking for
        ''' a free dock for the automatic release.
        ''' </summary>
        SalidaVirtualProcesoAutomatico = 4
    End Enum

    Private Enum EstadoEmbarque
        Creado = 1              'sin detalles
        Programado = 2          'Con Detalle
        Liberado = 3            'Asignado/Pasa a Bodega
        Surtiendo = 4           'Surtiendo
        Empacando = 5           'Todos los pedidos estan surtidos y se activo empaque
        SurtidoCargandoListoCierre = 6 'Todos los pedidos estan surtidos y empacados. El usuario creó "Proceso carga de embarque"
        Cerrado = 7             'Se activo Cierre de embarque
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
    End Enum

    Private Enum TipoBackOrder
        PedidosCompletos = 1
    End Enum

    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum

    ''' <summary>
    ''' Permission checks, resuming an open process and choosing the form happen on the first
    ''' request only; postbacks rely on the event handlers, which rebuild their state from the
    ''' stored per-user variables. The styling call at the end runs on every request for whichever
    ''' form is active at that point.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _Sesion As New VariablesRF_Class
        ' Recreated on every request, postbacks included, because addCommand adds it to the list's
        ' commands whenever item commands are shown.
        cmdSelTipoSalida = New System.Web.UI.MobileControls.ObjectListCommand("Seleccionar", "Seleccionar")

        If Page.IsPostBack = False Then
            If Me.ValidaPermisos(True) Then
                _Sesion.SeleccionaProceso(User.Identity.Name, "URL")
                If _Sesion.Err = False Then
                    ' A stored URL for another page means the user has an unfinished process
                    ' there, so they are sent back to it; an empty value or this page's own path
                    ' falls through and this page takes over.
                    If _Sesion.Valor <> Nothing Then
                        If _Sesion.Valor <> "/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx" Then
                            RedirectToMobilePage(_Sesion.Valor)
                        End If
                    End If
                End If
                ' Claims the process for this page, which is what _ValidaForma and _errorResume
                ' compare against on later posts.
                _Sesion.Escribe(User.Identity.Name, "URL", "/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx")

                _Sesion.SeleccionaProceso(User.Identity.Name, "FormaActual")
                ' An error from SeleccionaProceso is treated as no stored form, that is, a fresh
                ' start; otherwise the stored form name is restored through _ActivaForma.
                If _Sesion.Err = False Then
                    _ActivaForma(_Sesion.Valor)
                Else
                    ' A fresh start needs exactly one warehouse for the user; _usuarioBodega
                    ' stores it as IDBodega, which the container lookup and the exit type handler
                    ' read later.
                    If Me._usuarioBodega() Then
                        _Sesion.Escribe(User.Identity.Name, "FormaActual", "frmSelContenedor")
                        Me.ActiveForm = Me.frmSelContenedor
                    Else
                        ' Storing Menu means that accepting the error and being restored through
                        ' _errorResume and _ActivaForma clears the user's variables and returns to
                        ' the menu.
                        _Sesion.Escribe(User.Identity.Name, "FormaActual", "Menu")
                        Me.ActiveForm = Me.frmError
                    End If
                End If
            Else
                ' ValidaPermisos has already written the refusal on the no-access form's label.
                Me.ActiveForm = Me.frmNoAcceso
            End If

        End If

        _Sesion = Nothing

        'Dentro del proc de Carga se necesita personalizar las formas 
        '(para que estas se ajusten a las pantallas del DT)
        AsignaEstiloRF(Me.ActiveForm)
    End Sub

    ''' <summary>
    ''' Adds the scanned container to the stored list after three checks: it must have pallets with
    ''' no pending movement, its destination must match the one fixed by the first accepted
    ''' container, and it must not already be listed. Every outcome clears the text box; acceptance
    ''' keeps the user on the container form to scan the next one.
    ''' </summary>
    Public Sub cmdAceptaContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _TextBox As System.Web.UI.MobileControls.TextBox = DirectCast(PanelSelContenedor.Content.FindControl("txtIDContenedor"), System.Web.UI.MobileControls.TextBox)
        Dim _Sesion As New VariablesRF_Class
        Dim _Conjunto As New Conjunto_Class
        Dim _DataSet As DataSet
        Dim _Dr As DataRow
        Dim _Formulario As String, _Formulario2 As String
        Dim _bandera As Boolean = True
        Dim _arrayContenedores As System.Array
        Dim i As Int64 = 0

        If _ValidaForma("frmSelContenedor") Then
            _Conjunto.IDCompania = CInt(Session("Cia"))
            _Conjunto.IDBodega = CInt(_Sesion.ObtieneValor(User.Identity.Name, "IDBodega"))
            ' Apostrophes are removed from the scanned text before it becomes the container key
            ' used in the lookup and appended to the stored list.
            _Conjunto.IDContenedor = _TextBox.Text.Replace("'", "")
            _DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedor)

            If _Conjunto.Err = False Then
                ' Only the first row is read below, for its IDDestino; an empty result is reported
                ' as an unavailable container.
                If _DataSet.Tables(0).Rows.Count > 0 Then
                    _Formulario2 = _Sesion.ObtieneValor(User.Identity.Name, "IDDestino")
                    ' The first accepted container fixes the destination: with no stored IDDestino
                    ' its destination is written now, otherwise the new container's destination
                    ' must equal the stored, trimmed value.
                    If _Formulario2 <> Nothing Then
                        If _Formulario2.Trim <> _DataSet.Tables(0).Rows(0).Item("IDDestino") Then
                            _bandera = False
                        End If
                    Else
                        _Sesion.Escribe(User.Identity.Name, "IDDestino", CStr(_DataSet.Tables(0).Rows(0).Item("IDDestino")))
                    End If
                    If _bandera = True Then
                        _Formulario = _Sesion.ObtieneValor(User.Identity.Name, "IDContenedor")
                        If _Formulario <> Nothing Then
                            ' The list is stored with a trailing comma, so Split yields an empty
                            ' last element that the loop bound skips; for example C1,C2, splits
                            ' into C1, C2 and an empty string, Length 3, and indexes 0 and 1 are
                            ' compared.
                            _arrayContenedores = _Formulario.Split(",")
                            If _arrayContenedores.Length > 0 Then
                                For i = 0 To _arrayContenedores.Length - 2
                                    If _arrayContenedores(i).ToString.Trim = _TextBox.Text.Trim Then
                                        _bandera = False
                                    End If
                                Next
                            End If
                        End If
                        If _bandera = True Then
                            ' Appends the key followed by a comma; with no list yet, _Formulario
                            ' is Nothing and string concatenation treats it as empty, so a first
                            ' container C1 is stored as C1, and the trailing comma rule holds from
                            ' the start.
                            _Sesion.Escribe(User.Identity.Name, "IDContenedor", _Formulario + _Conjunto.IDContenedor + ",")
                            Me.ActiveForm = frmSelContenedor
                        Else
                            _Label.Text = "El contenedor ya se encuentra seleccionado"
                            Me.ActiveForm = frmError
                        End If
                    Else
                        _Label.Text = "El destino no corresponde al los demas contenedores"
                        Me.ActiveForm = frmError
                    End If
                Else
                    _Label.Text = "El contenedor no esta disponible"
                    Me.ActiveForm = frmError
                End If
            Else
                _Label.Text = _Conjunto.ErrorStr
                Me.ActiveForm = frmError
            End If
        Else
            ' _ValidaForma has already left the out-of-sequence message on the error label.
            Me.ActiveForm = frmError
        End If

        _Conjunto = Nothing
        ' Cleared on every path so the next scan starts empty.
        _TextBox.Text = Nothing
        _Sesion = Nothing

    End Sub

    ''' <summary>
    ''' Abandons the whole process: _goBack deletes the user's stored variables, the container list
    ''' included, and returns to the menu.
    ''' </summary>
    Public Sub cmdCancelaContenedor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        _goBack()
    End Sub

    ''' <summary>
    ''' Closes the container list and moves on to exit type selection; it needs a non-empty stored
    ''' IDContenedor and a successful load of the exit types into olTipoSalida.
    ''' </summary>
    Public Sub cmdCerrarDocumento_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _ObjectList As System.Web.UI.MobileControls.ObjectList = DirectCast(PanelSelTipoSalida.Content.FindControl("olTipoSalida"), System.Web.UI.MobileControls.ObjectList)
        Dim _TipoSalida As New TipoSalida_Class
        Dim _Sesion As New VariablesRF_Class
        Dim _DataSet As DataSet

        If _Sesion.ObtieneValor(User.Identity.Name, "IDContenedor") <> Nothing Then
            _DataSet = _TipoSalida.Selecciona(False)
            If _TipoSalida.Err = False Then
                _ObjectList.DataSource = _DataSet
                _ObjectList.DataBind()

                ' FormaActual changes before the list is shown, and olTipoSalida_command later
                ' requires exactly this value.
                _Sesion.Escribe(User.Identity.Name, "FormaActual", "frmSelTipoSalida")
                Me.ActiveForm = Me.frmSelTipoSalida
            Else
                _Label.Text = _TipoSalida.ErrorStr
                Me.ActiveForm = frmError
            End If
        Else
            _Label.Text = "No se selecciono ningun Contenedor"
            Me.ActiveForm = frmError
        End If

        _Sesion = Nothing
        _TipoSalida = Nothing

    End Sub

    ''' <summary>
    ''' Backs out of exit type selection by deleting the destination and the container list, so
    ''' collecting starts again from nothing while the warehouse and the rest of the stored
    ''' variables stay.
    ''' </summary>
    Public Sub cmdCancelarTipoSalida_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _Sesion As New VariablesRF_Class

        _Sesion.IDUsuario = User.Identity.Name
        _Sesion.NombreVariable = "IDDestino"
        _Sesion.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
        _Sesion.NombreVariable = "IDContenedor"
        _Sesion.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

        _Sesion.Escribe(User.Identity.Name, "FormaActual", "frmSelContenedor")
        Me.ActiveForm = Me.frmSelContenedor
    End Sub

    ''' <summary>
    ''' Handler for the list's show-commands event: adds the Seleccionar command built in Page_Load
    ''' so the selected item offers it.
    ''' </summary>
    Public Sub addCommand(ByVal sender As Object, ByVal e As System.Web.UI.MobileControls.ObjectListShowCommandsEventArgs)
        Dim _ObjectList As System.Web.UI.MobileControls.ObjectList = DirectCast(PanelSelTipoSalida.Content.FindControl("olTipoSalida"), System.Web.UI.MobileControls.ObjectList)
        _ObjectList.Commands.Add(cmdSelTipoSalida)

    End Sub

    ''' <summary>
    ''' Runs the whole creation for the chosen exit type: loads its configuration, requires it to
    ''' allow automatic documents with exit distribution, checks each collected container or pallet
    ''' against existing exit details, then calls CreaDocumentoSalida. Each step stops the chain on
    ''' failure and leaves its message on the error label.
    ''' </summary>
    Public Sub olTipoSalida_command(ByVal sender As System.Object, ByVal e As System.Web.UI.MobileControls.ObjectListCommandEventArgs)
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Sesion As New VariablesRF_Class
        Dim _arrayContenedores As System.Array
        Dim i As Int64 = 0
        Dim _bandera As Boolean = False
        Dim _IDBodega As Long, _IDTipoSalida As Long, _IDDestino As String
        Dim _IDEstadoCalidad As String, _IDTipoEmbarque As Integer
        Dim _CreaDocumentoAutomatico As String, _AsignaExistencias As String, _ArmadoEmbarque As String
        Dim _LiberacionEmbarque As String, _DistribucionSalida As String

        If e.CommandName = "Seleccionar" AndAlso _ValidaForma("frmSelTipoSalida") Then
            _IDBodega = _Sesion.ObtieneValor(User.Identity.Name, "IDBodega")
            ' The exit type ID is the first field of the selected item, trimmed and converted to
            ' Long on assignment.
            _IDTipoSalida = Trim(e.ListItem.Item(0))
            ' The configuration flags come back through ByRef arguments as text; later steps
            ' compare them with SI.
            _bandera = ConfiguracionSurtido(_IDBodega, _IDTipoSalida, _IDEstadoCalidad, _IDTipoEmbarque, _CreaDocumentoAutomatico, _AsignaExistencias, _ArmadoEmbarque, _LiberacionEmbarque, _DistribucionSalida)
            If _bandera = True Then
                _bandera = ValidaConfiguracionSurtido(_CreaDocumentoAutomatico, _DistribucionSalida)
                If _bandera = True Then
                    ' Reset so that a list with no containers leaves the flag False and skips
                    ' document creation.
                    _bandera = False
                    _arrayContenedores = _Sesion.ObtieneValor(User.Identity.Name, "IDContenedor").Split(",")
                    If _arrayContenedores.Length > 0 Then
                        ' Stops at the first container whose validation fails; the Length - 2
                        ' bound skips the empty element left by the trailing comma.
                        For i = 0 To _arrayContenedores.Length - 2
                            _bandera = ValidaConjunto(_arrayContenedores(i).ToString)
                            If _bandera = False Then
                                Exit For
                            End If
                        Next
                        If _bandera = True Then
                            _IDDestino = _Sesion.ObtieneValor(User.Identity.Name, "IDDestino")
                            CreaDocumentoSalida(_IDBodega, _IDTipoSalida, _IDDestino, _arrayContenedores, _IDEstadoCalidad, _IDTipoEmbarque, _AsignaExistencias, _ArmadoEmbarque, _LiberacionEmbarque)
                        End If
                    Else
                        _Label.Text = "Debe seleccionar al menos un Contenedor"
                    End If
                End If
            End If
        End If

        ' Set after every path, success included, so the outcome message written by
        ' CreaDocumentoSalida is shown on the error form; its accept button then restores the
        ' stored form through _errorResume.
        Me.ActiveForm = Me.frmError
        _Sesion = Nothing

    End Sub

    ''' <summary>
    ''' Creates the exit document and its lines in one transaction, commits it, then hands off to
    ''' PorCrearEmbarque for the optional shipment steps. The stored destination and list are
    ''' cleared and FormaActual reset to the container form only after the shipment step succeeds;
    ''' if it fails, the message names the document instead of the shipment and the stored variables
    ''' are kept.
    ''' </summary>
    Private Sub CreaDocumentoSalida(ByRef _IDBodega As Long, ByRef _IDTipoSalida As Long, ByRef _IDDestino As String, ByRef _arrayContenedores As Array, _
                              ByVal _IDEstadoCalidad As String, ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, _
                              ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String)

        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)

        Dim _IDCompania As Long = CLng(Session("Cia"))
        Dim _Origen As Integer = 1
        Dim _IDDocumentoSalida As String
        Dim _IDDetalleSalida As Long = 1
        Dim _IDContenedor As String
        Dim _IDEmbarque As String
        ' Each Salida_Class call takes an SI/NO pair for opening and for finishing the
        ' transaction; SI, NO makes the header call open one, returned through _Transaccion and
        ' left open.
        Dim _InicioTransaccion As String = "SI", _FinTransaccion As String = "NO", _Transaccion As Object
        Dim _bandera As Boolean = False
        Dim _Sesion As New VariablesRF_Class


        ' Fills _IDDocumentoSalida through its ByRef argument; that ID keys every detail line
        ' written next.
        _Salida.CreaDocumentoSalida(_IDBodega, _IDCompania, _IDTipoSalida, _IDDestino, _Origen, _IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _Transaccion, Nothing, Nothing, Nothing, Nothing)
        If _Salida.Err = False Then
            ' From here on each call joins the open transaction instead of starting or ending one.
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            For i As Long = 0 To _arrayContenedores.Length - 2
                _IDContenedor = _arrayContenedores(i).ToString
                _bandera = RecorreProducto(_IDDocumentoSalida, _IDTipoSalida, _IDEstadoCalidad, _IDContenedor, _InicioTransaccion, _FinTransaccion, _Transaccion, _IDDetalleSalida)
                If _bandera = True Then
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "NO"
                Else
                    _bandera = False
                    Exit For
                End If
            Next
            If _bandera = True Then
                ' The document is committed before any shipment work, so a later shipment failure
                ' cannot roll it back.
                _bandera = Me.Procesa(_Transaccion)
                If _bandera = True Then
                    _bandera = Me.PorCrearEmbarque(_IDBodega, _IDDestino, _IDDocumentoSalida, _IDTipoEmbarque, _AsignaExistencias, _ArmadoEmbaque, _LiberacionEmbarque, _IDEmbarque)
                    If _bandera = True Then
                        _Label.Text = "Exito en la liberacion del embarque: " + _IDEmbarque
                    Else
                        _Label.Text = "Exito en la generación del documento de salida: " + _IDDocumentoSalida
                    End If

                    _Sesion.IDUsuario = User.Identity.Name
                    _Sesion.NombreVariable = "IDDestino"
                    _Sesion.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)
                    _Sesion.NombreVariable = "IDContenedor"
                    _Sesion.Elimina(VariablesRF_Class.TipoEliminacion.PorVariable)

                    _Sesion.Escribe(User.Identity.Name, "FormaActual", "frmSelContenedor")
                    Me.ActiveForm = Me.frmSelContenedor
                End If
            Else
                ' A failed container rolls back the header and every line already written for
                ' earlier containers.
                Me.Rollback(_Transaccion)
            End If
        Else
            _Label.Text = _Salida.ErrorStr
        End If

        _Sesion = Nothing
        _Salida = Nothing

    End Sub

    ''' <summary>
    ''' Writes one exit detail line per product row of the container with quantity above zero,
    ''' advancing the caller's line counter after each success. It returns True only if at least one
    ''' line was written and none failed, so a container with no rows, or only rows of zero or
    ''' negative quantity, returns False and makes the caller roll back.
    ''' </summary>
    Private Function RecorreProducto(ByVal _IDDocumentoSalida As String, ByRef _IDTipoSalida As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDContenedor As String, ByVal _InicioTransaccion As String, _
                                     ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDDetalleSalida As Long) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Conjunto As New Conjunto_Class
        Dim _DataSet As DataSet, _DataTable As DataTable
        Dim _Dr As DataRow
        Dim i As Integer = 0
        Dim _IDProducto As String, _LoteInterno As String, _Cantidad As Double
        Dim _Bandera As Boolean = False

        _Conjunto.IDContenedor = _IDContenedor
        _DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)

        If _Conjunto.Err = False Then
            _DataTable = _DataSet.Tables(0)
            If _DataTable.Rows.Count > 0 Then
                ' Rows are read through the index i rather than _Dr; i advances on both branches
                ' so it stays on the current row.
                For Each _Dr In _DataTable.Rows
                    _IDProducto = _DataTable.Rows(i).Item("IDProducto")
                    _LoteInterno = _DataTable.Rows(i).Item("LoteInterno")
                    _Cantidad = _DataTable.Rows(i).Item("Cantidad")
                    ' Rows with zero or negative quantity are skipped without using up a line
                    ' number.
                    If _Cantidad > 0 Then
                        _Bandera = DetalleSalida(_IDDocumentoSalida, _IDTipoSalida, _IDEstadoCalidad, _IDProducto, _LoteInterno, _Cantidad, _IDDetalleSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                        If _Bandera = False Then
                            Exit For
                        End If
                        _IDDetalleSalida = _IDDetalleSalida + 1
                        i = i + 1
                    Else
                        i = i + 1
                    End If
                Next
            Else
                ' No product rows for the container: the message is set and False is returned.
                _Label.Text = "Falta información en la entidad Conjunto para el IDContenedor " + _Conjunto.IDContenedor
            End If
        Else
            _Label.Text = _Conjunto.ErrorStr
        End If

        _Conjunto = Nothing
        If _DataSet Is Nothing = False Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable Is Nothing = False Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If
        Return _Bandera
    End Function

    ''' <summary>
    ''' Writes one exit detail line with the given number, product, lot and quantity inside the
    ''' caller's transaction. The SI/NO flags arrive by value, so the caller's flags stay as they
    ''' were; only the transaction object is passed by reference.
    ''' </summary>
    Private Function DetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDTipoSalida As Integer, ByVal _IDEstadoCalidad As String, ByVal _IDProducto As String, _
                                    ByVal _LoteInterno As String, ByVal _Cantidad As Double, ByVal _IDDetalleSalida As Long, ByVal _InicioTransaccion As String, _
                                    ByVal _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleSalida)
        Dim _IDCompania As Long = CLng(Session("Cia"))
        Dim _Lote As String = "LoteInterno"
        Dim _Origen As Integer = 1

        _Salida.CreaDetalleSalida(_IDDocumentoSalida, _IDTipoSalida, _IDDetalleSalida, _IDCompania, _IDProducto, _IDEstadoCalidad, _Cantidad, _InicioTransaccion, _
                                     _FinTransaccion, _TransaccionDB, _LoteInterno, _Lote, _Origen, 0, 0, 0, Nothing)
        If _Salida.Err = True Then
            _Label.Text = _Salida.ErrorStr
            _Salida = Nothing
            Return False
        End If

        _Salida = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Assigns stock to the whole document only when DocumentoSalida_Class counts something still
    ''' pending assignment; a zero count is success with no assignment call. After a successful
    ''' assignment the flags become NO, NO so the following steps join the transaction it opened.
    ''' </summary>
    Private Function AsignaExistencias(ByRef _IDBodega As Long, ByVal _IDDocumentoSalida As String, ByRef _InicioTransaccion As String, _
                                        ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _DocumentoSalida As New DocumentoSalida_Class
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaExistencias)

        Dim _IDCompania As Long = CLng(Session("Cia"))

        Dim _Faltantes As Double
        Dim _Bandera As Boolean = False

        _DocumentoSalida.IDBodega = _IDBodega
        _DocumentoSalida.IDCompania = _IDCompania
        _DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        _Faltantes = _DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)
        If _DocumentoSalida.Err = True Then
            _Label.Text = _DocumentoSalida.ErrorStr
        Else
            If _Faltantes > 0 Then
                _Salida.AsignaExistenciasDocumentoCompleto(_IDDocumentoSalida, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                If _Salida.Err = True Then
                    _Label.Text = _Salida.ErrorStr
                Else
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "NO"
                    _Bandera = True
                End If
            Else
                _Bandera = True
            End If
        End If

        _DocumentoSalida = Nothing
        _Salida = Nothing

        Return _Bandera

    End Function

    ''' <summary>
    ''' Loads the picking configuration for warehouse, company and exit type and copies its flags
    ''' into the ByRef outputs. It returns True only when the lookup reports no error; on error the
    ''' outputs are left untouched and no message is written.
    ''' </summary>
    Private Function ConfiguracionSurtido(ByRef _IDBodega As Long, ByRef _IDTipoSalida As Long, ByRef _IDEstadoCalidad As String, ByRef _IDTipoEmbarque As Integer, ByRef _CreaDocumentoAutomatico As String, ByRef _AsignaExistencias As String, ByRef _ArmadoEmbaque As String, ByRef _LiberacionEmbarque As String, ByRef _DistribucionSalida As String) As Boolean
        Dim _ConfigSurtido As New ConfiguracionSurtido_Class
        Dim _IDCompania As Long = CLng(Session("Cia"))
        ' Declared as Object but only ever holds False or True, converted to Boolean on return.
        Dim i As Object = False

        _ConfigSurtido.IDBodega = _IDBodega
        _ConfigSurtido.IDCompania = _IDCompania
        _ConfigSurtido.IDTipoSalida = _IDTipoSalida
        _ConfigSurtido.SeleccionaProceso()
        If _ConfigSurtido.Err = False Then
            _IDEstadoCalidad = _ConfigSurtido.IDEstadoCalidad
            _CreaDocumentoAutomatico = _ConfigSurtido.CreaDocumentoAutomatico
            _IDTipoEmbarque = _ConfigSurtido.IDTipoEmbarque
            _AsignaExistencias = _ConfigSurtido.AsignaExistencias
            _ArmadoEmbaque = _ConfigSurtido.ArmadoEmbarque
            _LiberacionEmbarque = _ConfigSurtido.LiberacionEmbarque
            _DistribucionSalida = _ConfigSurtido.DistribucionSalida
            i = True
        End If
        _ConfigSurtido = Nothing

        Return i
    End Function

    ''' <summary>
    ''' Accepts the exit type only when CreaDocumentoAutomatico and DistribucionSalida both equal
    ''' SI; any other value, Nothing included, fails with a message naming the flag that blocked it.
    ''' </summary>
    Private Function ValidaConfiguracionSurtido(ByVal _CreaDocumentoAutomatico As String, ByVal _DistribucionSalida As String) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim i As Object = False

        If _CreaDocumentoAutomatico = "SI" Then
            If _DistribucionSalida = "SI" Then
                i = True
            Else
                _Label.Text = "El tipo de salida no acepta crear un documento de salida sin distribucion de salida"
            End If
        Else
            _Label.Text = "El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor"
        End If

        Return i
    End Function

    ''' <summary>
    ''' Decides whether the scanned key is a single pallet or a container. If a pallet with that key
    ''' exists, only its lot is checked; otherwise, if a container with that key exists, each of its
    ''' pallets is checked through ValidaConjuntos. A key that is neither returns False without
    ''' writing a message of its own.
    ''' </summary>
    Private Function ValidaConjunto(ByVal _IDContenedor As String) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Conjunto As New Conjunto_Class
        Dim _Cuenta As Double
        Dim _Bandera As Boolean = False

        _Conjunto.IDConjunto = _IDContenedor
        _Cuenta = _Conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
        If _Conjunto.Err = False Then
            If _Cuenta > 0 Then
                ' Loads the pallet so its LoteInterno is available for the exit detail check.
                _Conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If _Conjunto.Err = False Then
                    _Bandera = Me.ValidaDetalleSalida(_Conjunto.IDConjunto, _IDContenedor, _Conjunto.LoteInterno)
                Else
                    _Label.Text = _Conjunto.ErrorStr
                End If
            Else
                If Me.ValidaContenedor(_IDContenedor) Then
                    _Bandera = Me.ValidaConjuntos(_IDContenedor)
                End If
            End If
        Else
            _Label.Text = _Conjunto.ErrorStr
        End If

        _Conjunto = Nothing
        Return _Bandera
    End Function

    ''' <summary>
    ''' Checks the container's pallets in turn, stopping at the first one whose lot already appears
    ''' on an exit detail; a container with no pallets fails with its own message.
    ''' </summary>
    Private Function ValidaConjuntos(ByVal _IDContenedor As String) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Conjunto As New Conjunto_Class
        Dim _DataSet As DataSet, _DataTable As DataTable
        Dim _Dr As DataRow
        Dim i As Integer = 0
        Dim _bandera As Boolean = False

        _Conjunto.IDContenedor = _IDContenedor
        _DataSet = _Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXContenedor)
        If _Conjunto.Err = False Then
            ' i is still 0 here, so this is the first table; the same variable then serves as the
            ' row index in the loop.
            _DataTable = _DataSet.Tables(i)
            If _DataTable.Rows.Count > 0 Then
                For Each _Dr In _DataTable.Rows
                    _Conjunto.IDConjunto = _DataTable.Rows(i).Item("IDConjunto")
                    _Conjunto.LoteInterno = _DataTable.Rows(i).Item("LoteInterno")
                    _bandera = Me.ValidaDetalleSalida(_Conjunto.IDConjunto, _IDContenedor, _Conjunto.LoteInterno)
                    If _bandera = False Then
                        Exit For
                    End If
                    i = i + 1
                Next
            Else
                _Label.Text = "No existen conjuntos con el contenedor asociado " & _IDContenedor
            End If
        Else
            _Label.Text = _Conjunto.ErrorStr
        End If

        _Conjunto = Nothing
        If _DataSet Is Nothing = False Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable Is Nothing = False Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If

        Return _bandera
    End Function

    ''' <summary>
    ''' True only when a count by key finds the container; lookup errors write the message, while a
    ''' missing container returns False without one.
    ''' </summary>
    Private Function ValidaContenedor(ByVal _IDContenedor As String)
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Contenedor As New Contenedor_Class
        Dim _Cuenta As Double
        Dim _Bandera As Boolean = False

        _Contenedor.IDContenedor = _IDContenedor
        _Cuenta = _Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)
        If _Contenedor.Err = False Then
            If _Cuenta > 0 Then
                _Bandera = True
            Else
                _Bandera = False
            End If
        Else
            _Label.Text = _Contenedor.ErrorStr
        End If

        _Contenedor = Nothing

        Return _Bandera
    End Function

    ''' <summary>
    ''' Passes only when no exit detail exists for the pallet's lot, so a pallet goes out once. When
    ''' details exist, the first row of SeleccionaBuscaGeneral supplies the document number quoted
    ''' in the message.
    ''' </summary>
    Private Function ValidaDetalleSalida(ByVal _IDConjunto As String, ByVal _IDContenedor As String, ByVal _Lote As String) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _DetalleSalida As New DetalleSalida_Class
        Dim _Cuenta As Double
        Dim _DataSet As DataSet, _DataTable As DataTable
        Dim _Dr As DataRow
        Dim i As Integer = 0
        Dim _Bandera As Boolean = False

        _DetalleSalida.Lote = _Lote
        _Cuenta = _DetalleSalida.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLote)
        If _DetalleSalida.Err = False Then
            If _Cuenta > 0 Then
                _Bandera = False
                _DataSet = _DetalleSalida.SeleccionaBuscaGeneral()
                If _DetalleSalida.Err = False Then
                    _DataTable = _DataSet.Tables(i)
                    If _DataTable.Rows.Count > 0 Then
                        For Each _Dr In _DataTable.Rows
                            _DetalleSalida.IDDocumentoSalida = _DataTable.Rows(i).Item("IDDocumentoSalida")
                            ' Only the first row is needed for the message, so the loop exits at
                            ' once.
                            Exit For
                        Next
                        ' Equal keys mean the scanned key was the pallet itself, so the message
                        ' leaves out the container.
                        If _IDConjunto = _IDContenedor Then
                            _Label.Text = "El pallet " + _IDConjunto + " ya esta asociado al documento de salida " + _DetalleSalida.IDDocumentoSalida
                        Else
                            _Label.Text = "El pallet " + _IDConjunto + " del contenedor " + _IDContenedor + " ya esta asociado al documento de salida " + _DetalleSalida.IDDocumentoSalida
                        End If
                    Else
                        _Label.Text = "No existen detalles de salida con el lote " + _Lote
                    End If
                Else
                    _Label.Text = _DetalleSalida.ErrorStr
                End If
            Else
                _Bandera = True
            End If
        Else
            _Label.Text = _DetalleSalida.ErrorStr
        End If

        _DetalleSalida = Nothing
        If _DataSet Is Nothing = False Then
            _DataSet.Dispose()
            _DataSet = Nothing
        End If
        If _DataTable Is Nothing = False Then
            _DataTable.Dispose()
            _DataTable = Nothing
        End If

        Return _Bandera
    End Function

    ''' <summary>
    ''' Runs the shipment steps enabled by the exit type's flags in a second transaction: optional
    ''' stock assignment, then optional shipment build, and within that the optional release. A step
    ''' that is not enabled counts as success. The commit happens only if some step opened the
    ''' transaction; when none did, True is returned with nothing to commit.
    ''' </summary>
    Private Function PorCrearEmbarque(ByRef _IDBodega As Long, ByRef _IDDestino As String, ByVal _IDDocumentoSalida As String, ByVal _IDTipoEmbarque As Integer, ByVal _AsignaExistencias As String, _
                                        ByVal _ArmadoEmbaque As String, ByVal _LiberacionEmbarque As String, ByRef _IDEmbarque As String) As Boolean
        ' The build creates a single shipment detail numbered 1, and assignment and release both
        ' refer to it.
        Dim _IDDetalleEmbarque As Integer = 1
        ' SI, NO lets whichever enabled step runs first open the transaction; each successful step
        ' then sets the flags for the next.
        Dim _InicioTransaccion1 As String = "SI", _FinTransaccion1 As String = "NO", _Transaccion1 As Object
        Dim _Bandera As Boolean = False

        If _AsignaExistencias = "SI" Then
            _Bandera = Me.AsignaExistencias(_IDBodega, _IDDocumentoSalida, _InicioTransaccion1, _FinTransaccion1, _Transaccion1)
        Else
            _Bandera = True
        End If

        If _Bandera = True Then
            If _ArmadoEmbaque = "SI" Then
                _Bandera = ArmadoEmbarque(_IDBodega, _IDDestino, _IDTipoEmbarque, _IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, _InicioTransaccion1, _FinTransaccion1, _Transaccion1, _IDEmbarque)
                If _Bandera = True Then
                    If _LiberacionEmbarque = "SI" Then
                        _Bandera = Me.LiberacionEmbarque(_IDBodega, _IDEmbarque, _IDDetalleEmbarque, _InicioTransaccion1, _FinTransaccion1, _Transaccion1)
                    End If
                End If
            End If
        End If

        If _Bandera = True Then
            If _Transaccion1 Is Nothing = False Then
                _Bandera = Me.Procesa(_Transaccion1)
            End If
        Else
            ' Also reached when no transaction was opened; Rollback swallows the exception that
            ' late-bound call raises.
            Me.Rollback(_Transaccion1)
        End If
        Return _Bandera
    End Function

    ''' <summary>
    ''' Releases the built shipment to a dock found by ObtieneAnden. A dock ID of zero skips the
    ''' release and still returns True, and a lookup error returns False. The commit itself is done
    ''' afterwards by PorCrearEmbarque.
    ''' </summary>
    Private Function LiberacionEmbarque(ByRef _IDBodega As Long, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByRef _InicioTransaccion As String, _
                                          ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
        Dim _IDAnden, _IDUbicacion As Long
        Dim _Bandera As Boolean = False


        _Bandera = ObtieneAnden(_IDBodega, _IDAnden)
        If _Bandera = True Then
            ' For a Long, comparing with Nothing is comparing with zero, so this tests whether a
            ' dock ID came back.
            If _IDAnden <> Nothing Then
                _Salida.LiberaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDBodega, _IDAnden, _InicioTransaccion, _FinTransaccion, _TransaccionDB, 0, 0)
                If _Salida.Err = True Then
                    _Label.Text = _Salida.ErrorStr
                    _Bandera = False
                Else
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "SI"
                    _Bandera = True
                End If
            End If
        End If

        _Salida = Nothing

        Return _Bandera
    End Function

    ''' <summary>
    ''' Asks for a free dock of the automatic virtual exit use in the warehouse; the numeric result
    ''' of the count call is used directly as the dock ID and returned through _IDAnden. True means
    ''' the lookup reported no error, not that a dock was found.
    ''' </summary>
    Private Function ObtieneAnden(ByRef _IDBodega As Long, ByRef _IDAnden As Long) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Anden As New Anden_Class
        Dim _IDCompania As Long = CLng(Session("Cia"))
        Dim _Bandera As Boolean = False

        _Anden.IDBodega = _IDBodega
        _Anden.IDCompania = CLng(Session("Cia"))
        _Anden.IDUsoAnden = UsoAnden.SalidaVirtualProcesoAutomatico
        _IDAnden = _Anden.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCargaVirtualSP)
        If _Anden.Err = True Then
            _Label.Text = _Anden.ErrorStr
        Else
            _Bandera = True
        End If

        _Anden = Nothing

        Return _Bandera
    End Function

    ''' <summary>
    ''' Builds the shipment in three steps that share the transaction and stop at the first failure:
    ''' the header, which returns _IDEmbarque, its single detail, then linking the exit document to
    ''' that detail.
    ''' </summary>
    Private Function ArmadoEmbarque(ByRef _IDBodega As Long, ByRef _IDDestino As String, ByVal _IDTipoEmbarque As Integer, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, _
                                    ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim _Bandera As Boolean = False

        _Bandera = Embarque(_IDBodega, _IDDestino, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque)
        If _Bandera = True Then
            _Bandera = DetalleEmbarque(_IDBodega, _IDDestino, _IDEmbarque, _IDDetalleEmbarque, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If _Bandera = True Then
                _Bandera = AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            End If
        End If

        Return _Bandera

    End Function

    ''' <summary>
    ''' Links the exit document to the shipment detail and passes on the stock assignment flag;
    ''' success sets the flags to NO, NO for the next step.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, ByRef _InicioTransaccion As String, _
                                    ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim _IDCompania As Long = CLng(Session("Cia"))
        Dim _Bandera As Boolean = False

        _Salida.AsignaEmbarque(_IDDocumentoSalida, _IDCompania, _IDEmbarque, _IDDetalleEmbarque, _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        If _Salida.Err = True Then
            _Label.Text = _Salida.ErrorStr
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            _Bandera = True
        End If

        _Salida = Nothing
        Return _Bandera

    End Function

    ''' <summary>
    ''' Creates the shipment's detail line with origin 2, a fixed observation and an order reference
    ''' built from the destination; success leaves the flags at NO, NO.
    ''' </summary>
    Private Function DetalleEmbarque(ByRef _IDBodega As Long, ByRef _IDDestino As String, ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer, ByVal _IDTipoEmbarque As Integer, ByRef _InicioTransaccion As String, _
                                    ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim _IDCompania As Long = CLng(Session("Cia"))
        ' The order reference is the destination ID, a space, then Destino_Class.readIndex of it;
        ' for destination D01 with readIndex giving the text 7, it is D01 7.
        Dim _Origen As Integer = 2, _IDPedido As String = _IDDestino + " " + Destino_Class.readIndex(_IDDestino), _Observacion As String = "Embarque automatico generado por salida de pallet a un destino"
        Dim _Bandera As Boolean = False

        _Salida.CreaDetalleEmbarque(_IDEmbarque, _IDTipoEmbarque, _IDDetalleEmbarque, _IDBodega, _IDCompania, _InicioTransaccion, _
                                    _FinTransaccion, _TransaccionDB, _Origen, 0, 0, 0, 0, 0, Nothing, Nothing, "NO", "NO", _IDPedido, _Observacion, Nothing)
        If _Salida.Err = True Then
            _Label.Text = _Salida.ErrorStr
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            _Bandera = True
        End If
        _Salida = Nothing
        Return _Bandera
    End Function

    ''' <summary>
    ''' Creates the shipment header with the same order reference and observation as its detail and
    ''' returns its ID through _IDEmbarque. When stock assignment did not run, the flags are still
    ''' SI, NO here, so this call opens the second transaction.
    ''' </summary>
    Private Function Embarque(ByRef _IDBodega As Long, ByRef _IDDestino As String, ByVal _IDTipoEmbarque As Integer, ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, ByRef _TransaccionDB As Object, ByRef _IDEmbarque As String) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim _Salida As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim _IDCompania As Long = CLng(Session("Cia"))
        Dim _IDPedido As String = _IDDestino + " " + Destino_Class.readIndex(_IDDestino), _Observacion As String = "Embarque automatico generado por salida de pallet a un destino"
        Dim _Bandera As Boolean = False

        _Salida.CreaEmbarque(_IDBodega, _IDCompania, _IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque, Nothing, Nothing, _IDPedido, _Observacion, Nothing)
        If _Salida.Err = True Then
            _Label.Text = _Salida.ErrorStr
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            _Bandera = True
        End If

        _Salida = Nothing

        Return _Bandera

    End Function

    ''' <summary>
    ''' Late-bound rollback; any exception, including one from a transaction that was never created,
    ''' is swallowed.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Commits through a late-bound call and takes the result from the transaction object's own Err
    ''' flag in Finally, not from whether commit threw; when Err is set it rolls back and shows
    ''' ErrorStr on the error form.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB As Object) As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        ' Object holding only False or True, converted to Boolean on return.
        Dim i As Object = False
        Try
            TransaccionDB.commit()
        Catch e As Exception
            _Label.Text = e.Message
            Me.ActiveForm = Me.frmError
        Finally
            If TransaccionDB.Err Then
                Me.Rollback(TransaccionDB)
                _Label.Text = TransaccionDB.ErrorStr
                Me.ActiveForm = Me.frmError
            Else
                i = True
            End If
        End Try
        Return i
    End Function

    ''' <summary>
    ''' Rejects posts that arrive out of order, such as after the browser's back button: the stored
    ''' URL must be this page and the stored FormaActual must equal the form the caller expects. The
    ''' result is returned through the function name, and on failure the message is left on the
    ''' error label.
    ''' </summary>
    Private Function _ValidaForma(ByVal _pantalla As String) As Boolean
        Dim _Sesion As New VariablesRF_Class
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)

        If _Sesion.ObtieneValor(User.Identity.Name, "URL") = "/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx" Then
            _Sesion.SeleccionaProceso(User.Identity.Name, "FormaActual")
            If _pantalla = _Sesion.Valor Then
                _ValidaForma = True
            Else
                _Label.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla " & _
                "correspondiente de la secuencia del proceso actual."
                _ValidaForma = False
            End If
        Else
            _Label.Text = "Pantalla fuera de secuencia, favor de no activar los controles del navegador. Será redireccionado a la pantalla " & _
                "correspondiente de la secuencia del proceso actual."
            _ValidaForma = False
        End If
        _Sesion = Nothing
    End Function

    ''' <summary>
    ''' Maps a stored form name to the form to show; Menu abandons the process through _goBack, and
    ''' any other name leaves the page's default active form.
    ''' </summary>
    Private Sub _ActivaForma(ByVal NombreForma As String)
        Select Case NombreForma
            Case "frmSelContenedor"
                Me.ActiveForm = Me.frmSelContenedor
            Case "frmSelTipoSalida"
                Me.ActiveForm = Me.frmSelTipoSalida
            Case "Menu"
                _goBack()
            Case "frmError"
                Me.ActiveForm = Me.frmError
            Case Else
                'Panel en default (frmSelTipoSalida/frmError/frmMenu)
        End Select
    End Sub

    Private Sub _goBack()

        'borra todas las variables de sesión del usuario
        Dim Sesion As New VariablesRF_Class
        Sesion.IDUsuario = User.Identity.Name
        ' Deleting by user removes the URL and FormaActual too, so the next entry to this page
        ' starts as a fresh process.
        Sesion.Elimina(VariablesRF_Class.TipoEliminacion.PorUsuario)
        'Redirige a la pantalla del Menú
        RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
    End Sub

    ''' <summary>
    ''' Checks the user's role against this module through Seguridad_Class.Valida and records the
    ''' outcome as PermisoModulo SI or NO. The longer text about an interrupted process is added
    ''' only when InicioProceso is False; Page_Load passes True.
    ''' </summary>
    Private Function ValidaPermisos(ByVal InicioProceso As Boolean) As Boolean
        'Revisa si el usuario accesó a este m¢dulo a travez del menú del Packit
        Dim s As New Seguridad_Class
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelNoAcceso.Content.FindControl("lblMsgAcceso"), System.Web.UI.MobileControls.Label)
        Dim Sesion As New VariablesRF_Class
        Dim Resultado As Boolean = False

        If s.Valida(User.Identity.Name, CInt(Session("Rol")), 1, 8, 26, 5) = False Then
            _Label.Text = "No se tiene permiso para accesar a este modulo. "
            If InicioProceso = False Then
                _Label.Text += " Verifique los permisos con el administrador del sistema para el rol "
                _Label.Text += Session("IDRol") + " y el usuario " + User.Identity.Name
                _Label.Text += " porque se quedo el proceso del modulo sin terminar"
            End If
            Sesion.Escribe(User.Identity.Name, "PermisoModulo", "NO")
        Else
            Sesion.Escribe(User.Identity.Name, "PermisoModulo", "SI")
            Resultado = True
        End If
        Sesion = Nothing

        Return Resultado
    End Function

    ''' <summary>
    ''' Requires exactly one warehouse for the user and stores it as IDBodega. It also keeps the
    ''' role consistent between the ASP.NET session and the stored IDRol: a missing session role is
    ''' restored from the stored one, otherwise the session role is saved. Any warehouse count other
    ''' than one, zero included, fails with the configuration message.
    ''' </summary>
    Private Function _usuarioBodega() As Boolean
        Dim _Label As System.Web.UI.MobileControls.Label = DirectCast(PanelError.Content.FindControl("lblErrorMsg"), System.Web.UI.MobileControls.Label)
        Dim Usuario As String = User.Identity.Name
        Dim IDBodega As Long = 0, _Bandera As Boolean = True
        Dim UsuarioBodegaC As New UsuarioBodegaCompania_Class
        Dim DS As System.Data.DataSet
        Dim Sesion As New VariablesRF_Class

        ' Cleared so an earlier message does not survive a successful check.
        _Label.Text = Nothing

        'Consulta las bodegas a las que tiene acceso el usuario
        UsuarioBodegaC.IDUsuario = Usuario
        DS = UsuarioBodegaC.Selecciona(UsuarioBodegaCompania_Class.TipoConsulta.Bodegas)
        If UsuarioBodegaC.Err = False Then
            'Se obtuvieron resultados
            If DS.Tables(0).Rows.Count = 1 Then
                'si solo tiene acceso a una bodega, toma el id de bodega
                IDBodega = DS.Tables(0).Rows(0).Item("IDBodega")
                Sesion.Escribe(User.Identity.Name, "IDBodega", IDBodega.ToString())
                If Me.Session("Rol") = Nothing Then
                    Sesion.SeleccionaProceso(User.Identity.Name, "IDRol")
                    If Sesion.Err Then
                        _Bandera = False
                    Else
                        Me.Session("Rol") = CLng(Sesion.Valor)
                    End If
                Else
                    Sesion.Escribe(User.Identity.Name, "IDRol", Me.Session("Rol").ToString())
                End If

                If _Bandera = False Then
                    _Label.Text = "Error en la sesión del usuario, cierre su sesión y reinice el proceso."
                End If
            Else
                'regresa a la pantalla del menu y lanza un mensaje de error
                _Bandera = False
                _Label.Text = "Error en la configuración del usuario, el usuario contiene más de una bodega."
            End If
        Else
            _Bandera = False
            _Label.Text = UsuarioBodegaC.ErrorStr
        End If

        UsuarioBodegaC = Nothing
        Sesion = Nothing
        If DS Is Nothing = False Then
            DS.Dispose()
            DS = Nothing
        End If
        Return _Bandera
    End Function

    ''' <summary>
    ''' Returns from the error form to the step recorded for the user, through _errorResume.
    ''' </summary>
    Public Sub cmdErrorAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'si el usuario al que se le detecto un error es de radio_distribución
        'lo regresa a la pantalla del menú de h.t.
        'manda un mensaje de error
        'si es un usuario de packit se queda en la pantalla del menú de packit
        _errorResume()
    End Sub

    Public Sub cmdAceptaNoAcceso_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'si el usuario al que se le detecto un error es de radio_distribución
        'lo regresa a la pantalla del menú de h.t.
        'manda un mensaje que no tiene permiso al menú
        'Si el usuario al que se le detecto un error es de packit
        ' se queda en la pantalla del menú del packit
        'manda un mensaje que no tiene permiso de accesar a menú
        If (IsNumeric(Me.Session("Rol"))) Then
            RedirectToMobilePage("/LORSANIX/Radio/ra_Index.aspx?SubMenu=MovInterno")
        Else
            RedirectToMobilePage("/LORSANIX/Radio/ra_TimeOut.aspx")
        End If
    End Sub

    ''' <summary>
    ''' If this page still owns the process, the stored form is shown again; otherwise the user is
    ''' sent to whichever page the stored URL names. After a successful creation the stored form is
    ''' the container form, ready for a new list.
    ''' </summary>
    Private Sub _errorResume()
        Dim Sesion As New VariablesRF_Class
        Dim _PantallaActual As String

        _PantallaActual = Sesion.ObtieneValor(User.Identity.Name, "URL")
        If _PantallaActual = "/LORSANIX/Radio/SalidaManual/ra_SalidaPalletXDestino.aspx" Then
            Sesion.SeleccionaProceso(User.Identity.Name, "FormaActual")
            _ActivaForma(Sesion.Valor)
        Else
            RedirectToMobilePage(_PantallaActual)
        End If
        Sesion = Nothing
    End Sub
End Class
