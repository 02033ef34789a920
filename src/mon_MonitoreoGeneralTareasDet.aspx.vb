' Renders one detail grid for a warehouse monitoring view, chosen by a numeric Tipo and scoped to
' a bodega and compañía, all three read from the query string on the first request and kept in
' text boxes. refreshGrid maps Tipo to one of four groups: yard docks, inbound tasks, picking and
' loading, or replenishment. Each group function builds a business object and seeds IDBodega and
' IDCompania. Its Filtro method then adds an optional search value, Selecciona runs the matching
' query, and the function returns a DataSet, a title and error state through ByRef parameters.
' Because later postbacks read the text boxes, Inicializa must run before refreshGrid on the first
' request, and the filter button only rebuilds the grid from those stored values. Permissions are
' checked on every request before any of this runs.
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class mon_MonitoreoGeneralTareasDet
    Inherits System.Web.UI.Page

#Region "Declaraciones"
    ''' <summary>
    ''' Values run from 0 to 23 in declaration order, and the number arrives as the Tipo query
    ''' parameter, e.g. Tipo=12 is TareasPorSurtir, 16 is ConjuntosPorCargar and 23 is
    ''' UbicacionesPorReabasto. refreshGrid sends 0 to 3 to AndenPatio, 4 to 11 to Ingreso, 12 to 19
    ''' to Surtido and 20 to 23 to Reabasto, so inserting a member shifts every later number and
    ''' every link that carries it.
    ''' </summary>
    Private Enum Tipo As Integer
        Carga = 0
        AndenesCarga
        Descarga
        AndenesDescarga
        ConjuntosPorVerificar
        AndenesPorVerificar
        ConjuntosPorUbicar
        AndenesPorUbicar
        ConjuntosPorConfirmar
        UbicacionesPorConfirmar
        ConjuntosPorSubir
        UbicacionesPorSubir
        TareasPorSurtir
        AndenesPorSurtir
        TareasProcesoSurtido
        AndenesProcesoSurtido
        ConjuntosPorCargar
        AndenesPorCargar
        ConjuntosCargados
        AndenesCargados
        TareasPorReabastecer
        UbicacionesPorReabastecer
        TareasReabasto
        UbicacionesPorReabasto
    End Enum
    ''' <summary>
    ''' Starts at 1, so PorVerificarConjunto is 1 and PorSubirUbicacion is 4. Ingreso stores one of
    ''' these in ConjuntoTarea.IDTipoTarea, with each pair of Tipo views sharing a single value.
    ''' </summary>
    Private Enum TipoTarea As Integer
        PorVerificarConjunto = 1
        PorAsignarUbicacion
        PorConfirmarUbicacion
        PorSubirUbicacion
    End Enum
    ''' <summary>
    ''' The order differs from Tipo: Descarga is 1 and Carga is 2. Tipo.Carga (0) is therefore sent
    ''' as IDTipoRecepcion 2, and Tipo.Descarga (2) as 1, because AndenPatio converts by enum name,
    ''' not by number.
    ''' </summary>
    Private Enum TipoRecepcion As Integer
        Descarga = 1
        Carga
    End Enum
#End Region

#Region "Métodos Generales de la Página"
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: el Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        '
        InitializeComponent()
    End Sub
#End Region

