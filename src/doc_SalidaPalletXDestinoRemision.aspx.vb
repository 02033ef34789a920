' Lists pallets and containers from a filtered query and turns the rows the user ticks into an
' outbound document for one exit destination, then optionally assigns stock, builds a shipment and
' releases it. A click on either generate button reads the exit-type configuration and checks it,
' the document folio and every ticked row's destination and lot before anything is written.
' CreaDocumentoSalida writes the header and the detail lines in one transaction and commits it
' through Procesa, and PorCrearEmbarque then runs the shipment steps in a second transaction. The
' steps share one late-bound transaction object, passed ByRef, and two "SI"/"NO" flags: the first
' call in a chain gets Inicio "SI", and each successful step sets Inicio to "NO". The page keeps
' its state in text boxes, lblSort ("field direction") and the grid rows.
Imports System.Web.UI.WebControls

Partial Public Class doc_SalidaPalletXDestinoRemision
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    'tipos de Estado del conjunto

#Region "Enumeraciones"

    Private Enum EstadoAsignacion
        PorAsignar = 1
    End Enum

    Private Enum EstadoCarga
        PorCargar = 1
    End Enum

    Private Enum EstadoEmbarque
        Creado = 1
        Programado = 2
        Liberado = 3
        Surtiendo = 4
        Empacando = 5
        SurtidoCargandoListoCierre = 6
        Cerrado = 7
    End Enum

    Private Enum EstadoEmpaque
        SinEmpacar = 1
    End Enum

    Private Enum EstadoSurtido
        PorSurtir = 1
    End Enum

    Private Enum Procedencia
        CapturadoPorElUsuario = 2
    End Enum

    Private Enum TipoBackOrder
        PedidosCompletos = 1
    End Enum

    ''' <summary>
    ''' Its value 4 is sent as the dock use when ObtieneAnden looks for a free virtual dock.
    ''' </summary>
    Private Enum UsoAnden
        SalidaVirtualProcesoAutomatico = 4
    End Enum

#End Region

#Region "Metodos Generales"

    ''' <summary>
    ''' Rebinds DGDatos from the Conjunto query built from the filter boxes. Warehouse and company
    ''' are required: CLng throws on empty or non-numeric text. Each other filter is set only when
    ''' its box is non-empty, because a String compared with Nothing in VB is compared with "".
    ''' </summary>
    Private Sub refreshGrid()
        Dim dsDatos As DataSet
        Dim Conjunto As New Conjunto_Class

        Conjunto.IDBodega = CLng(txtIDBodega.Text.Trim)
        Conjunto.IDCompania = CLng(txtIDCompania.Text.Trim)
        If txtIDConjunto.Text <> Nothing Then
            Conjunto.IDConjunto = txtIDConjunto.Text.Trim
        End If
        If txtIDProducto.Text <> Nothing Then
            Conjunto.IDProducto = Trim(txtIDProducto.Text)
        End If
        If txtIDContenedor.Text <> Nothing Then
            Conjunto.IDContenedor = txtIDContenedor.Text.Trim
        End If
        If txtIDUbicacion.Text <> Nothing Then
            Conjunto.IDUbicacion = txtIDUbicacion.Text
        End If
        If txtIDOrigen.Text <> Nothing Then
            Conjunto.IDOrigen = txtIDOrigen.Text.Trim
        End If
        If txtIDDestino.Text <> Nothing Then
            Conjunto.IDDestino = txtIDDestino.Text.Trim
        End If
        If txtIDDocumentoIngreso.Text <> Nothing Then
            Conjunto.IDDocumentoIngreso = txtIDDocumentoIngreso.Text.Trim
        End If
        ' An empty quality-state box filters by "A", so the grid never shows every quality state
        ' at once.
        If txtIDEdoCalidad.Text = Nothing Then
            Conjunto.IDEstadoCalidad = "A"
        Else
            Conjunto.IDEstadoCalidad = txtIDEdoCalidad.Text.Trim
        End If

        'Construccion del Ordenamineto del Grid
        Conjunto.CampoOrdena = Mid(lblSort.Text, 1, InStr(lblSort.Text, " ") - 1)
        ' With the line above, lblSort "IDContenedor ASC" splits into sort field "IDContenedor"
        ' and direction "ASC". The field is the text before the first space, so lblSort must
        ' contain a space. The direction is ASC whenever "ASC" appears anywhere in the text, and
        ' DESC otherwise.
        Conjunto.TipoOrdena = IIf(InStr(lblSort.Text, "ASC") > 0, "ASC", "DESC")
        dsDatos = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXSinMovPendAgrupadoContenedorRemision)

        ' On a query error only the message is shown. The grid keeps whatever it was bound to
        ' before.
        If Conjunto.Err Then
            Common_Class.DisplayError(Me, Conjunto.ErrorStr)
        Else
            DGDatos.DataSource = dsDatos

            Try
                ' Both generate buttons are enabled before the bind. CreaDocumentoSalida disables
                ' them again after a committed document.
                cmdGeneraSalida.Disabled = False
                cmdGeneraSalida1.Disabled = False
                DGDatos.DataBind()

            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            Finally
                ' Runs after either bind. When no rows came back, the grid is rebound with no
                ' source so it renders empty.
                If DGDatos.Items.Count <= 0 Then
                    DGDatos.DataSource = Nothing
                    DGDatos.DataBind()
                End If
            End Try
        End If

        If Not dsDatos Is Nothing Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        Conjunto = Nothing
    End Sub

    ''' <summary>
    ''' Resolves display names for the entered IDs, rebinds the grid, and leaves cmdGeneraSalida
    ''' hidden. cmdGeneraSalida1 keeps its visibility. Every filter, sort and post-creation refresh
    ''' goes through here.
    ''' </summary>
    Private Sub AplicaFiltro()
        '----------------------------------------------
        '                   Filtro
        '----------------------------------------------
        If Me.txtIDBodega.Text <> Nothing Then
            Me.txtNombreBodega.Text = Bodega_Class.readIndex(Me.txtIDBodega.Text.Trim)
        Else
            Me.txtNombreBodega.Text = Nothing
        End If
        If Me.txtIDDestino.Text <> Nothing Then
            Me.txtNombreDestino.Text = Destino_Class.readIndex(Me.txtIDDestino.Text.Trim)
            ' A filter destination also becomes the exit destination of the document to be
            ' created. It overwrites whatever was typed in the exit-destination box.
            Me.txtIDDestinoSalida.Text = Me.txtIDDestino.Text
            Me.txtNombreDestinoSalida.Text = Destino_Class.readIndex(Me.txtIDDestinoSalida.Text.Trim)
        Else
            Me.txtNombreDestino.Text = Nothing
        End If

        If Me.txtIDTipoSalida.Text.Trim <> Nothing Then
            ' CInt throws on a non-numeric exit type; an empty box is handled in the Else branch.
            Me.txtNombreTipoSalida.Text = TipoSalida_Class.readIndex(CInt(Me.txtIDTipoSalida.Text))
        Else
            Me.txtNombreTipoSalida.Text = Nothing
        End If

        'Destino Salida
        If Me.txtIDDestinoSalida.Text.Trim <> Nothing Then
            ' Resolved again here so that an exit destination typed directly, with no filter
            ' destination, also gets its name.
            Me.txtNombreDestinoSalida.Text = Destino_Class.readIndex(Me.txtIDDestinoSalida.Text.Trim)
        Else
            Me.txtNombreDestinoSalida.Text = Nothing
        End If

        Me.refreshGrid()
        cmdGeneraSalida.Visible = False

    End Sub

    ''' <summary>
    ''' Toggles the direction when the clicked expression is already in lblSort, and otherwise
    ''' starts ascending. For example, "IDContenedor ASC" plus a click on IDContenedor gives
    ''' "IDContenedor DESC", and a click on another column X gives "X ASC". The match is a substring
    ''' test on the whole label.
    ''' </summary>
    Private Sub OrdenaGrid(ByVal _Sort As String)
        Dim strSort As String
        If InStr(Me.lblSort.Text, _Sort) > 0 Then
            If InStr(Me.lblSort.Text, " ASC") > 0 Then
                strSort = _Sort & " DESC"
            Else
                strSort = _Sort & " ASC"
            End If
        Else
            strSort = _Sort & " ASC"
        End If
        Me.lblSort.Text = strSort
        Me.AplicaFiltro()
    End Sub

#Region "Transacciones validas"
    ''' <summary>
    ''' Late-bound rollback with every exception swallowed. A transaction that is Nothing or already
    ''' ended does not stop the caller.
    ''' </summary>
    Private Sub Rollback(ByVal TransaccionDB As Object)
        Try
            TransaccionDB.rollback()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Success requires the commit to complete and TransaccionDB.Err to stay unset. On Err the
    ''' message is shown and the transaction is rolled back.
    ''' </summary>
    Private Function Procesa(ByVal TransaccionDB As Object) As Boolean
        Dim RetVal As Object = False
        Try
            ' If commit throws, the message is shown and RetVal stays False. The Finally block
            ' still checks Err, and Err can turn a successful commit into False.
            TransaccionDB.commit()
            RetVal = True
        Catch ex As Exception
            Common_Class.DisplayError(Me, ex.Message)
        Finally
            If TransaccionDB.Err Then
                Common_Class.DisplayError(Me, TransaccionDB.ErrorStr)
                Me.Rollback(TransaccionDB)
                RetVal = False
            End If
        End Try
        Return RetVal
    End Function
#End Region

#End Region

#Region "Documento de Salida"
    ''' <summary>
    ''' Puts the value returned by the free-virtual-dock count query into _IDAnden and returns True
    ''' whenever the query raised no error. A zero result still returns True; LiberacionEmbarque
    ''' checks for zero.
    ''' </summary>
    Private Function ObtieneAnden(ByRef _IDAnden As Long) As Boolean
        Dim Anden As New Anden_Class
        Dim bodega As Long, compania As Long

        '----------------------------------------------------
        'IDBodega \ IDCompania \ IDTipoSalida \ Destino Salida \ IDAnden
        '----------------------------------------------------
        bodega = CLng(Me.txtIDBodega.Text.Trim)
        compania = CLng(Me.txtIDCompania.Text.Trim)

        ObtieneAnden = False
        Anden.IDBodega = CLng(Me.txtIDBodega.Text)
        Anden.IDCompania = Me.txtIDCompania.Text
        Anden.IDUsoAnden = UsoAnden.SalidaVirtualProcesoAutomatico

        ' The dock use set just above selects docks for automatic virtual exits.
        _IDAnden = Anden.CuentaPorCondicion(Anden_Class.OpcionCuenta.AndenLibreParaCargaVirtualSP)

        If Anden.Err Then
            Common_Class.DisplayError(Me, Anden.ErrorStr)
        Else
            ObtieneAnden = True
        End If
        Anden = Nothing
    End Function

    ''' <summary>
    ''' Releases the shipment through the dock from ObtieneAnden. Both contract arguments are fixed
    ''' at 0. Returns False on a dock lookup error, on a zero dock, or on a release error.
    ''' </summary>
    Private Function LiberacionEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer,
                                        ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                        ByRef _TransaccionDB As Object) As Boolean
        Const ContratoPadre As Integer = 0
        Const ContratoEscalera As Integer = 0
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.LiberaEmbarque)
        Dim bodega As Long, IDAnden As Long

        '----------------------------------------------------
        'IDBodega \ IDCompania \ IDTipoSalida \ Destino Salida \ IDAnden
        '----------------------------------------------------
        bodega = CLng(Me.txtIDBodega.Text.Trim)
        LiberacionEmbarque = False
        LiberacionEmbarque = Me.ObtieneAnden(IDAnden)
        If LiberacionEmbarque Then
            ' A Long compared with Nothing is compared with 0. When no free virtual dock is
            ' counted, the release is skipped and False is returned.
            If IDAnden <> Nothing Then
                Salida.LiberaEmbarque(_IDEmbarque, _IDDetalleEmbarque, bodega, IDAnden, _
                                      _InicioTransaccion, _FinTransaccion, _TransaccionDB, _
                                      ContratoPadre, ContratoEscalera)
                If Salida.Err Then
                    Common_Class.DisplayError(Me, Salida.ErrorStr)
                    LiberacionEmbarque = False
                Else
                    ' This is the only step in the page that sets the end flag to "SI". Release is
                    ' always the last step in PorCrearEmbarque.
                    _InicioTransaccion = "NO"
                    _FinTransaccion = "SI"
                    LiberacionEmbarque = True
                End If
            Else
                LiberacionEmbarque = False
            End If
        End If
        Salida = Nothing
    End Function

    ''' <summary>
    ''' Links the outbound document to the shipment detail for the given company. It passes on the
    ''' stock-assignment setting, and on success it leaves both flags at "NO" for any later step.
    ''' </summary>
    Private Function AsignaEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer,
                                    ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, _
                                    ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                    ByRef _TransaccionDB As Object) As Boolean
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaEmbarque)
        Dim Compania As Long

        '----------------------------------------------------
        ' Creacion del Key del campo de navegacion \ IDCompania
        '----------------------------------------------------
        Compania = CLng(Me.txtIDCompania.Text.Trim)

        AsignaEmbarque = False
        Salida.AsignaEmbarque(_IDDocumentoSalida, Compania, _IDEmbarque, _IDDetalleEmbarque, _
                              _AsignaExistencias, _InicioTransaccion, _FinTransaccion, _TransaccionDB)
        If Salida.Err Then
            Common_Class.DisplayError(Me, Salida.ErrorStr)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            AsignaEmbarque = True
        End If
        Salida = Nothing
    End Function

    ''' <summary>
    ''' Creates shipment detail number _IDDetalleEmbarque with subtype 2. Its description is the
    ''' exit destination ID, a space and its name; for example ID "D1" with name "Centro" gives "D1
    ''' Centro". Fixed "NO" flags and an automatic-insert note go with it.
    ''' </summary>
    Private Function DetalleEmbarque(ByVal _IDEmbarque As String, ByVal _IDDetalleEmbarque As Integer,
                                     ByVal _IDTipoEmbarque As Integer, _
                                     ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                     ByRef _TransaccionDB As Object) As Boolean
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleEmbarque)
        Dim Bodega As Long
        Dim Compania As Long
        Dim IDSubTipoEmbarque As Integer
        Dim Destino As String, DestinoDesc As String
        Dim InsAutomatico As String

        '----------------------------------------------------
        ' Creacion del Key del campo de navegacion \ IDCompania
        '----------------------------------------------------
        Bodega = CLng(Me.txtIDBodega.Text.Trim)
        Compania = CLng(Me.txtIDCompania.Text.Trim)

        '----------------------------------------------------
        'Valores Default para el detalle embarque
        '----------------------------------------------------
        IDSubTipoEmbarque = 2
        Destino = Me.txtIDDestinoSalida.Text
        DestinoDesc = Destino & " " & Destino_Class.readIndex(Destino)
        InsAutomatico = "Embarque automatico generado por salida de pallet a un destino"

        '----------------------------------------------------
        'Las siguientes var. junto con el tipo de embarque se otorgan
        'valores transaccionales. El costo Obs. sera la suma de los productos
        'del conjunto o conjuntos ligados al detalle de embarque.
        '----------------------------------------------------
        DetalleEmbarque = False
        Salida.CreaDetalleEmbarque(_IDEmbarque, _IDTipoEmbarque, _IDDetalleEmbarque, _
                                   Bodega, Compania, _InicioTransaccion, _FinTransaccion, _TransaccionDB, IDSubTipoEmbarque, _
                                   Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _
                                   "NO", "NO", DestinoDesc, InsAutomatico, _
                                   Nothing)
        If Salida.Err Then
            Common_Class.DisplayError(Me, Salida.ErrorStr)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            DetalleEmbarque = True
        End If
        Salida = Nothing
    End Function

    ''' <summary>
    ''' Creates the shipment header for warehouse, company and shipment type. It reuses the
    ''' destination description and the automatic note. _IDEmbarque is handed to the header call and
    ''' then to the detail, assignment and release steps.
    ''' </summary>
    Private Function Embarque(ByVal _IDTipoEmbarque As Integer,
                                ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                ByRef _TransaccionDB As Object, _
                                ByRef _IDEmbarque As String) As Boolean
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.Embarque)
        Dim bodega As Long, compania As Long
        Dim Destino As String, DestinoDesc As String, Insertado As String

        '----------------------------------------------------
        ' Creacion del Key del campo de navegacion \ IDCompania
        '----------------------------------------------------
        bodega = CLng(Me.txtIDBodega.Text.Trim)
        compania = CLng(Me.txtIDCompania.Text.Trim)

        Destino = Me.txtIDDestinoSalida.Text
        DestinoDesc = Destino & " " & Destino_Class.readIndex(Destino)
        Insertado = "Embarque automatico generado por salida de pallet a un destino"

        'Las siguientes var. junto con el tipo de embarque se asignan valores transaccionales.
        Embarque = False
        Salida.CreaEmbarque(bodega, compania, _IDTipoEmbarque, _
                            _InicioTransaccion, _FinTransaccion, _TransaccionDB, _IDEmbarque, _
                            Nothing, Nothing, DestinoDesc, Insertado, Nothing)
        If Salida.Err Then
            Common_Class.DisplayError(Me, Salida.ErrorStr)
        Else
            _InicioTransaccion = "NO"
            _FinTransaccion = "NO"
            Embarque = True
        End If
        Salida = Nothing
    End Function

    ''' <summary>
    ''' Runs header, then detail, then assignment. It stops at the first step that returns False,
    ''' and every step shares one transaction and the flags.
    ''' </summary>
    Private Function ArmadoEmbarque(ByVal _IDTipoEmbarque As Integer, ByVal _IDDetalleEmbarque As Integer,
                                    ByVal _IDDocumentoSalida As String, ByVal _AsignaExistencias As String, _
                                    ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                    ByRef _TransaccionDB As Object, _
                                    ByRef _IDEmbarque As String) As Boolean
        ArmadoEmbarque = False
        ArmadoEmbarque = Me.Embarque(_IDTipoEmbarque, _InicioTransaccion, _FinTransaccion, _
                                     _TransaccionDB, _IDEmbarque)
        If ArmadoEmbarque Then
            ArmadoEmbarque = Me.DetalleEmbarque(_IDEmbarque, _IDDetalleEmbarque, _IDTipoEmbarque, _
                                                _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            If ArmadoEmbarque Then
                ArmadoEmbarque = Me.AsignaEmbarque(_IDEmbarque, _IDDetalleEmbarque, _
                                                    _IDDocumentoSalida, _AsignaExistencias, _
                                                    _InicioTransaccion, _FinTransaccion, _TransaccionDB)
            End If
        End If
    End Function

    ''' <summary>
    ''' Counts documents of this warehouse and company with this ID that still lack stock
    ''' assignment. Assignment runs only when that count is above zero. A count of zero returns True
    ''' without touching the flags or the transaction, so the next step still starts with Inicio
    ''' "SI".
    ''' </summary>
    Private Function AsignaExistencias(ByVal _IDDocumentoSalida As String,
                                       ByRef _InicioTransaccion As String, ByRef _FinTransaccion As String, _
                                       ByRef _TransaccionDB As Object) As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim salida As New Salida_Class(Salida_Class.TipoConstructor.AsignaExistencias)
        Dim Bodega As Long, Compania As Long, cuenta As Double

        '----------------------------------------------------
        ' Creacion del Key del campo de navegacion \ IDBodega  \IDCompania\IDTipoSalida\IDDestino
        '----------------------------------------------------
        Bodega = CLng(Me.txtIDBodega.Text)
        Compania = CLng(Me.txtIDCompania.Text)

        AsignaExistencias = False
        DocumentoSalida.IDBodega = Bodega
        DocumentoSalida.IDCompania = Compania
        DocumentoSalida.IDDocumentoSalida = _IDDocumentoSalida
        cuenta = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.DoctosFalAsignacion)
        If DocumentoSalida.Err Then
            Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr)
        ElseIf cuenta > 0 Then
            salida.AsignaExistenciasDocumentoCompleto(_IDDocumentoSalida, _InicioTransaccion, _
                                                      _FinTransaccion, _TransaccionDB)
            If salida.Err Then
                Common_Class.DisplayError(Me, salida.ErrorStr)
            Else
                _InicioTransaccion = "NO"
                _FinTransaccion = "NO"
                AsignaExistencias = True
            End If
        Else
            'No tiene faltantes
            AsignaExistencias = True
        End If
        DocumentoSalida = Nothing
        salida = Nothing
    End Function

    ''' <summary>
    ''' Runs the shipment part in its own transaction, separate from the already-committed document.
    ''' Each step runs only when its configuration string is exactly "SI". Release can only follow a
    ''' successful build. Detail number 1 is used throughout.
    ''' </summary>
    Private Function PorCrearEmbarque(ByVal _IDDocumentoSalida As String, ByVal _IDTipoEmbarque As Integer, _
                                      ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, _
                                      ByVal _LiberacionEmbarque As String, _
                                      ByRef _IDEmbarque As String) As Boolean
        Dim IDDetalleEmbarque As Integer = 1
        Dim InicioTransaccion As String = "SI"
        Dim FinTransaccion As String = "NO"
        Dim TransaccionDB As Object
        With Me
            PorCrearEmbarque = False
            If _AsignaExistencias = "SI" Then
                PorCrearEmbarque = .AsignaExistencias(_IDDocumentoSalida, InicioTransaccion, FinTransaccion, TransaccionDB)
            Else
                PorCrearEmbarque = True
            End If
            If PorCrearEmbarque Then
                If _ArmadoEmbaque = "SI" Then
                    PorCrearEmbarque = .ArmadoEmbarque(_IDTipoEmbarque, IDDetalleEmbarque, _IDDocumentoSalida, _AsignaExistencias, InicioTransaccion, FinTransaccion, TransaccionDB, _IDEmbarque)
                    If PorCrearEmbarque Then
                        If _LiberacionEmbarque = "SI" Then
                            PorCrearEmbarque = .LiberacionEmbarque(_IDEmbarque, IDDetalleEmbarque, _
                                                                   InicioTransaccion, FinTransaccion, TransaccionDB)
                        End If
                    End If
                End If
            End If
            ' Commits only if some step actually created a transaction object. When every step was
            ' skipped, for example with no missing stock and no build, the result stays True with
            ' nothing to commit.
            If PorCrearEmbarque Then
                If Not TransaccionDB Is Nothing Then
                    PorCrearEmbarque = Me.Procesa(TransaccionDB)
                End If
            Else
                ' On failure, whatever the steps wrote is rolled back. If no transaction was ever
                ' created, Rollback swallows the late-bound error.
                Me.Rollback(TransaccionDB)
            End If
        End With
    End Function

    ''' <summary>
    ''' Writes one detail line for a product and internal lot with the given quantity and line
    ''' number, for the page's exit type and company. The flags are ByVal, so changes inside the
    ''' call do not reach the caller.
    ''' </summary>
    Private Function DetalleSalida(ByVal _IDDocumentoSalida As String, ByVal _IDEstadoCalidad As String, _
                                   ByVal _IDProducto As String, ByVal _LoteInterno As String, _
                                   ByVal _Cantidad As Double, ByVal _IDDetalleSalida As Long, _
                                   ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, _
                                   ByRef _TransaccionDB As Object) As Boolean
        Dim Salida As New Salida_Class(Salida_Class.TipoConstructor.DetalleSalida)
        Dim tipoSalida As Integer, compania As Long
        Dim atributo As String = "LoteInterno"
        Dim cantidadCero As Integer = 1

        tipoSalida = CInt(Me.txtIDTipoSalida.Text)
        compania = CLng(Me.txtIDCompania.Text.Trim)

        'Grabar detalle 
        Salida.CreaDetalleSalida(_IDDocumentoSalida, tipoSalida, _IDDetalleSalida, compania, _
                                 _IDProducto, _IDEstadoCalidad, _Cantidad, _
                                 _InicioTransaccion, _FinTransaccion, _TransaccionDB, _
                                 _LoteInterno, atributo, cantidadCero, 0, 0, 0, Nothing)
        If Salida.Err Then
            Common_Class.DisplayError(Me, Salida.ErrorStr)
            Salida = Nothing
            DetalleSalida = False
        Else
            Salida = Nothing
            DetalleSalida = True
        End If
    End Function

    ''' <summary>
    ''' Writes one detail line for each pallet row of the container that has a positive quantity. It
    ''' numbers the lines from the ByRef counter, which continues across containers.
    ''' </summary>
    Private Function RecorreProducto(ByVal _IDDocumentoSalida As String, ByVal _IDEstadoCalidad As String, _
                                     ByVal _IDContenedor As String, _
                                     ByVal _InicioTransaccion As String, ByVal _FinTransaccion As String, _
                                     ByRef _TransaccionDB As Object, _
                                     ByRef _IDDetalleSalida As Long) As Boolean
        Dim Conjunto As New Conjunto_Class
        Dim dsConjuntos As DataSet
        Dim dtConjuntos As DataTable
        Dim indice As Integer = 0
        Dim IDProducto As String, LoteInterno As String
        Dim Cantidad As Double
        RecorreProducto = False

        'Lectura
        Conjunto.IDContenedor = _IDContenedor
        dsConjuntos = Conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPorContenedor)
        If Not Conjunto.Err Then
            dtConjuntos = dsConjuntos.Tables(0)
            If dtConjuntos.Rows.Count > 0 Then
                For Each Row As DataRow In dtConjuntos.Rows
                    ' Rows are read through indice, which has to advance in step with the For
                    ' Each. It is raised on every path except the failure exit.
                    IDProducto = CStr(dtConjuntos.Rows(indice)("IDProducto"))
                    LoteInterno = CStr(dtConjuntos.Rows(indice)("LoteInterno"))
                    Cantidad = CDbl(dtConjuntos.Rows(indice)("Cantidad"))

                    If Cantidad > 0 Then
                        RecorreProducto = Me.DetalleSalida(_IDDocumentoSalida, _IDEstadoCalidad, IDProducto, LoteInterno, Cantidad, _IDDetalleSalida, _
                                                              _InicioTransaccion, _FinTransaccion, _TransaccionDB)
                        If RecorreProducto Then
                            _IDDetalleSalida += 1
                            indice += 1
                        Else
                            Exit For
                        End If
                    Else
                        indice += 1
                    End If
                Next
            Else
                Common_Class.DisplayError(Me, "Falta información en la entidad Conjunto para el IDContenedor " & Conjunto.IDContenedor)
            End If
        Else
            Common_Class.DisplayError(Me, Conjunto.ErrorStr)
        End If

        Conjunto = Nothing

        If Not dsConjuntos Is Nothing Then
            dsConjuntos.Dispose()
            dsConjuntos = Nothing
        End If

        If Not dtConjuntos Is Nothing Then
            dtConjuntos.Dispose()
            dtConjuntos = Nothing
        End If

    End Function

    ''' <summary>
    ''' Writes the document header and then the detail lines of every ticked row, in one
    ''' transaction. It commits through Procesa, then runs PorCrearEmbarque and refreshes the page.
    ''' Any failure before the commit rolls everything back.
    ''' </summary>
    Private Sub CreaDocumentoSalida(ByVal _IDEstadoCalidad As String, ByVal _IDTipoEmbarque As Integer, _
                                    ByVal _AsignaExistencias As String, ByVal _ArmadoEmbaque As String, _
                                    ByVal _LiberacionEmbarque As String)
        Dim doc As New Salida_Class(Salida_Class.TipoConstructor.DocumentoSalida)
        Dim totalPallets As Long = DGDatos.Items.Count
        Dim bodega, compania As Long
        Dim tipoSalida, idTipoBackOrder As Integer
        Dim indice As Long
        Dim totalLotes As Long
        Dim lote, documentoSalida, IDEmbarque As String
        Dim destinoSalida As String
        Dim InicioTransaccion As String = "SI", FinTransaccion As String = "NO"
        Dim crear As Boolean = False
        Dim TransaccionDB As Object

        '----------------------------------------------------
        'IDBodega \ IDCompania \ IDTipoSalida \ Destino Salida \ Tipo BackOrder
        '----------------------------------------------------
        bodega = CLng(Me.txtIDBodega.Text.Trim)
        compania = CLng(Me.txtIDCompania.Text.Trim)
        tipoSalida = CInt(Me.txtIDTipoSalida.Text)
        destinoSalida = Me.txtIDDestinoSalida.Text.Trim
        idTipoBackOrder = CInt(Me.txtIDTipoBackorder.Text)

        '----------------------------------------------------
        'Se crea documento de salida - solo Captura=Si
        '----------------------------------------------------
        documentoSalida = Me.txtIDDocumentoSalida.Text.Trim
        ' Detail line numbering starts at 1 for the whole document, across all selected
        ' containers.
        totalLotes = 1
        doc.CreaDocumentoSalida(bodega, compania, tipoSalida, destinoSalida, idTipoBackOrder, _
                                documentoSalida, InicioTransaccion, FinTransaccion, TransaccionDB, _
                                Nothing, Nothing, Nothing, Nothing)
        If Not doc.Err Then
            '----------------------------------------------------
            'Se crea detalle del documento de salida - autoincrementable
            '----------------------------------------------------
            InicioTransaccion = "NO"
            FinTransaccion = "NO"
            For indice = 0 To totalPallets - 1
                ' The selection checkbox is expected as the second control of the second-to-last
                ' column. The container or pallet ID is in cell 0.
                If CType(DGDatos.Items(indice).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox).Checked Then
                    lote = DGDatos.Items(indice).Cells(0).Text
                    crear = Me.RecorreProducto(documentoSalida, _IDEstadoCalidad, lote, InicioTransaccion, FinTransaccion, TransaccionDB, totalLotes)
                    If crear Then
                        InicioTransaccion = "NO"
                        FinTransaccion = "NO"
                    Else
                        crear = False
                        Exit For
                    End If
                End If
            Next
            ' False here means a detail failed or no row was ticked; the button handler only gets
            ' this far when at least one row is ticked.
            If crear Then
                ' The document is committed before any shipment step. A later failure in
                ' PorCrearEmbarque leaves the document in place and shows the document-only
                ' success message.
                crear = Me.Procesa(TransaccionDB)
                If crear Then
                    crear = Me.PorCrearEmbarque(documentoSalida, _IDTipoEmbarque, _AsignaExistencias, _
                                                _ArmadoEmbaque, _LiberacionEmbarque, IDEmbarque)
                    ' The refresh runs refreshGrid, which re-enables the buttons, so they are
                    ' disabled afterwards.
                    Me.AplicaFiltro()
                    cmdGeneraSalida.Disabled = True
                    cmdGeneraSalida1.Disabled = True
                    If crear Then
                        Common_Class.DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la liberacion del embarque: " & IDEmbarque)
                    Else
                        Common_Class.DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Exito en la generación del documento de salida: " & documentoSalida)
                    End If
                End If
            Else
                Me.Rollback(TransaccionDB)
            End If
        Else
            Common_Class.DisplayError(Me, doc.ErrorStr)
        End If

        doc = Nothing
    End Sub

    ''' <summary>
    ''' Validates each pallet of a container: it reads the container's pallets and checks each one's
    ''' lot with ValidaDetalleSalida. It stops at the first lot already used and fails with a
    ''' message when the container has no pallets.
    ''' </summary>
    Private Function ValidaConjuntos(ByVal _IDContenedor As String) As Boolean
        Dim conjunto As New Conjunto_Class
        Dim Ds As DataSet, dt As DataTable
        Dim indice As Integer = 0
        ValidaConjuntos = False

        conjunto.IDContenedor = _IDContenedor
        Ds = conjunto.Selecciona(Conjunto_Class.OpcionConsulta.SeleccionaPalletsXContenedor)

        If Not conjunto.Err Then
            dt = Ds.Tables(indice)
            If dt.Rows.Count > 0 Then
                For Each row As DataRow In dt.Rows
                    conjunto.IDConjunto = CStr(dt.Rows(indice)("IDConjunto"))
                    conjunto.LoteInterno = CStr(dt.Rows(indice)("LoteInterno"))
                    ValidaConjuntos = Me.ValidaDetalleSalida(conjunto.IDConjunto, _IDContenedor, conjunto.LoteInterno)
                    If Not ValidaConjuntos Then
                        Exit For
                    End If
                    indice = indice + 1
                Next
            Else
                Common_Class.DisplayError(Me, "No existen conjuntos con el contenedor asociado " & _IDContenedor)
            End If
        Else
            Common_Class.DisplayError(Me, conjunto.ErrorStr)
        End If

        conjunto = Nothing
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Function

    ''' <summary>
    ''' True only when the key count finds the container. A zero count returns False without a
    ''' message.
    ''' </summary>
    Private Function ValidaContenedor(ByVal _IDContenedor As String)
        Dim Contenedor As New Contenedor_Class
        Dim cuenta As Double
        ValidaContenedor = False

        Contenedor.IDContenedor = _IDContenedor
        cuenta = Contenedor.CuentaPorCondicion(Contenedor_Class.OpcionCuenta.CuentaPorLlave)

        If Not Contenedor.Err Then
            If cuenta > 0 Then
                ValidaContenedor = True
            Else
                ValidaContenedor = False
            End If
        Else
            Common_Class.DisplayError(Me, Contenedor.ErrorStr)
        End If

        Contenedor = Nothing
    End Function

    ''' <summary>
    ''' Passes only when no outbound detail line uses the lot. Otherwise it fails and names the
    ''' document of the first matching line, or reports an error when those lines cannot be read.
    ''' </summary>
    Private Function ValidaDetalleSalida(ByVal _IDConjunto As String, ByVal _IDContenedor As String, ByVal _Lote As String) As Boolean
        Dim Detalle As New DetalleSalida_Class
        Dim cuenta As Double
        Dim ds As DataSet
        Dim dt As DataTable
        ValidaDetalleSalida = False
        Dim indice As Integer = 0
        Detalle.Lote = _Lote
        cuenta = Detalle.CuentaPorCondicion(DetalleSalida_Class.OpcionCuenta.CuentaPorLote)
        If Not Detalle.Err Then
            If cuenta > 0 Then
                ValidaDetalleSalida = False
                ds = Detalle.SeleccionaBuscaGeneral
                If Not Detalle.Err Then
                    dt = ds.Tables(indice)
                    If dt.Rows.Count > 0 Then
                        ' The loop only takes the document ID from the first row.
                        For Each row As DataRow In dt.Rows
                            Detalle.IDDocumentoSalida = CStr(dt.Rows(indice)("IDDocumentoSalida"))
                            Exit For
                        Next
                        ' Equal IDs mean the checked row is a pallet on its own rather than part
                        ' of a container, so the message leaves out the container.
                        If _IDConjunto = _IDContenedor Then
                            Common_Class.DisplayError(Me, "El pallet " & _IDConjunto & " ya esta asociado al documento de salida " & Detalle.IDDocumentoSalida)
                        Else
                            Common_Class.DisplayError(Me, "El pallet " & _IDConjunto & " del contenedor " & _IDContenedor & " ya esta asociado al documento de salida " & Detalle.IDDocumentoSalida)
                        End If
                    Else
                        Common_Class.DisplayError(Me, "No existen detalles de salida con el lote " & _Lote)
                    End If
                Else
                    Common_Class.DisplayError(Me, Detalle.ErrorStr)
                End If
            Else
                ValidaDetalleSalida = True
            End If
        Else
            Common_Class.DisplayError(Me, Detalle.ErrorStr)
        End If
        Detalle = Nothing
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If

    End Function

    ''' <summary>
    ''' Treats the grid ID first as a pallet and checks its single lot. If it is not a pallet but
    ''' exists as a container, each of its pallets is checked. An ID that is neither returns False
    ''' with no message.
    ''' </summary>
    Private Function ValidaConjunto(ByVal _IDContenedor As String) As Boolean
        Dim conjunto As New Conjunto_Class
        Dim cuenta As Double
        ValidaConjunto = False

        conjunto.IDConjunto = _IDContenedor
        cuenta = conjunto.CuentaPorCondicion(Conjunto_Class.OpcionCuenta.CuentaPorLlave, Conjunto_Class.TipoCuenta.CuentaPallet)
        If Not conjunto.Err Then
            If cuenta > 0 Then
                'Es pallet
                conjunto.SeleccionaProceso(Conjunto_Class.OpcionConsulta.SeleccionaLlave)
                If Not conjunto.Err Then
                    'Lote unico por pallet
                    ValidaConjunto = Me.ValidaDetalleSalida(conjunto.IDConjunto, _IDContenedor, conjunto.LoteInterno)
                Else
                    Common_Class.DisplayError(Me, conjunto.ErrorStr)
                End If
            Else
                If Me.ValidaContenedor(_IDContenedor) Then
                    'Es contenedor
                    ValidaConjunto = Me.ValidaConjuntos(_IDContenedor)
                End If
            End If
        Else
            Common_Class.DisplayError(Me, conjunto.ErrorStr)
        End If
        conjunto = Nothing
    End Function

    ''' <summary>
    ''' An empty folio is accepted. A typed folio must not already exist, so a duplicate is refused
    ''' before anything is written.
    ''' </summary>
    Private Function ValidaDocumentoSalida() As Boolean
        Dim DocumentoSalida As New DocumentoSalida_Class
        Dim cuenta As Double

        ValidaDocumentoSalida = False
        If Me.txtIDDocumentoSalida.Text.Trim <> Nothing Then
            DocumentoSalida.IDDocumentoSalida = Me.txtIDDocumentoSalida.Text.Trim()
            cuenta = DocumentoSalida.CuentaPorCondicion(DocumentoSalida_Class.TipoCuenta.PorLlave)
            If Not DocumentoSalida.Err Then
                If cuenta = 0 Then
                    ValidaDocumentoSalida = True
                Else
                    Common_Class.DisplayError(Me, "El documento de salida ya existe en el sistema")
                End If
            Else
                Common_Class.DisplayError(Me, DocumentoSalida.ErrorStr)
            End If
        Else
            ValidaDocumentoSalida = True
        End If

        DocumentoSalida = Nothing
    End Function

    ''' <summary>
    ''' Both settings must be exactly "SI". The text comparison is case-sensitive, so "si" fails
    ''' with one of the two messages.
    ''' </summary>
    Private Function ValidaConfiguracionSurtido(ByVal _CreaDocumentoAutomatico As String, ByVal _DistribucionSalida As String) As Boolean
        ValidaConfiguracionSurtido = False
        If _CreaDocumentoAutomatico = "SI" Then
            If _DistribucionSalida = "SI" Then
                ValidaConfiguracionSurtido = True
            Else
                Common_Class.DisplayError(Me, "El tipo de salida no acepta crear un documento de salida sin distribucion de salida")
            End If
        Else
            Common_Class.DisplayError(Me, _
                "El tipo de salida no acepta crear un documento de salida apartir de un pallet/contenedor")
        End If
    End Function

    ''' <summary>
    ''' Reads the fulfilment configuration for the warehouse, company and exit type. It hands every
    ''' setting back through the ByRef arguments, which are filled only on success.
    ''' </summary>
    Private Function ConfiguracionSurtido(ByRef _IDEstadoCalidad As String, ByRef _IDTipoEmbarque As Integer, _
                                          ByRef _CreaDocumentoAutomatico As String, _
                                          ByRef _AsignaExistencias As String, ByRef _ArmadoEmbarque As String, _
                                          ByRef _LiberacionEmbarque As String, _
                                          ByRef _DistribucionSalida As String) As Boolean
        Dim configuracion As New ConfiguracionSurtido_Class
        Dim bodega, compania As Long, tipoSalida As Integer
        ConfiguracionSurtido = False

        bodega = CLng(Me.txtIDBodega.Text.Trim)
        compania = CLng(Me.txtIDCompania.Text.Trim)
        tipoSalida = CInt(Me.txtIDTipoSalida.Text)

        configuracion.IDBodega = bodega
        configuracion.IDCompania = compania
        configuracion.IDTipoSalida = tipoSalida

        configuracion.SeleccionaProceso()
        If Not configuracion.Err Then
            _IDEstadoCalidad = configuracion.IDEstadoCalidad
            _CreaDocumentoAutomatico = configuracion.CreaDocumentoAutomatico
            _IDTipoEmbarque = configuracion.IDTipoEmbarque
            _AsignaExistencias = configuracion.AsignaExistencias
            _ArmadoEmbarque = configuracion.ArmadoEmbarque
            _LiberacionEmbarque = configuracion.LiberacionEmbarque
            _DistribucionSalida = configuracion.DistribucionSalida
            ConfiguracionSurtido = True
        Else
            Common_Class.DisplayError(Me, configuracion.ErrorStr)
        End If
        configuracion = Nothing
    End Function
#End Region

#Region "Metodos Default"
    Private Sub InicializaForma()
        ' refreshGrid needs this "field direction" form to split the sort.
        Me.lblSort.Text = "IDContenedor ASC"
        Me.txtIDCompania.Text = Session("Cia")
        Me.txtNombreCompania.Text = Session("CiaDesc")
        ' Type 1, the same value as TipoBackOrder.PedidosCompletos, is sent to CreaDocumentoSalida
        ' as the backorder type.
        Me.txtIDTipoBackorder.Text = 1 'BackOrders
        Me.txtNombreTipoBackorder.Text = EntidadC_Class.readIndex(CInt(Me.txtIDTipoBackorder.Text), EntidadC_Class.Entidad.TipoBackOrder)
    End Sub


    ''' <summary>
    ''' On a postback the security cookie is removed before validation. A user whose name and
    ''' session role are not allowed on outbound transactions is redirected to the invalid-access
    ''' page. Redirect ends the response, so Page_Load does not go on.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim seguridad As New Seguridad_Class
        If Me.Page.IsPostBack Then
            With seguridad
                .EliminaCookie(Me.Page)
            End With
        End If
        If Not seguridad.Valida(Me.User.Identity.Name, CInt(Session("Rol")), EntidadC_Class.Aplicaciones.Comun, EntidadC_Class.Modulo.Transacciones, EntidadC_Class.Entidad.Salida) Then
            Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        End If
        seguridad = Nothing
    End Sub

#End Region
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ValidaPermisos()
        ' The grid stays empty until the first filter is applied.
        If Not Page.IsPostBack Then
            Me.lblUsuario.Text = Me.User.Identity.Name
            Me.InicializaForma()
            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDConjunto)
            Common_Class.LongitudTextConjunto(Session("Cia"), Me.txtIDContenedor)
        End If
    End Sub

    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        Me.OrdenaGrid(e.SortExpression)
    End Sub

    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        With e.Item
            Select Case .ItemType
                ' The footer is bound after the items, so the count is the number of rows on the
                ' current page.
                Case ListItemType.Footer
                    .Cells(0).Text = "Registros:"
                    .Cells(1).Text = Me.DGDatos.Items.Count.ToString
            End Select
        End With
    End Sub

    Private Sub cmdAceptar_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.ServerClick
        '----------------------------------------------
        '                   Filtro
        '----------------------------------------------
        Me.AplicaFiltro()
    End Sub

    ''' <summary>
    ''' Both generate buttons share this handler. It checks the configuration, the folio, and every
    ''' ticked row's destination and lot in that order, and writes only when all pass and at least
    ''' one row is ticked.
    ''' </summary>
    Private Sub cmdGeneraSalida_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGeneraSalida.ServerClick, cmdGeneraSalida1.ServerClick
        Dim totalPallets As Long = Me.DGDatos.Items.Count
        Dim indice As Long, estadoCalidad, creaDocumentoAutomatico, asignarExistencias, armarEmbarque, liberarEmbarque, distribucionSalida As String
        ' Typed as Object, so the comparison with a pallet's destination is late bound.
        Dim destinoSalidaDocumento As Object = Me.txtIDDestinoSalida.Text.Trim
        Dim destinoSalidaPallet, contenedor As String
        Dim esValido As Boolean = False
        Dim seleccionado As Boolean = False
        Dim tipoEmbarque As Integer

        '----------------------------------------------------
        '               Configuración de surtido
        '----------------------------------------------------

        esValido = Me.ConfiguracionSurtido(estadoCalidad, tipoEmbarque, creaDocumentoAutomatico, asignarExistencias, armarEmbarque, liberarEmbarque, distribucionSalida)
        If esValido Then

            '----------------------------------------------------
            'Número de pallets - tarimas control maxima
            '----------------------------------------------------

            esValido = Me.ValidaConfiguracionSurtido(creaDocumentoAutomatico, distribucionSalida)

            If esValido Then
                'Folios del documento por crear solo capturados\folios existentes \ vencimiento
                '----------------------------------------------------
                esValido = Me.ValidaDocumentoSalida()

                If esValido Then
                    '----------------------------------------------------
                    'Se deben recorrer pallets - tarimas
                    '----------------------------------------------------
                    esValido = False
                    ' esValido restarts at False and can only become True through a ticked row's
                    ' validation. Any failure exits at once, so after the loop it holds the result
                    ' for the last ticked row.
                    For indice = 0 To totalPallets - 1
                        If CType(DGDatos.Items(indice).Cells(DGDatos.Columns.Count - 2).Controls(1), CheckBox).Checked Then
                            seleccionado = True
                            contenedor = Me.DGDatos.Items(indice).Cells(0).Text
                            ' The pallet's own destination is in the third-to-last column.
                            destinoSalidaPallet = Me.DGDatos.Items(indice).Cells(DGDatos.Columns.Count - 3).Text

                            ' An empty bound cell renders as "&nbsp;". A pallet with no
                            ' destination of its own is accepted for any document destination.
                            If destinoSalidaPallet <> Nothing AndAlso destinoSalidaPallet <> "&nbsp;" Then

                                If destinoSalidaDocumento = destinoSalidaPallet Then
                                    esValido = Me.ValidaConjunto(contenedor)
                                Else
                                    esValido = False
                                    Common_Class.DisplayError(Me, "El pallet/contenedor " & contenedor & " pertenece al destino " & destinoSalidaPallet & " que es diferente al destino del documento de salida a crear que es " & destinoSalidaDocumento)
                                    Exit For
                                End If
                            Else
                                esValido = Me.ValidaConjunto(contenedor)
                            End If
                            If Not esValido Then
                                Exit For
                            End If
                        End If
                    Next

                    ' seleccionado separates "nothing ticked", which gets its own message, from a
                    ' failed validation, which has already shown its error.
                    If seleccionado Then
                        If esValido Then
                            '----------------------------------------------------
                            'Se crea documento de salida
                            '----------------------------------------------------
                            CreaDocumentoSalida(estadoCalidad, tipoEmbarque, asignarExistencias, armarEmbarque, liberarEmbarque)
                        End If
                    Else
                        Common_Class.DisplayMsg(Me, "Documento de Salida de Pallet/Contenedor", "Seleccionar al menos un pallet/contenedor")
                    End If
                End If
            End If
        End If
    End Sub
End Class
