' Shared groundwork for code that turns output-document lines into picking tasks. Two binary
' searches find a product's position in sorted arrays of product IDs, and that position, stored in
' DatosProducto_struc.Indice, decides whether presentation, weight and volume come from the
' in-memory catalog or from a stock query on ConexionDB. _InciaClasesYTransaccion must run after
' _TransaccionDB is assigned and before _GeneraTarea, because _GeneraTarea writes through the task
' objects it creates. Failures are recorded in _Err and _ErrorStr rather than thrown.
Imports Wms_Configuracion_General
Imports WMS_DB
Public Class Liberacion_class
    Inherits ErrorGenerica_Class

    ''' <summary>
    ''' Carries one product line through the helpers; Indice is read as a position in
    ''' _CatalogoProductos, and a negative value means the product is not in the catalog.
    ''' </summary>
    Protected Structure DatosProducto_struc
        Dim IDBodega As Long
        Dim IDCompania As Long
        Dim IDProducto As String
        Dim IDEstadoCalidad As String
        Dim IDTipoContenedor As Integer
        Dim IDTipoLote As String
        Dim Lote As String
        Dim UnidadXCaja As Double
        Dim CajaXConjunto As Integer
        Dim nConjuntos As Integer
        Dim nCajas As Integer
        Dim nPiezas As Integer
        Dim CantidadConjuntos As Double
        Dim CantidadCajas As Double
        Dim CantidadPiezas As Double
        Dim CantidadTotal As Double
        Dim CantidadXConjunto As Double    'Variable que indica  la cantidad de piezaz de este producto en el conjnto
        Dim PrioridadPasilloCajas As Long
        Dim PrioridadPAsilloPzas As Long
        Dim Peso As Double
        Dim Volumen As Double
        Dim SurtidoInterno As String
        Dim ArmadoEspecifico As String
        Dim IDEstadoTarea As Integer
        Dim IDDocumentoSalida As String
        Dim IDDetalleSalida As Long
        Dim IDSubDetalleSalida As Long
        Dim Indice As Integer
        Dim AplicaSurtidoConsolidado As String
        ''' <summary>
        ''' Sets fields to zero or Nothing; Indice ends at 0, which the lookup helpers read as the
        ''' first catalog entry, so it must be set again before use.
        ''' </summary>
        Sub Iniciliza()
            IDBodega = 0
            IDCompania = 0
            IDProducto = Nothing
            IDEstadoCalidad = Nothing
            IDTipoContenedor = 0
            Lote = Nothing
            UnidadXCaja = 0
            CajaXConjunto = 0
            nConjuntos = 0
            nCajas = 0
            nPiezas = 0
            CantidadConjuntos = 0
            CantidadCajas = 0
            CantidadPiezas = 0
            CantidadTotal = 0
            CantidadXConjunto = 0
            PrioridadPasilloCajas = 0
            PrioridadPAsilloPzas = 0
            Peso = 0
            Volumen = 0
            SurtidoInterno = Nothing
            IDEstadoTarea = 0
            IDDocumentoSalida = Nothing
            IDDetalleSalida = 0
            IDSubDetalleSalida = 0
            AplicaSurtidoConsolidado = Nothing
            Indice = 0
        End Sub
    End Structure
    ''' <summary>
    ''' Entries must be kept in ascending order of IDProducto under String.Compare, or
    ''' _BuscaProducto can miss entries that exist.
    ''' </summary>
    Protected Structure DatosCatalogoProducto_struc
        Dim IDProducto As String

        Dim UnidadXCaja As Double
        Dim CajaXConjunto As Integer

        Dim GeneraMovPiezas As String
        Dim Peso As Double
        Dim Volumen As Double
    End Structure

    Dim _IDUsuario As String
    ''' <summary>
    ''' Left untyped and handed on to Conjunto_Class.Conexion, so stock queries run on this
    ''' connection and not on _TransaccionDB.
    ''' </summary>
    Dim _ConexionDB
    Public Property ConexionDB()
        Get
            Return _ConexionDB
        End Get
        Set(ByVal Value)
            _ConexionDB = Value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property


    'Variables Protegidas de la clase
    Protected _SecuenciaCarga As Long
    ''' <summary>
    ''' Late-bound; only its cmd member is used, and it is shared by the three task classes.
    ''' </summary>
    Protected _TransaccionDB
    Protected _Tarea As Tarea_Class
    Protected _DetalleTareaSurtido As DetalleTareaSurtido_Class
    Protected _DesgloseDetalleTareaSurtido As DesgloseDetalleTareaSurtido_Class

    Protected _CatalogoProductos() As DatosCatalogoProducto_struc
    ''' <summary>
    ''' Like the catalog, it must be sorted ascending for _BuscaProductoSurteEnPC to work.
    ''' </summary>
    Protected _ProductosSurteEnPC() As String

    'Métodos protegidos
    Protected Function _BuscaProductoSurteEnPC(ByVal _IDProducto As String) As Integer

        ' Binary search on trimmed IDs; for example {"A","C","E"} and "E": Med=1 gives "C"<"E" so
        ' Inf=2, then Med=2 matches and 2 is returned. A Nothing or empty array, a miss, or an
        ' exception gives -1.
        Dim lEncontrado As Boolean
        Dim Inf As Integer
        Dim Sup As Integer
        Dim Med As Integer
        Try
            lEncontrado = False
            Inf = 0
            If Not _ProductosSurteEnPC Is Nothing Then
                Sup = _ProductosSurteEnPC.GetUpperBound(0)
                While Inf <= Sup And Not lEncontrado
                    ' Integer division keeps Med a valid index between Inf and Sup.
                    Med = (Inf + Sup) \ 2
                    If String.Compare(Trim(_IDProducto), Trim(_ProductosSurteEnPC(Med))) = 0 Then
                        lEncontrado = True
                    ElseIf String.Compare(Trim(_IDProducto), Trim(_ProductosSurteEnPC(Med))) > 0 Then
                        Inf = Med + 1
                    Else
                        Sup = Med - 1
                    End If
                End While
            End If
            If lEncontrado = False Then
                Med = -1
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            Med = -1
        End Try
        Return Med
    End Function
    Protected Function _BuscaProducto(ByVal _IDProducto As String) As Integer

        ' Same search as _BuscaProductoSurteEnPC, but over the IDProducto of catalog entries; its
        ' result is the value that belongs in Indice.
        Dim lEncontrado As Boolean
        Dim Inf As Integer
        Dim Sup As Integer
        Dim Med As Integer
        Try
            lEncontrado = False
            Inf = 0
            If Not _CatalogoProductos Is Nothing Then
                Sup = _CatalogoProductos.GetUpperBound(0)
                While Inf <= Sup And Not lEncontrado
                    Med = (Inf + Sup) \ 2
                    If String.Compare(Trim(_IDProducto), Trim(_CatalogoProductos(Med).IDProducto)) = 0 Then
                        lEncontrado = True
                    ElseIf String.Compare(Trim(_IDProducto), Trim(_CatalogoProductos(Med).IDProducto)) > 0 Then
                        Inf = Med + 1
                    Else
                        Sup = Med - 1
                    End If
                End While
            End If
            If lEncontrado = False Then
                Med = -1
            End If
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message
            Med = -1
        End Try
        Return Med
    End Function
    Protected Sub _InciaClasesYTransaccion()

        ' New objects on each call, so any state left by an earlier task is discarded.
        _Tarea = New Tarea_Class
        _DetalleTareaSurtido = New DetalleTareaSurtido_Class
        _DesgloseDetalleTareaSurtido = New DesgloseDetalleTareaSurtido_Class

        ' All three use the same command, so their inserts run within whatever transaction that
        ' command carries.
        _Tarea.Comando = _TransaccionDB.cmd
        _DetalleTareaSurtido.Comando = _TransaccionDB.cmd
        _DesgloseDetalleTareaSurtido.Comando = _TransaccionDB.cmd
    End Sub

    ''' <summary>
    ''' Declared without a return type, so the Boolean comes back as Object; it is True only when
    ''' SeleccionaSurtir returns 1, and only then are CajaXConjunto and UnidadXCaja overwritten from
    ''' the row.
    ''' </summary>
    Protected Function _ConsultaArmadoExistencia(ByRef DatosProducto As DatosProducto_struc)

        Dim bDatosExistencia As Conjunto_Class
        Dim dtDatosExistencia As DataTable
        Dim Ren As DataRow
        Dim Encontrado As Boolean
        bDatosExistencia = New Conjunto_Class
        Encontrado = False


        bDatosExistencia.IDBodega = DatosProducto.IDBodega
        bDatosExistencia.IDCompania = DatosProducto.IDCompania
        bDatosExistencia.IDProducto = DatosProducto.IDProducto

        'Consulta el Armado de la Exsitencia, la finalida de realizar esto es obtener el numero de piezas por caja 
        'Ya que si no se tiene caja entonces no sera posible determinar el número de piezas e incluso tampoco las cajas
        bDatosExistencia.IDEstadoCalidad = DatosProducto.IDEstadoCalidad
        ' Lot and lot type go in as search conditions, narrowing the match to the line's own
        ' stock.
        bDatosExistencia.CondicionesBusqueda.Lote = DatosProducto.Lote
        bDatosExistencia.CondicionesBusqueda.IDTipoLote = DatosProducto.IDTipoLote

        bDatosExistencia.IDTipoContenedor = DatosProducto.IDTipoContenedor
        bDatosExistencia.UnidadXCaja = DatosProducto.UnidadXCaja
        bDatosExistencia.CajaXConjunto = DatosProducto.CajaXConjunto

        bDatosExistencia.Conexion = ConexionDB
        ' The table and row are passed unset and are read only after SeleccionaSurtir returns 1.
        If bDatosExistencia.SeleccionaSurtir(Conjunto_Class.OpcionConsultaSurtir.PresentacionProductoExistencia, dtDatosExistencia, Ren) = 1 Then

            Encontrado = True
            DatosProducto.CajaXConjunto = Ren("CajaXConjunto")
            DatosProducto.UnidadXCaja = Ren("UnidadXCaja")
        End If
        Ren = Nothing
        dtDatosExistencia = Nothing
        Return Encontrado

    End Function

    Protected Sub _ConsultaPresentacionProducto(ByRef DatosProducto As DatosProducto_struc)

        ' Catalog products take their presentation from memory; others fall back to the stock
        ' query, whose result is ignored, so an unfound product keeps the values it came with.
        If DatosProducto.Indice >= 0 Then
            DatosProducto.CajaXConjunto = _CatalogoProductos(DatosProducto.Indice).CajaXConjunto
            DatosProducto.UnidadXCaja = _CatalogoProductos(DatosProducto.Indice).UnidadXCaja
        Else
            _ConsultaArmadoExistencia(DatosProducto)
        End If

    End Sub
    Protected Sub _ConsultaDatosProducto(ByRef DatosProducto As DatosProducto_struc)
        ' Products outside the catalog keep whatever Peso and Volumen they already had.
        If DatosProducto.Indice >= 0 Then
            DatosProducto.Peso = _CatalogoProductos(DatosProducto.Indice).Peso
            DatosProducto.Volumen = _CatalogoProductos(DatosProducto.Indice).Volumen
        End If
    End Sub
    ''' <summary>
    ''' Steps run in order: get an ID from the task sequence, add the task, then add its picking
    ''' detail under the same IDTarea. The first failure copies its Err and ErrorStr into this
    ''' object and skips the remaining steps.
    ''' </summary>
    Protected Sub _GeneraTarea(ByRef DatosProducto As DatosProducto_struc)
        Dim SecuenciaTareaBD As Secuencia_Class
        ' The sequence is scoped by warehouse and company, so the task ID comes from that pair's
        ' series.
        SecuenciaTareaBD = New Secuencia_Class(Secuencia_Class.Entidad.SecuenciaTarea)

        SecuenciaTareaBD.IDBodega = DatosProducto.IDBodega
        SecuenciaTareaBD.IDCompania = DatosProducto.IDCompania

        _Tarea.IDTarea = SecuenciaTareaBD.GeneraSecuencia()
        If SecuenciaTareaBD.Err = False Then
            ' The task is stamped with the local time of the moment it is added.
            _Tarea.FechaHora = Now
            _Tarea.Agrega()
            If _Tarea.Err = False Then

                ' The detail must carry the ID just generated to be tied to the task inserted
                ' above.
                _DetalleTareaSurtido.IDTarea = _Tarea.IDTarea
                _DetalleTareaSurtido.Agrega()

                If _DetalleTareaSurtido.Err Then
                    _Err = _DetalleTareaSurtido.Err
                    _ErrorStr = _DetalleTareaSurtido.ErrorStr
                End If
            Else
                _Err = _Tarea.Err
                _ErrorStr = _Tarea.ErrorStr
            End If

        Else
            _Err = SecuenciaTareaBD.Err
            _ErrorStr = SecuenciaTareaBD.ErrorStr
        End If
        SecuenciaTareaBD = Nothing

    End Sub
End Class