#Region "Métodos de Reabasto"
    ''' <summary>
    ''' Adds the optional destination-location filter for the replenishment views. Every case passes
    ''' "IDUbicacionDestino" and ddlBusqueda to ComboBusqueda. The value is applied only when
    ''' txtBusqueda is non-empty, since VB compares a string with Nothing as if it were "", and the
    ''' dropdown's selected value equals that field name. CInt turns "15" into 15 but throws
    ''' InvalidCastException for text such as "A15".
    ''' </summary>
    Private Sub FiltroReabasto(ByVal _DetalleTareaResurtido As DetalleTareaResurtido_Class)
        ' A Tipo outside 20 to 23 matches no case and leaves the object without a search filter.
        Select Case CInt(txtTipo.Text)
            Case Tipo.TareasPorReabastecer
                ComboBusqueda("IDUbicacionDestino", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If txtBusqueda.Text <> Nothing Then
                        If ddlBusqueda.SelectedValue = "IDUbicacionDestino" Then
                            _DetalleTareaResurtido.IDUbicacionDestino = CInt(txtBusqueda.Text)
                        End If
                    End If
                End If
            Case Tipo.UbicacionesPorReabastecer
                ComboBusqueda("IDUbicacionDestino", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDUbicacionDestino" Then
                        _DetalleTareaResurtido.IDUbicacionDestino = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.TareasReabasto
                ComboBusqueda("IDUbicacionDestino", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDUbicacionDestino" Then
                        _DetalleTareaResurtido.IDUbicacionDestino = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.UbicacionesPorReabasto
                ComboBusqueda("IDUbicacionDestino", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDUbicacionDestino" Then
                        _DetalleTareaResurtido.IDUbicacionDestino = CInt(txtBusqueda.Text)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Builds the replenishment query. It returns the DataSet from
    ''' DetalleTareaResurtido_Class.Selecciona, the title through _lbltitulo, and the object's Err
    ''' and ErrorStr through _bError and _sError. If Tipo is not 20 to 23, no query runs, and the
    ''' function returns Nothing with the title left unassigned.
    ''' </summary>
    Private Function Reabasto(ByRef _lbltitulo As String, _
    ByRef _bError As Boolean, ByRef _sError As String) As DataSet
        '
        Dim _DetalleTareaResurtido As New DetalleTareaResurtido_Class
        Dim _ds As DataSet
        '
        _DetalleTareaResurtido.IDBodega = CLng(txtIDBodega.Text)
        _DetalleTareaResurtido.IDCompania = CLng(txtIDCompania.Text)

        '
        FiltroReabasto(_DetalleTareaResurtido)
        '
        Select Case CInt(txtTipo.Text)
            ' Tipo 20 and 22 ask for task-level rows, and 21 and 23 for rows per location, over
            ' the same filtered object.
            Case Tipo.TareasPorReabastecer
                FiltroReabasto(_DetalleTareaResurtido)
                _ds = _DetalleTareaResurtido.Selecciona(DetalleTareaResurtido_Class.TipoConsulta.DetalleTareasReabastecer)
                _lbltitulo = "Actividades en proceso por reabastecer"
            Case Tipo.UbicacionesPorReabastecer
                _ds = _DetalleTareaResurtido.Selecciona(DetalleTareaResurtido_Class.TipoConsulta.DetalleUbicacionesRebastecer)
                _lbltitulo = "Ubicaciones con actividades en proceso por reabastecer"
            Case Tipo.TareasReabasto
                FiltroReabasto(_DetalleTareaResurtido)
                _ds = _DetalleTareaResurtido.Selecciona(DetalleTareaResurtido_Class.TipoConsulta.DetalleTareasEnReabasto)
                _lbltitulo = "Actividades en proceso de reabasto"
            Case Tipo.UbicacionesPorReabasto
                _ds = _DetalleTareaResurtido.Selecciona(DetalleTareaResurtido_Class.TipoConsulta.DetalleUbicacionesEnReabasto)
                _lbltitulo = "Ubicaciones con actividades en proceso de reabasto"
        End Select
        '
        If _DetalleTareaResurtido.Err Then
            _bError = True
            _sError = _DetalleTareaResurtido.ErrorStr
        Else
            _bError = False
            _sError = Nothing
        End If
        _DetalleTareaResurtido = Nothing
        '
        Return _ds
    End Function
#End Region

#Region "Métodos de Surtido"
    ''' <summary>
    ''' Follows the same rules as FiltroReabasto, but the filter goes to one of two objects. The
    ''' four picking views (12 to 15) filter DetalleTareaSurtido_Class by numeric IDAnden. The
    ''' loading views (16 to 19) filter RegistroSurtido_Class: views 16 and 18 by the trimmed
    ''' EtiquetaMaestra text, and views 17 and 19 by numeric IDAnden. Only the object that Surtido
    ''' later queries for that Tipo receives a value.
    ''' </summary>
    Private Sub FiltroSurtido(ByVal _DetalleTareaSurtido As DetalleTareaSurtido_Class, ByVal _RegistroSurtido As RegistroSurtido_Class)
        Select Case CInt(txtTipo.Text)
            Case Tipo.TareasPorSurtir
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _DetalleTareaSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesPorSurtir
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _DetalleTareaSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.TareasProcesoSurtido
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _DetalleTareaSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesProcesoSurtido
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _DetalleTareaSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.ConjuntosPorCargar
                ' EtiquetaMaestra is kept as text and trimmed rather than converted, so "  ABC  "
                ' is stored as "ABC" and no numeric check applies.
                ComboBusqueda("EtiquetaMaestra", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "EtiquetaMaestra" Then
                        _RegistroSurtido.EtiquetaMaestra = txtBusqueda.Text.Trim
                    End If
                End If
            Case Tipo.AndenesPorCargar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _RegistroSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.ConjuntosCargados
                ComboBusqueda("EtiquetaMaestra", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "EtiquetaMaestra" Then
                        _RegistroSurtido.EtiquetaMaestra = txtBusqueda.Text.Trim
                    End If
                End If
            Case Tipo.AndenesCargados
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _RegistroSurtido.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Creates both objects up front because Tipo decides which one runs the query, and both
    ''' receive bodega and compañía so either can serve. Views 12 to 15 query
    ''' DetalleTareaSurtido_Class and 16 to 19 query RegistroSurtido_Class; any other Tipo returns
    ''' Nothing with no title.
    ''' </summary>
    Private Function Surtido(ByRef _lbltitulo As String, _
    ByRef _bError As Boolean, ByRef _sError As String) As DataSet
        '
        Dim _DetalleTareaSurtido As New DetalleTareaSurtido_Class
        Dim _RegistroSurtido As New RegistroSurtido_Class
        Dim _ds As DataSet
        '
        _DetalleTareaSurtido.IDBodega = CLng(txtIDBodega.Text)
        _DetalleTareaSurtido.IDCompania = CLng(txtIDCompania.Text)
        _RegistroSurtido.IDBodega = CLng(txtIDBodega.Text)
        _RegistroSurtido.IDCompania = CLng(txtIDCompania.Text)

        '
        FiltroSurtido(_DetalleTareaSurtido, _RegistroSurtido)
        '
        Select Case CInt(txtTipo.Text)
            Case Tipo.TareasPorSurtir
                _ds = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DetalleTareasPorSurtir)
                _lbltitulo = "Actividades en proceso por surtir"
            Case Tipo.AndenesPorSurtir
                _ds = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DetalleAndenesPorSurtir)
                _lbltitulo = "Andenes con actividades en proceso de surtir"
            Case Tipo.TareasProcesoSurtido
                _ds = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DetalleTareasEnProcesoSurtido)
                _lbltitulo = "Actividades en proceso de surtido"
            Case Tipo.AndenesProcesoSurtido
                _ds = _DetalleTareaSurtido.Selecciona(DetalleTareaSurtido_Class.TipoConsulta.DetalleAndenesEnProcesoSurtido)
                _lbltitulo = "Andenes con actividades en proceso de surtido"
            ' From here the loading views switch to the RegistroSurtido object, which holds the
            ' filter FiltroSurtido set for these cases.
            Case Tipo.ConjuntosPorCargar
                _ds = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleTarMtrasEsperaDeCarga)
                _lbltitulo = "Pallets en proceso por cargar"
            Case Tipo.AndenesPorCargar
                _ds = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleAndenesEsperaDeCarga)
                _lbltitulo = "Andenes con pallets en proceso por cargar"
            Case Tipo.ConjuntosCargados
                _ds = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleTarMtrasCargadas)
                _lbltitulo = "Pallets cargados"
            Case Tipo.AndenesCargados
                _ds = _RegistroSurtido.Selecciona(RegistroSurtido_Class.TipoConsulta.DetalleAndenesCargadas)
                _lbltitulo = "Andenes con pallets cargados"
        End Select
        '
        If _DetalleTareaSurtido.Err Then
            _bError = True
            _sError = _DetalleTareaSurtido.ErrorStr
        ElseIf _RegistroSurtido.Err Then
            _bError = True
            _sError = _RegistroSurtido.ErrorStr
        Else
            _bError = False
            _sError = Nothing
        End If
        _DetalleTareaSurtido = Nothing
        _RegistroSurtido = Nothing
        '
        Return _ds
    End Function
