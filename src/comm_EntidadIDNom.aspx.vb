' Shows the rows of one catalogue entity in a pageable, sortable and searchable grid, where the
' entity is named by the "Entidad" query string. On the first request, Page_Load stores that name
' in lblNombreTabla. IniciaCamposGrid then fills the search drop-down, the key-column and
' parent-ID labels and the titles, and refreshGrid queries and binds DGDatos. Every later postback
' builds a fresh, late-bound catalogue object through Clase and rebuilds it from label values,
' which the page keeps across postbacks in view state. The two refreshGrid overloads share the
' sort state held in lblSort and the ViewState entries "CampoOrdena" and "TipoOrdena".
Imports System.Data
Imports System.Web.UI.WebControls
Partial Class comm_EntidadIDNom
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' Maps the entity name in lblNombreTabla to a new catalogue object that handles that entity's
    ''' queries. Names that share a generic implementation get EntidadABC_Class or EntidadC_Class,
    ''' told apart by an Entidad enum member; the other names get their own class. The result is
    ''' typed Object, so every later member access (CampoOrdena, Selecciona, Err, and so on) is
    ''' resolved at run time, and each returned class must expose those members under the same
    ''' names. A name with no Case falls through the Select, and the function returns Nothing; any
    ''' caller that then uses a member of it raises an exception.
    ''' </summary>
    Private Function Clase() As Object
        ' A new instance is made on every call and only lives in a local variable, so no query
        ' state survives between postbacks except what the labels and ViewState hold.
        Select Case lblNombreTabla.Text
            Case "Anden" : Return New Anden_Class
            Case "Area" : Return New Area_Class
            Case "AreaCajon" : Return New AreaCajon_Class
            Case "Bloqueo" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Bloqueo)
            Case "Bodega" : Return New Bodega_Class
            Case "BodegaCompania" : Return New BodegaCompania_Class
            Case "Compania" : Return New Compania_Class
            Case "CondicionIngreso" : Return New EntidadC_Class(EntidadC_Class.Entidad.CondicionIngreso)
            Case "ClaseUnidadTransporte" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseUnidadTransporte)
            Case "CriterioFechaInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.CriterioFechaInventario)
            Case "ClaseDefinicionAlmacenaje" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.ClaseDefinicionAlmacenaje)
            Case "DirectorioArchivo" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.DirectorioArchivo)
            Case "DivisionProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.DivisionProducto)
            Case "DefinicionAlmacenaje" : Return New DefinicionAlmacenaje_Class
            Case "EstadoIngreso" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoIngreso)
            Case "EstadoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUbicacion)
            Case "EstadoArmado" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoArmado)
            Case "EstadoUsuario" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUsuario)
            Case "EstadoEmbarque" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoEmbarque)
            Case "EstadoUnidadTransporte" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUnidadTransporte)
            Case "EstadoAnden" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoAnden)
            Case "EstadoEquipo" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoEquipo)
            Case "EstadoCajon" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoCajon)
            Case "EstadoRegistroSurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoRegistroSurtido)
            Case "EstadoInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoInventario)
            Case "EstadoCita" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoCita)
            Case "Etiqueta" : Return New Etiqueta_Class
            Case "Estacion" : Return New Estacion_Class
            Case "Equipo" : Return New Equipo_Class
            Case "FamiliaProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.FamiliaProducto)
            Case "GrupoUbicacion" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoUbicacion)
            Case "GrupoProducto" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.GrupoProducto)
            Case "Impresora" : Return New Impresora_Class
            Case "LineaVenta" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.LineaVenta)
            Case "LineaTransporte" : Return New LineaTransporte_Class
            Case "Nave" : Return New Nave_Class
            Case "NivelImpresionEtiqueta" : Return New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)
            Case "MotivoCancelacion" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoCancelacion)
            Case "MotivoAjuste" : Return New MotivoAjuste_Class
            Case "MotivoControlCalidad" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.MotivoControlCalidad)
            Case "Prioridad" : Return New Prioridad_Class
            Case "PrioridadReabasto" : Return New PrioridadReabasto_Class
            Case "PrioridadSurtido" : Return New PrioridadSurtido_Class
            Case "PeriodoSecuencia" : Return New PeriodoSecuencia_Class
            Case "PermisoBodega" : Return New PermisoBodega_Class
            Case "RotacionABC" : Return New RotacionABC_Class
            Case "Ruta" : Return New Ruta_Class
            Case "Rol" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Rol)
            Case "Sector" : Return New Sector_Class
            Case "Servidor" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Servidor)
            Case "Sistema" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.Sistema)
            Case "TipoBackOrder" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoBackOrder)
            Case "TipoContenedor" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoContenedor)
            Case "TipoImpresion" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoImpresion)
            Case "TipoIngreso" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoIngreso)
            Case "TipoSalida" : Return New TipoSalida_Class
            Case "TipoEmbarque" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoEmbarque)
            Case "TipoSurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSurtido)
            Case "TipoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoUbicacion)
            Case "TipoProducto" : Return New TipoProducto_Class
            Case "TipoOrigen" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoOrigen)
            Case "TipoReposicion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoReposicion)
            Case "TipoDestino" : Return New EntidadABC_Class(EntidadABC_Class.Entidad.TipoDestino)
            Case "TipoRangoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoRangoUbicacion)
            Case "TipoTransporte" : Return New TipoTransporte_Class
            Case "TipoUsuario" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoUsuario)
            Case "TipoTransaccion" : Return New TipoTransaccion_Class
            Case "TipoAnden" : Return New TipoAnden_Class
            Case "TipoAgrupacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
            Case "TipoCargaCamion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoCargaCamion)
            Case "TipoInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoInventario)
            Case "TipoEtiqueta" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoEtiqueta)
            Case "TipoEtiquetaMaestra" : Return New TipoEtiquetaMaestra_Class
            Case "TipoEmpaque" : Return New TipoEmpaque_Class
            Case "TipoEquipo" : Return New TipoEquipo_Class
            Case "TipoTarea" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoTarea)
            Case "TipoPDF" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoPDF)
            Case "TipoMovimiento" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoMovimiento)
            Case "TipoRecepcion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
            Case "TipoSecuenciaCarga" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)
            Case "TipoProcesoBitacora" : Return New TipoProcesoBitacora_Class
            Case "UsoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.UsoUbicacion)
            Case "UnidadCubicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.UnidadCubicacion)
            Case "UnidadTiempo" : Return New EntidadC_Class(EntidadC_Class.Entidad.UnidadTiempo)
            Case "UnidadMedida" : Return New UnidadMedida_Class
            Case "UsoAnden" : Return New EntidadC_Class(EntidadC_Class.Entidad.UsoAnden)
            Case "UsuarioBodegaCompania" : Return New UsuarioBodegaCompania_Class
            Case "Zona" : Return New Zona_Class
        End Select
    End Function

    ''' <summary>
    ''' Copies the parent keys that scope an entity's rows, taken from the lblID labels filled by
    ''' ObtieneCampo, onto the catalogue object before Selecciona or SeleccionaBusca runs. Entities
    ''' without a Case here get no parent key and are queried unscoped.
    ''' </summary>
    Private Sub ValorID(ByRef _Entidad As Object)
        'IMPLEMENTAR AQUI LAS DISTINTAS COMBINACIONES DE ID PARA CADA ENTIDAD
        Select Case lblNombreTabla.Text
            ' CLng raises an exception when lblID1 is empty or not numeric, so these entities need
            ' an IDBodega in the query string of the first request.
            Case "Anden" : _Entidad.IDBodega = CLng(lblID1.Text)
            Case "Area" : _Entidad.IDBodega = CLng(lblID1.Text)
                ' Comparing a String to Nothing in Visual Basic treats Nothing as an empty string,
                ' so this sets IDNave only when the label has text; a missing IDNave leaves the
                ' property as the class left it.
                If lblID2.Text <> Nothing Then _Entidad.IDNave = CLng(lblID2.Text)
            Case "AreaCajon" : _Entidad.IDBodega = CLng(lblID1.Text)
            ' This key is passed as trimmed text, not through CLng, so an empty label gives an
            ' empty string rather than a conversion exception.
            Case "BodegaCompania" : _Entidad.IDBodega = lblID1.Text.Trim
            Case "Estacion" : _Entidad.IDBodega = CLng(lblID1.Text)
            Case "Impresora" : _Entidad.IDBodega = CLng(lblID1.Text)
            Case "Nave" : _Entidad.IDBodega = CLng(lblID1.Text)
            ' The user key is passed as trimmed text, with no numeric conversion.
            Case "PermisoBodega" : _Entidad.IDUsuario = lblID1.Text.Trim
            ' Sector needs IDBodega, and narrows by IDNave and IDArea only when each label is
            ' non-empty. For example, IDBodega=3 and IDNave=2 without IDArea sets the two
            ' properties and leaves IDArea untouched.
            Case "Sector" : _Entidad.IDBodega = CLng(lblID1.Text)
                If lblID2.Text <> Nothing Then _Entidad.IDNave = CLng(lblID2.Text)
                If lblID3.Text <> Nothing Then _Entidad.IDArea = CLng(lblID3.Text)
            ' An empty label yields 0 through the IIf; otherwise the label text goes to CLng,
            ' which still raises an exception on non-numeric text.
            Case "MotivoAjuste" : _Entidad.IDClaseMotivoAjuste = CLng(IIf(lblID1.Text = Nothing, 0, lblID1.Text))
            ' Both keys are required here: the user goes in lblID1 and the company in lblID2, each
            ' passed as trimmed text.
            Case "UsuarioBodegaCompania" : _Entidad.IDUsuario = lblID1.Text.Trim
                _Entidad.IDCompania = lblID2.Text.Trim
        End Select
    End Sub

    'Este método "refreshGrid" se usa cuando se pulsa alguna opción de paginado o de busqueda (no cuando se cambia de orden)
    Private Sub refreshGrid()
        'Instrucciones para cargar el objeto Clase
        Dim objCatalogo As Object = Clase()
        ' Every refresh from paging or filtering keeps the last column sort (ascending by the key
        ' column until one is chosen), so a column sort chosen earlier is kept when the page or the
        ' search changes. Until then lblSort records the key column so that a following click on the "ID"
        ' header toggles it to descending.
        objCatalogo.CampoOrdena = lblNombreCampo.Text
        ' lblSort is only seeded here while no header sort has been made. After a descending
        ' header click has cleared lblSort, a later page change keeps it empty, so the next click
        ' on that column goes back to ascending.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = CStr(objCatalogo.CampoOrdena)
        objCatalogo.TipoOrdena = "ASC"
        ' The two ViewState entries are written together in refreshGrid(String), so TipoOrdena is
        ' present whenever CampoOrdena is.
        If ViewState("CampoOrdena") IsNot Nothing Then
            objCatalogo.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objCatalogo.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        'Según la entidad, se establece el valor o valores del objeto que funcionarán como ID en el método "Selecciona..."
        ValorID(objCatalogo)
        Dim dstDatos As DataSet
        ' Trim makes a search box holding only spaces count as empty, so it lists every row of the
        ' entity rather than searching for blanks.
        If Trim(txtBusqueda.Text) = Nothing Then
            dstDatos = CType(objCatalogo.Selecciona(True), DataSet)
        Else
            ' ComboSeleccion turns the position chosen in ddlBusqueda into the search field, so it
            ' relies on the same ordering that ComboBusqueda used to fill the list in
            ' IniciaCamposGrid.
            objCatalogo.CampoBusca = objCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            objCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            dstDatos = CType(objCatalogo.SeleccionaBusca(True), DataSet)
        End If
        ' Err and ErrorStr are read from the object after the query. On error the grid is not
        ' rebound, so it keeps the items it already had from view state.
        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, CType(objCatalogo.ErrorStr, String), False)
        Else
            DGDatos.DataSource = dstDatos
            ' One case where binding throws is a CurrentPageIndex past the last page of the new
            ' result. For example, if the user is on page 5 and then filters down to 12 rows with
            ' 10 per page, the catch moves to page 0 and binds again. The second bind is outside
            ' the Try, so a failure there propagates.
            Try
                DGDatos.DataBind()
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        objCatalogo = Nothing
        ' By this point DataBind has already built the grid items, so the DataSet is no longer
        ' needed. The Nothing check covers a select call that returned no DataSet.
        If Not dstDatos Is Nothing Then
            dstDatos.Dispose()
            dstDatos = Nothing
        End If
    End Sub

    'Este método "refreshGrid" se usa cuando se pulsa en el encabezado de una columna para cambiar de orden
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        'Instrucciones para cargar el objeto Clase
        Dim objCatalogo As Object = Clase()
        ' The grid's "ID" sort expression stands for the entity's key column. For example, it
        ' becomes "IDAnden" for Anden or "BC.IDBodega" for BodegaCompania, which lets it match the
        ' value the other overload put in lblSort.
        If _CampoOrdena = "ID" Then _CampoOrdena = lblNombreCampo.Text
        objCatalogo.CampoOrdena = _CampoOrdena
        'Si se pulsó por segunda vez en el campo por el que se está ordenando, entonces se hace descendente
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objCatalogo.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objCatalogo.TipoOrdena = "ASC"
        End If
        ' These values are stored so that the parameterless overload, used for paging and
        ' filtering, keeps this sort instead of falling back to the key column ascending.
        ViewState("CampoOrdena") = objCatalogo.CampoOrdena
        ViewState("TipoOrdena") = objCatalogo.TipoOrdena
        'Según la entidad, se establece el valor o valores del objeto que funcionarán como ID en el método "Selecciona..."
        ValorID(objCatalogo)
        ' From here on, the query, error check, bind and disposal steps are the same as in the
        ' parameterless overload, so a change to one should be made to both.
        Dim dstDatos As DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            dstDatos = CType(objCatalogo.Selecciona(True), DataSet)
        Else
            objCatalogo.CampoBusca = objCatalogo.ComboSeleccion(ddlBusqueda.SelectedIndex, True)
            objCatalogo.ValorBusca = Trim(txtBusqueda.Text)
            dstDatos = CType(objCatalogo.SeleccionaBusca(True), DataSet)
        End If
        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, CType(objCatalogo.ErrorStr, String), False)
        Else
            DGDatos.DataSource = dstDatos
            Try
                DGDatos.DataBind()
            Catch ex As System.Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
            End Try
        End If
        objCatalogo = Nothing
        If Not dstDatos Is Nothing Then
            dstDatos.Dispose()
            dstDatos = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets the heading and sub-heading for the entity in lblNombreTabla. An entity with no Case
    ''' here leaves both labels with whatever text they already had, and this does not affect
    ''' querying.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "Anden"
                lblTitulo.Text = "Selección de andenes"
                lblSubtitulo.Text = "Anden"
            Case "Area"
                lblTitulo.Text = "Selección de areas"
                lblSubtitulo.Text = "Area"
            Case "AreaCajon"
                lblTitulo.Text = "Selección de areas de cajón"
                lblSubtitulo.Text = "AreaCajon"
            Case "Bloqueo"
                lblTitulo.Text = "Selección de bloqueos"
                lblSubtitulo.Text = "Bloqueo"
            Case "Bodega"
                lblTitulo.Text = "Selección de bodegas"
                lblSubtitulo.Text = "Bodega"
            Case "BodegaCompania"
                lblTitulo.Text = "Selección de bodegas de una compañía"
                lblSubtitulo.Text = "Bodega Compañía"
            Case "Compania"
                lblTitulo.Text = "Selección de compañías"
                lblSubtitulo.Text = "Compañía"
            Case "CondicionIngreso"
                lblTitulo.Text = "Selección de condiciones de ingreso"
                lblSubtitulo.Text = "Condición Ingreso"
            Case "ClaseUnidadTransporte"
                lblTitulo.Text = "Selección de clases de unidad de transporte"
                lblSubtitulo.Text = "Clase Unidad Transporte"
            Case "CriterioFechaInventario"
                lblTitulo.Text = "Selección de clases de criterio de fecha de inventario"
                lblSubtitulo.Text = "Criterio Fecha Inventario"
            Case "ClaseDefinicionAlmacenaje"
                lblTitulo.Text = "Selección de clases de definicion de almacenaje"
                lblSubtitulo.Text = "Clase Definición Almacenaje"
            Case "DirectorioArchivo"
                lblTitulo.Text = "Selección de directorios de archivo"
                lblSubtitulo.Text = "Directorio Archivo"
            Case "DivisionProducto"
                lblTitulo.Text = "Selección de divisiones de producto"
                lblSubtitulo.Text = "División Producto"
            Case "DefinicionAlmacenaje"
                lblTitulo.Text = "Selección de definiciones de almacenaje"
                lblSubtitulo.Text = "Definición Almacenaje"
            Case "EstadoIngreso"
                lblTitulo.Text = "Selección de estados de ingreso"
                lblSubtitulo.Text = "Estado Ingreso"
            Case "EstadoUbicacion"
                lblTitulo.Text = "Selección de estados de ubicación"
                lblSubtitulo.Text = "Estado Ubicación"
            Case "EstadoArmado"
                lblTitulo.Text = "Selección de estados de armado"
                lblSubtitulo.Text = "Estado Armado"
            Case "EstadoUsuario"
                lblTitulo.Text = "Selección de estados de usuario"
                lblSubtitulo.Text = "Estado Usuario"
            Case "EstadoEmbarque"
                lblTitulo.Text = "Selección de estados de embarque"
                lblSubtitulo.Text = "Estado Embarque"
            Case "EstadoUnidadTransporte"
                lblTitulo.Text = "Selección de estados de unidad de transporte"
                lblSubtitulo.Text = "Estado Unidad Transporte"
            Case "EstadoAnden"
                lblTitulo.Text = "Selección de estados de andén"
                lblSubtitulo.Text = "Estado Andén"
            Case "EstadoEquipo"
                lblTitulo.Text = "Selección de estados de equipo"
                lblSubtitulo.Text = "Estado Equipo"
            Case "EstadoCajon"
                lblTitulo.Text = "Selección de estados de cajón"
                lblSubtitulo.Text = "Estado Cajón"
            Case "EstadoRegistroSurtido"
                lblTitulo.Text = "Selección de estados de registro surtido"
                lblSubtitulo.Text = "Estado Registro Surtido"
            Case "EstadoInventario"
                lblTitulo.Text = "Selección de estados de inventario"
                lblSubtitulo.Text = "Estado Inventario"
            Case "EstadoCita"
                lblTitulo.Text = "Selección de estados de cita"
                lblSubtitulo.Text = "Estado Cita"
            Case "Etiqueta"
                lblTitulo.Text = "Selección de etiquetas"
                lblSubtitulo.Text = "Etiqueta"
            Case "Estacion"
                lblTitulo.Text = "Selección de estaciones"
                lblSubtitulo.Text = "Estación"
            Case "Equipo"
                lblTitulo.Text = "Selección de equipos"
                lblSubtitulo.Text = "Equipo"
            Case "FamiliaProducto"
                lblTitulo.Text = "Selección de familias de producto"
                lblSubtitulo.Text = "Familia Producto"
            Case "GrupoUbicacion"
                lblTitulo.Text = "Selección de grupos de ubicación"
                lblSubtitulo.Text = "Grupo Ubicación"
            Case "GrupoProducto"
                lblTitulo.Text = "Selección de grupos de producto"
                lblSubtitulo.Text = "Grupo Producto"
            Case "Impresora"
                lblTitulo.Text = "Selección de impresoras"
                lblSubtitulo.Text = "Impresora"
            Case "LineaVenta"
                lblTitulo.Text = "Selección de líneas de venta"
                lblSubtitulo.Text = "Línea Venta"
            Case "LineaTransporte"
                lblTitulo.Text = "Selección de líneas de transporte"
                lblSubtitulo.Text = "Línea Transporte"
            Case "Nave"
                lblTitulo.Text = "Selección de naves"
                lblSubtitulo.Text = "Nave"
            Case "NivelImpresionEtiqueta"
                lblTitulo.Text = "Selección de impresión de etiquetas"
                lblSubtitulo.Text = "Nivel Impresion Etiqueta"
            Case "MotivoCancelacion"
                lblTitulo.Text = "Selección de motivos de cancelación"
                lblSubtitulo.Text = "Motivo Cancelación"
            Case "MotivoAjuste"
                lblTitulo.Text = "Selección de motivos de ajuste"
                lblSubtitulo.Text = "Motivo Ajuste"
            Case "MotivoControlCalidad"
                lblTitulo.Text = "Selección de motivos de control de calidad"
                lblSubtitulo.Text = "Motivo Control Calidad"
            Case "Prioridad"
                lblTitulo.Text = "Selección de prioridades"
                lblSubtitulo.Text = "Prioridad"
            Case "PrioridadReabasto"
                lblTitulo.Text = "Selección de prioridades de reabasto"
                lblSubtitulo.Text = "Prioridad Reabasto"
            Case "PrioridadSurtido"
                lblTitulo.Text = "Selección de prioridades de surtido"
                lblSubtitulo.Text = "Prioridad Surtido"
            Case "PeriodoSecuencia"
                lblTitulo.Text = "Selección de periodo secuencia"
                lblSubtitulo.Text = "Periodo Secuencia"
            Case "PermisoBodega"
                lblTitulo.Text = "Selección de bodegas de un usuario"
                lblSubtitulo.Text = "Permiso Bodega"
            Case "RotacionABC"
                lblTitulo.Text = "Selección de rotaciones ABC"
                lblSubtitulo.Text = "Rotación ABC"
            Case "Ruta"
                lblTitulo.Text = "Selección de rutas"
                lblSubtitulo.Text = "Ruta"
            Case "Rol"
                lblTitulo.Text = "Selección de roles"
                lblSubtitulo.Text = "Rol"
            Case "Sector"
                lblTitulo.Text = "Selección de sectores"
                lblSubtitulo.Text = "Sector"
            Case "Servidor"
                lblTitulo.Text = "Selección de servidores"
                lblSubtitulo.Text = "Servidor"
            Case "Sistema"
                lblTitulo.Text = "Selección de sistemas"
                lblSubtitulo.Text = "Sistema"
            Case "TipoBackOrder"
                lblTitulo.Text = "Selección de tipos de backorder"
                lblSubtitulo.Text = "Tipo BackOrder"
            Case "TipoContenedor"
                lblTitulo.Text = "Selección de tipos de contenedor"
                lblSubtitulo.Text = "Tipo Contenedor"
            Case "TipoImpresion"
                lblTitulo.Text = "Seleccion de tipo de impresion"
                lblSubtitulo.Text = "Tipo Impresion"
            Case "TipoIngreso"
                lblTitulo.Text = "Selección de tipos de ingreso"
                lblSubtitulo.Text = "Tipo Ingreso"
            Case "TipoSalida"
                lblTitulo.Text = "Selección de tipos de salida"
                lblSubtitulo.Text = "Tipo Salida"
            Case "TipoEmbarque"
                lblTitulo.Text = "Selección de tipos de embarque"
                lblSubtitulo.Text = "Tipo Embarque"
            Case "TipoEquipo"
                lblTitulo.Text = "Selección de tipos de equipo"
                lblSubtitulo.Text = "Tipo Equipo"
            Case "TipoSurtido"
                lblTitulo.Text = "Selección de tipos de surtido"
                lblSubtitulo.Text = "Tipo Surtido"
            Case "TipoUbicacion"
                lblTitulo.Text = "Selección de tipos de ubicación"
                lblSubtitulo.Text = "Tipo Ubicación"
            Case "TipoProducto"
                lblTitulo.Text = "Selección de tipos de producto"
                lblSubtitulo.Text = "Tipo Producto"
            Case "TipoOrigen"
                lblTitulo.Text = "Selección de tipos de origen"
                lblSubtitulo.Text = "Tipo Origen"
            Case "TipoDestino"
                lblTitulo.Text = "Selección de tipos de destino"
                lblSubtitulo.Text = "Tipo Destino"
            Case "TipoReposicion"
                lblTitulo.Text = "Selección de tipos de reposición"
                lblSubtitulo.Text = "Tipo Reposición"
            Case "TipoRangoUbicacion"
                lblTitulo.Text = "Selección de tipos de rango ubicación"
                lblSubtitulo.Text = "Tipo Rango Ubicación"
            Case "TipoTransporte"
                lblTitulo.Text = "Selección de tipos de transporte"
                lblSubtitulo.Text = "Tipo Transporte"
            Case "TipoUsuario"
                lblTitulo.Text = "Selección de tipos de usuario"
                lblSubtitulo.Text = "Tipo Usuario"
            Case "TipoTransaccion"
                lblTitulo.Text = "Selección de tipos de transacción"
                lblSubtitulo.Text = "Tipo Transacción"
            Case "TipoAnden"
                lblTitulo.Text = "Selección de tipos de andén"
                lblSubtitulo.Text = "Tipo Anden"
            Case "TipoAgrupacion"
                lblTitulo.Text = "Selección de tipos de agrupación"
                lblSubtitulo.Text = "Tipo Agrupación"
            Case "TipoCargaCamion"
                lblTitulo.Text = "Selección de tipos de Carga de Camión"
                lblSubtitulo.Text = "Tipo CargaCamión"
            Case "TipoInventario"
                lblTitulo.Text = "Selección de tipos de inventario"
                lblSubtitulo.Text = "Tipo Inventario"
            Case "TipoEtiqueta"
                lblTitulo.Text = "Selección de tipos de etiqueta"
                lblSubtitulo.Text = "Tipo Etiqueta"
            Case "TipoEtiquetaMaestra"
                lblTitulo.Text = "Selección de tipos de etiqueta Maestra"
                lblSubtitulo.Text = "Tipo Etiqueta Maestra"
            Case "TipoEmpaque"
                lblTitulo.Text = "Selección de tipos de empaque"
                lblSubtitulo.Text = "Tipo Empaque"
            Case "TipoTarea"
                lblTitulo.Text = "Selección de tipos de tarea"
                lblSubtitulo.Text = "Tipo Tarea"
            Case "TipoPDF"
                lblTitulo.Text = "Selección de tipos de PDF"
                lblSubtitulo.Text = "Tipo PDF"
            Case "TipoMovimiento"
                lblTitulo.Text = "Selección de tipos de movimiento"
                lblSubtitulo.Text = "Tipo Movimiento"
            Case "TipoRecepcion"
                lblTitulo.Text = "Selección de tipos de recepción"
                lblSubtitulo.Text = "Tipo Recepción"
            Case "TipoSecuenciaCarga"
                lblTitulo.Text = "Selección de tipos de secuencia de carga"
                lblSubtitulo.Text = "Tipo Secuencia Carga"
            Case "TipoProcesoBitacora"
                lblTitulo.Text = "Selección de tipos de proceso de bitácora"
                lblSubtitulo.Text = "Tipo Proceso Bitácora"
            Case "UsoUbicacion"
                lblTitulo.Text = "Selección de usos de ubicación"
                lblSubtitulo.Text = "Uso Ubicación"
            Case "UnidadCubicacion"
                lblTitulo.Text = "Selección de unidades de cubicación"
                lblSubtitulo.Text = "Unidad Cubicación"
            Case "UnidadTiempo"
                lblTitulo.Text = "Selección de unidades de tiempo"
                lblSubtitulo.Text = "Unidad Tiempo"
            Case "UnidadMedida"
                lblTitulo.Text = "Selección de unidades de medida"
                lblSubtitulo.Text = "Unidad Medida"
            Case "UsoAnden"
                lblTitulo.Text = "Selección de usos de anden"
                lblSubtitulo.Text = "Uso Anden"
            Case "UsuarioBodegaCompania"
                lblTitulo.Text = "Selección de bodegas de un usuario de una compañía"
                lblSubtitulo.Text = "Usuario Bodega Compañía"
            Case "Zona"
                lblTitulo.Text = "Selección de zonas"
                lblSubtitulo.Text = "Zona"
        End Select
    End Sub

    'Determina qué campo de la tabla será el que se muestre en pantalla (columna de CatComm_EntidadIDNom)
    Private Sub ObtieneCampo()
        ' Sets lblNombreCampo to the entity's key column; refreshGrid uses it as the default sort
        ' and as the target of the "ID" sort expression. Entities scoped by a parent also copy
        ' those parent keys from the query string into lblID1 to lblID3. This runs only on the
        ' first request, and the labels keep the values in view state for later postbacks, when
        ' the query string is no longer read. A query-string key that is absent gives Nothing,
        ' which leaves the label empty.
        Select Case lblNombreTabla.Text
            Case "Anden" : lblNombreCampo.Text = "IDAnden" : lblID1.Text = Page.Request.QueryString.Get("IDBodega")
            Case "Area" : lblNombreCampo.Text = "IDArea" : lblID1.Text = Page.Request.QueryString.Get("IDBodega") : lblID2.Text = Page.Request.QueryString.Get("IDNave")
            Case "AreaCajon" : lblNombreCampo.Text = "IDAreaCajon" : lblID1.Text = Page.Request.QueryString.Get("IDBodega")
            Case "Bloqueo" : lblNombreCampo.Text = "IDBloqueo"
            Case "Bodega" : lblNombreCampo.Text = "IDBodega"
            ' The key column here has a table prefix ("BC."), and it is passed unchanged as
            ' CampoOrdena. It is also what a click on the ID header resolves to.
            Case "BodegaCompania" : lblNombreCampo.Text = "BC.IDBodega" : lblID1.Text = Page.Request.QueryString.Get("IDBodega")
            Case "Compania" : lblNombreCampo.Text = "IDCompania"
            Case "CondicionIngreso" : lblNombreCampo.Text = "IDCondicionIngreso"
            Case "ClaseUnidadTransporte" : lblNombreCampo.Text = "IDClaseUnidadTransporte"
            Case "CriterioFechaInventario" : lblNombreCampo.Text = "IDCriterioFechaInventario"
            Case "ClaseDefinicionAlmacenaje" : lblNombreCampo.Text = "IDClaseDefinicionAlmacenaje"
            Case "DirectorioArchivo" : lblNombreCampo.Text = "IDDirectorioArchivo"
            Case "DivisionProducto" : lblNombreCampo.Text = "IDDivisionProducto"
            Case "DefinicionAlmacenaje" : lblNombreCampo.Text = "IDDefinicionAlmacenaje"
            Case "EstadoIngreso" : lblNombreCampo.Text = "IDEstadoIngreso"
            Case "EstadoUbicacion" : lblNombreCampo.Text = "IDEstadoUbicacion"
            Case "EstadoArmado" : lblNombreCampo.Text = "IDEstadoArmado"
            Case "EstadoUsuario" : lblNombreCampo.Text = "IDEstadoUsuario"
            Case "EstadoEmbarque" : lblNombreCampo.Text = "IDEstadoEmbarque"
            Case "EstadoUnidadTransporte" : lblNombreCampo.Text = "IDEstadoUnidadTransporte"
            Case "EstadoAnden" : lblNombreCampo.Text = "IDEstadoAnden"
            Case "EstadoEquipo" : lblNombreCampo.Text = "IDEstadoEquipo"
            Case "EstadoCajon" : lblNombreCampo.Text = "IDEstadoCajon"
            Case "EstadoRegistroSurtido" : lblNombreCampo.Text = "IDEstadoRegistroSurtido"
            Case "EstadoInventario" : lblNombreCampo.Text = "IDEstadoInventario"
            Case "EstadoCita" : lblNombreCampo.Text = "IDEstadoCita"
            Case "Etiqueta" : lblNombreCampo.Text = "IDEtiqueta"
            Case "Estacion" : lblID1.Text = Page.Request.QueryString.Get("IDBodega") : lblNombreCampo.Text = "IDEstacion"
            Case "Equipo" : lblNombreCampo.Text = "IDEquipo"
            Case "FamiliaProducto" : lblNombreCampo.Text = "IDFamiliaProducto"
            Case "GrupoUbicacion" : lblNombreCampo.Text = "IDGrupoUbicacion"
            Case "GrupoProducto" : lblNombreCampo.Text = "IDGrupoProducto"
            Case "Impresora" : lblID1.Text = Page.Request.QueryString.Get("IDBodega") : lblNombreCampo.Text = "IDImpresora"
            Case "LineaVenta" : lblNombreCampo.Text = "IDLineaVenta"
            Case "LineaTransporte" : lblNombreCampo.Text = "IDLineaTransporte"
            Case "Nave" : lblNombreCampo.Text = "IDNave" : lblID1.Text = Page.Request.QueryString.Get("IDBodega")
            Case "NivelImpresionEtiqueta" : lblNombreCampo.Text = "IDNivelImpresion"
            Case "MotivoCancelacion" : lblNombreCampo.Text = "IDMotivoCancelacion"
            ' For MotivoAjuste the key column and the parent key are set in the opposite order to
            ' most cases; the two assignments are independent, so the order has no effect.
            Case "MotivoAjuste" : lblID1.Text = Page.Request.QueryString.Get("IDClaseMotivoAjuste")
                lblNombreCampo.Text = "IDMotivoAjuste"
            Case "MotivoControlCalidad" : lblNombreCampo.Text = "IDMotivoControlCalidad"
            Case "Prioridad" : lblNombreCampo.Text = "IDPrioridad"
            Case "PrioridadReabasto" : lblNombreCampo.Text = "IDPrioridadReabasto"
            Case "PrioridadSurtido" : lblNombreCampo.Text = "IDPrioridadSurtido"
            Case "PeriodoSecuencia" : lblNombreCampo.Text = "IDPeriodoSecuencia"
            ' PermisoBodega is scoped by user rather than by warehouse: lblID1 receives IDUsuario,
            ' and ValorID passes it on as text.
            Case "PermisoBodega" : lblNombreCampo.Text = "PB.IDBodega"
                lblID1.Text = Page.Request.QueryString.Get("IDUsuario")
            Case "RotacionABC" : lblNombreCampo.Text = "IDRotacionABC"
            Case "Ruta" : lblNombreCampo.Text = "IDRuta"
            Case "Rol" : lblNombreCampo.Text = "IDRol"
            ' Sector reads three parent keys; IDNave and IDArea may be absent, and ValorID then
            ' skips them.
            Case "Sector" : lblNombreCampo.Text = "IDSector" : lblID1.Text = Page.Request.QueryString.Get("IDBodega")
                lblID2.Text = Page.Request.QueryString.Get("IDNave") : lblID3.Text = Page.Request.QueryString.Get("IDArea")
            Case "Servidor" : lblNombreCampo.Text = "IDServidor"
            Case "Sistema" : lblNombreCampo.Text = "IDSistema"
            Case "TipoBackOrder" : lblNombreCampo.Text = "IDTipoBackOrder"
            Case "TipoContenedor" : lblNombreCampo.Text = "IDTipoContenedor"
            Case "TipoImpresion" : lblNombreCampo.Text = "IDTipoImpresion"
            Case "TipoIngreso" : lblNombreCampo.Text = "IDTipoIngreso"
            Case "TipoSalida" : lblNombreCampo.Text = "IDTipoSalida"
            Case "TipoEmbarque" : lblNombreCampo.Text = "IDTipoEmbarque"
            Case "TipoSurtido" : lblNombreCampo.Text = "IDTipoSurtido"
            Case "TipoUbicacion" : lblNombreCampo.Text = "IDTipoUbicacion"
            Case "TipoProducto" : lblNombreCampo.Text = "IDTipoProducto"
            Case "TipoOrigen" : lblNombreCampo.Text = "IDTipoOrigen"
            Case "TipoDestino" : lblNombreCampo.Text = "IDTipoDestino"
            Case "TipoReposicion" : lblNombreCampo.Text = "IDTipoReposicion"
            Case "TipoRangoUbicacion" : lblNombreCampo.Text = "IDTipoRangoUbicacion"
            Case "TipoTransporte" : lblNombreCampo.Text = "IDTipoTransporte"
            Case "TipoUsuario" : lblNombreCampo.Text = "IDTipoUsuario"
            Case "TipoTransaccion" : lblNombreCampo.Text = "IDTipoTransaccion"
            Case "TipoAnden" : lblNombreCampo.Text = "IDTipoAnden"
            Case "TipoAgrupacion" : lblNombreCampo.Text = "IDTipoAgrupacion"
            Case "TipoCargaCamion" : lblNombreCampo.Text = "IDTipoCargaCamion"
            Case "TipoInventario" : lblNombreCampo.Text = "IDTipoInventario"
            Case "TipoEtiqueta" : lblNombreCampo.Text = "IDTipoEtiqueta"
            Case "TipoEtiquetaMaestra" : lblNombreCampo.Text = "IDTipoEtiquetaMaestra"
            Case "TipoEmpaque" : lblNombreCampo.Text = "IDTipoEmpaque"
            Case "TipoEquipo" : lblNombreCampo.Text = "IDTipoEquipo"
            Case "TipoTarea" : lblNombreCampo.Text = "IDTipoTarea"
            Case "TipoPDF" : lblNombreCampo.Text = "IDTipoPDF"
            Case "TipoMovimiento" : lblNombreCampo.Text = "IDTipoMovimiento"
            Case "TipoRecepcion" : lblNombreCampo.Text = "IDTipoRecepcion"
            Case "TipoSecuenciaCarga" : lblNombreCampo.Text = "IDTipoSecuenciaCarga"
            Case "TipoProcesoBitacora" : lblNombreCampo.Text = "IDTipoProcesoBitacora"
            Case "UsoUbicacion" : lblNombreCampo.Text = "IDUsoUbicacion"
            Case "UnidadCubicacion" : lblNombreCampo.Text = "IDUnidadCubicacion"
            Case "UnidadTiempo" : lblNombreCampo.Text = "IDUnidadTiempo"
            Case "UnidadMedida" : lblNombreCampo.Text = "IDUnidadMedida"
            Case "UsoAnden" : lblNombreCampo.Text = "IDUsoAnden"
            ' UsuarioBodegaCompania needs both IDUsuario and IDCompania, in lblID1 and lblID2
            ' respectively, matching the two assignments in ValorID.
            Case "UsuarioBodegaCompania" : lblNombreCampo.Text = "UBC.IDBodega"
                lblID1.Text = Page.Request.QueryString.Get("IDUsuario")
                lblID2.Text = Page.Request.QueryString.Get("IDCompania")
            Case "Zona" : lblNombreCampo.Text = "IDZona"
        End Select
    End Sub

    ''' <summary>
    ''' Prepares the page for the selected entity. ComboBusqueda fills the search drop-down whose
    ''' positions ComboSeleccion later resolves, ObtieneCampo fills the key-column and parent-ID
    ''' labels, and ObtieneTitulo sets the headings. Only the drop-down fill uses the catalogue
    ''' object, so the Err check after it reports only that step.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objCatalogo As Object = Clase()
        objCatalogo.ComboBusqueda(ddlBusqueda, True)
        ObtieneCampo()
        ObtieneTitulo()
        If objCatalogo.Err Then
            Common_Class.DisplayError(Me, CType(objCatalogo.ErrorStr, String), False)
        End If
        objCatalogo = Nothing
    End Sub

    ''' <summary>
    ''' Runs before Load; InitializeComponent has an empty body, so this adds nothing to page setup.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: El Diseñador de Web Forms requiere esta llamada de método
        'No la modifique con el editor de código.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' On the first request this reads the entity name and then prepares and fills the grid.
    ''' Postbacks skip this block, because the labels, the drop-down and the grid keep their state
    ''' in view state and the event handlers below refresh the grid.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        If Not Page.IsPostBack Then
            'Aquí se obtiene la ENTIDAD que se va a consultar
            lblNombreTabla.Text = Page.Request.QueryString.Get("Entidad")
            txtNombreTabla.Text = lblNombreTabla.Text
            ' IniciaCamposGrid has to run before refreshGrid, because refreshGrid reads
            ' lblNombreCampo and the lblID labels that ObtieneCampo fills.
            IniciaCamposGrid()
            'Metodo que realiza el llenado del grid (selección de datos)
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the query with the current search text and drop-down choice, and keeps any header
    ''' sort chosen earlier. The page index is not reset; if it is past the end of the filtered
    ''' result, the catch around DataBind falls back to the first page.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        refreshGrid()
    End Sub

    ''' <summary>
    ''' e.SortExpression is the column's sort expression; refreshGrid(String) maps "ID" to the key
    ''' column and toggles the direction on a repeated click.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        'Aquí se obtiene el valor de la columna por la cual se desea ordenar la información
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new page index has to be stored before refreshGrid, because DataBind uses
    ''' CurrentPageIndex to choose which slice of the DataSet to show.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        'Si se da clic en el botón por alguna página en especifico, se vuelve a hacer la selección en el grid
        refreshGrid()
    End Sub

    ''' <summary>
    ''' With search text present, paging is turned off so that every match appears at once; clearing
    ''' the box, or leaving only spaces, turns paging back on.
    ''' </summary>
    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

End Class