#End Region

#Region "Métodos de Ingreso (Verificarn, Asignar ubicación, Confirmar ubic., Subir a ubic.)"
    ''' <summary>
    ''' Sets the inbound-task filter. The six conjunto and andén views filter ConjuntoTarea by
    ''' IDAnden, while the two location views (9 and 11) filter it by IDUbicacion. A value is used
    ''' only when the dropdown's selection matches the field name passed to ComboBusqueda for that
    ''' view.
    ''' </summary>
    Private Sub FiltroIngreso(ByVal _ConjuntoTarea As ConjuntoTarea_Class)
        Select Case CInt(txtTipo.Text)
            Case Tipo.ConjuntosPorVerificar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesPorVerificar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.ConjuntosPorUbicar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesPorUbicar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.ConjuntosPorConfirmar
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.UbicacionesPorConfirmar
                ComboBusqueda("IDUbicacion", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDUbicacion" Then
                        _ConjuntoTarea.IDUbicacion = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.ConjuntosPorSubir
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _ConjuntoTarea.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.UbicacionesPorSubir
                ComboBusqueda("IDUbicacion", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDUbicacion" Then
                        _ConjuntoTarea.IDUbicacion = CInt(txtBusqueda.Text)
                    End If
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Each pair of views shares one task type and differs only in the query option. For example,
    ''' Tipo 8 sets IDTipoTarea to PorConfirmarUbicacion (3) and asks for ConjuntosEnTipoTarea,
    ''' while Tipo 9 sets the same 3 and asks for UbicacionesEnTipoTarea. IDTipoTarea is always
    ''' assigned before Selecciona, so the object carries it when queried.
    ''' </summary>
    Private Function Ingreso(ByRef _lbltitulo As String, _
    ByRef _bError As Boolean, ByRef _sError As String) As DataSet
        '
        Dim _ConjuntoTarea As New ConjuntoTarea_Class
        Dim _ds As DataSet
        '
        _ConjuntoTarea.IDBodega = CLng(txtIDBodega.Text)
        _ConjuntoTarea.IDCompania = CLng(txtIDCompania.Text)

        '
        FiltroIngreso(_ConjuntoTarea)
        '
        Select Case CInt(txtTipo.Text)
            ' The four conjunto views use ConjuntosEnTipoTarea. The andén views (5, 7) use
            ' AndenesEnTipoTarea, and the location views (9, 11) use UbicacionesEnTipoTarea.
            Case Tipo.ConjuntosPorVerificar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorVerificarConjunto
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.ConjuntosEnTipoTarea)
                _lbltitulo = "Conjuntos en verificación"
            Case Tipo.AndenesPorVerificar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorVerificarConjunto
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.AndenesEnTipoTarea)
                _lbltitulo = "Andenes con conjuntos en verificación"
            Case Tipo.ConjuntosPorUbicar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorAsignarUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.ConjuntosEnTipoTarea)
                _lbltitulo = "Conjuntos por asignación de ubicación"
            Case Tipo.AndenesPorUbicar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorAsignarUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.AndenesEnTipoTarea)
                _lbltitulo = "Andenes con conjuntos por asignación de ubicación"
            Case Tipo.ConjuntosPorConfirmar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorConfirmarUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.ConjuntosEnTipoTarea)
                _lbltitulo = "Conjuntos por confirmar ubicación"
            Case Tipo.UbicacionesPorConfirmar
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorConfirmarUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.UbicacionesEnTipoTarea)
                _lbltitulo = "Ubicaciones con conjuntos por confirmar ubicación"
            Case Tipo.ConjuntosPorSubir
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorSubirUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.ConjuntosEnTipoTarea)
                _lbltitulo = "Conjuntos por subir a ubicación"
            Case Tipo.UbicacionesPorSubir
                _ConjuntoTarea.IDTipoTarea = TipoTarea.PorSubirUbicacion
                _ds = _ConjuntoTarea.Selecciona(ConjuntoTarea_Class.OpcionConsulta.UbicacionesEnTipoTarea)
                _lbltitulo = "Ubicaciones con conjuntos por subir a ubicación"
        End Select
        '
        If _ConjuntoTarea.Err Then
            _bError = True
            _sError = _ConjuntoTarea.ErrorStr
        Else
            _bError = False
            _sError = Nothing
        End If
        _ConjuntoTarea = Nothing
        '
        Return _ds
    End Function
#End Region

#Region "Métodos de Andenes Patio (Carga, Descarga)"
    ''' <summary>
    ''' All four yard-dock views filter RecepcionTransporte_Class by numeric IDAnden under the same
    ''' non-empty and dropdown-match conditions as the other filter methods.
    ''' </summary>
    Private Sub FiltroAndenPatio(ByVal _Recepcion As RecepcionTransporte_Class)
        Select Case CInt(txtTipo.Text)
            Case Tipo.Carga
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _Recepcion.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesCarga
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _Recepcion.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.Descarga
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _Recepcion.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
            Case Tipo.AndenesDescarga
                ComboBusqueda("IDAnden", ddlBusqueda)
                If txtBusqueda.Text <> Nothing Then
                    If ddlBusqueda.SelectedValue = "IDAnden" Then
                        _Recepcion.IDAnden = CInt(txtBusqueda.Text)
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Unit views (0 and 2) use SeleccionaXTipoRecepcion, and dock views (1 and 3) use
    ''' SeleccionaAndenXTipoRecepcion. Carga and Descarga differ only in the IDTipoRecepcion
    ''' assigned before the call.
    ''' </summary>
    Private Function AndenPatio(ByRef _lbltitulo As String, _
    ByRef _bError As Boolean, ByRef _sError As String) As DataSet
        '
        Dim _Recepcion As New RecepcionTransporte_Class
        Dim _ds As DataSet
        '
        _Recepcion.IDBodega = CLng(txtIDBodega.Text)
        _Recepcion.IDCompania = CLng(txtIDCompania.Text)

        '
        FiltroAndenPatio(_Recepcion)
        '
        Select Case CInt(txtTipo.Text)
            Case Tipo.Carga
                ' Tipo.Carga is 0 in the page enum, but the object receives TipoRecepcion.Carga,
                ' which is 2.
                _Recepcion.IDTipoRecepcion = TipoRecepcion.Carga
                _ds = _Recepcion.Selecciona(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXTipoRecepcion)
                _lbltitulo = "Unidades de transporte en proceso de carga"
            Case Tipo.AndenesCarga
                _Recepcion.IDTipoRecepcion = TipoRecepcion.Carga
                _ds = _Recepcion.Selecciona(RecepcionTransporte_Class.OpcionConsulta.SeleccionaAndenXTipoRecepcion)
                _lbltitulo = "Andenes con unidades de transporte en proceso de carga"
            Case Tipo.Descarga
                _Recepcion.IDTipoRecepcion = TipoRecepcion.Descarga
                _ds = _Recepcion.Selecciona(RecepcionTransporte_Class.OpcionConsulta.SeleccionaXTipoRecepcion)
                _lbltitulo = "Unidades de transporte en proceso de descarga"
            Case Tipo.AndenesDescarga
                _Recepcion.IDTipoRecepcion = TipoRecepcion.Descarga
                _ds = _Recepcion.Selecciona(RecepcionTransporte_Class.OpcionConsulta.SeleccionaAndenXTipoRecepcion)
                _lbltitulo = "Andenes con unidades de transporte en proceso de descarga"
        End Select
        '
        If _Recepcion.Err Then
            _bError = True
            _sError = _Recepcion.ErrorStr
        Else
            _bError = False
            _sError = Nothing
        End If
        _Recepcion = Nothing
        '
        Return _ds
    End Function
#End Region

#Region "Métodos Generales de la Página"
    ''' <summary>
    ''' Central refresh, used by the first load and by the filter button. The Tipo range picks the
    ''' group function, which fills pMsg, pError and _Error by reference. If Tipo matches no case,
    ''' _ds and pMsg stay Nothing and pError stays False, so the grid is bound to Nothing and the
    ''' title is cleared.
    ''' </summary>
    Private Sub refreshGrid()
        Dim _ds As DataSet
        Dim pMsg As String
        Dim pError As Boolean
        Dim _Error As String
        '
        Select Case CInt(txtTipo.Text)
            Case Tipo.Carga, Tipo.AndenesCarga, Tipo.Descarga, Tipo.AndenesDescarga
                _ds = AndenPatio(pMsg, pError, _Error)
            Case Tipo.ConjuntosPorVerificar, Tipo.AndenesPorVerificar, Tipo.ConjuntosPorUbicar, Tipo.AndenesPorUbicar, Tipo.ConjuntosPorConfirmar, Tipo.UbicacionesPorConfirmar, Tipo.ConjuntosPorSubir, Tipo.UbicacionesPorSubir
                _ds = Ingreso(pMsg, pError, _Error)
            Case Tipo.TareasPorSurtir, Tipo.AndenesPorSurtir, Tipo.TareasProcesoSurtido, Tipo.AndenesProcesoSurtido, Tipo.ConjuntosPorCargar, Tipo.AndenesPorCargar, Tipo.ConjuntosCargados, Tipo.AndenesCargados
                _ds = Surtido(pMsg, pError, _Error)
            Case Tipo.TareasPorReabastecer, Tipo.UbicacionesPorReabastecer, Tipo.TareasReabasto, Tipo.UbicacionesPorReabasto
                _ds = Reabasto(pMsg, pError, _Error)
        End Select
        ' On error the message goes to Common_Class.DisplayError, and the grid is not rebound, so
        ' it keeps whatever it showed before.
        If pError Then
            Common_Class.DisplayError(Me, _Error, False)
        Else
            DGDatos.DataSource = _ds
            DGDatos.DataBind()
        End If
        ' The title is assigned whether or not the query failed, since the group function sets it
        ' in the same Select that chose the query.
        lblTituloConsulta.Text = pMsg
        ' DataBind has already built the grid items from the rows, so the DataSet is disposed
        ' here. A DataSet is only disposed when a group function returned one.
        If Not (_ds Is Nothing) Then
            _ds.Dispose()
            _ds = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Copies bodega, compañía and Tipo from the query string into text boxes and resolves the
    ''' display names. The text boxes keep their values across postbacks, so later refreshes read
    ''' them instead of the query string. Each ID is written before its readIndex call because that
    ''' call converts the text box just filled. A missing or non-numeric IDBodega or IDCompania
    ''' makes CLng throw.
    ''' </summary>
    Private Sub Inicializa()
        'Asigna parametros
        txtIDBodega.Text = Request.QueryString.Get("IDBodega")
        txtNombreBodega.Text = Bodega_Class.readIndex(CLng(txtIDBodega.Text))
        txtIDCompania.Text = Request.QueryString.Get("IDCompania")
        txtNombreCompania.Text = Compania_Class.readIndex(CLng(txtIDCompania.Text))
        txtTipo.Text = Request.QueryString.Get("Tipo")
    End Sub
    ''' <summary>
    ''' Runs on every request, postbacks included. On a postback it calls EliminaCookie before
    ''' validating. Valida receives the user name, the Session role converted with CInt, and the
    ''' monitoring module, submodule and function identifiers.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim _Seg As New Seguridad_Class

        If Page.IsPostBack Then
            _Seg.EliminaCookie(Me.Page)
        End If


        ' Response.Redirect with a single argument ends the current response, so a failed check
        ' stops the request before Page_Load loads any data.
        If Not _Seg.Valida(User.Identity.Name, CInt(Session("Rol")), Modulo.Monitoreo, SubModulo.MonitoreoGeneral, Func.MonitoreoGeneral) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")

        _Seg = Nothing
    End Sub
    ''' <summary>
    ''' ValidaPermisos runs first, so an unauthorized request is redirected before any query.
    ''' Controls are filled and the grid bound only on the first request. On postbacks nothing is
    ''' reloaded here, and cmdAplicaFiltro_ServerClick calls refreshGrid instead.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Valida permisos
        ValidaPermisos()
        '
        If Not (Page.IsPostBack) Then
            lblUsuario.Text = User.Identity.Name
            'Asigna controles
            Inicializa()
            'Llena Grid
            refreshGrid()
        End If
    End Sub
#End Region

#Region "Métodos del Objeto DataGrid"
    ''' <summary>
    ''' The footer is bound after every data row, so Items.Count already holds the full count at
    ''' this point, e.g. 15 rows show "Registros: 15". Only the first footer cell is written, and
    ''' other item types are left as bound.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case ListItemType.Footer
                e.Item.Cells(0).Text = "Registros: " & DGDatos.Items.Count.ToString
        End Select
    End Sub
#End Region

#Region "Métodos de Búsqueda"
    ''' <summary>
    ''' Re-runs the query with the current search text and dropdown selection. Page_Load has already
    ''' rechecked permissions on this postback, and bodega, compañía and Tipo come from the text
    ''' boxes that Inicializa filled on the first request.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub
#End Region


End Class
