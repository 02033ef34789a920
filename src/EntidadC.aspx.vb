''' <summary>
''' Lists one of a fixed set of catalog tables in the DGDatos grid, with search, column sorting and
''' optional paging. The catalog is chosen by the Entidad query-string value. Every request first
''' goes through ValidaPermisos. On the first request Page_Load copies the catalog name into
''' lblNombreTabla, IniciaCamposGrid prepares the search dropdown, key column, titles and paging,
''' and refreshGrid loads and binds the rows. Clase builds a fresh EntidadC_Class from
''' lblNombreTabla for each operation, so between postbacks state lives only in label texts, which
''' Web Forms keeps in view state, and in the CampoOrdena and TipoOrdena view-state entries. The
''' filter, sort, page and paging-checkbox handlers each end by calling one of the two refreshGrid
''' overloads.
''' </summary>
Public Class EntidadC
    Inherits System.Web.UI.Page

#Region " Código generado por el Diseñador de Web Forms "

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
    ''' Maps the catalog name in lblNombreTabla to the matching EntidadC_Class.Entidad value and
    ''' returns a new data object for it. The result is typed Object, so callers reach CampoOrdena,
    ''' Selecciona, Err and the other members through late binding. A name that is not listed falls
    ''' through the Select Case, and the function returns Nothing. A new catalog needs the same name
    ''' added here, in ObtieneTitulo, in ObtieneCampo and in ValidaPermisos.
    ''' </summary>
    Private Function Clase() As Object
        Select Case lblNombreTabla.Text
            Case "ClaseMotivoAjuste" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseMotivoAjuste)
            Case "ClasePeriodoSecuencia" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClasePeriodoSecuencia)
            Case "ClaseTipoAnden" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseTipoAnden)
            Case "ClaseTipoProducto" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseTipoProducto)
            Case "ClaseTipoTransaccion" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseTipoTransaccion)
            Case "ClaseTipoTransporte" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseTipoTransporte)
            Case "ClaseUnidadTransporte" : Return New EntidadC_Class(EntidadC_Class.Entidad.ClaseUnidadTransporte)
            Case "CondicionIngreso" : Return New EntidadC_Class(EntidadC_Class.Entidad.CondicionIngreso)
            Case "CriterioFechaInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.CriterioFechaInventario)
            Case "EstadoAnden" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoAnden)
            Case "EstadoArmado" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoArmado)
            Case "EstadoAsignacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoAsignacion)
            Case "EstadoCajon" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoCajon)
            Case "EstadoCarga" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoCarga)
            Case "EstadoCita" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoCita)
            Case "EstadoEmbarque" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoEmbarque)
            Case "EstadoEmpaque" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoEmpaque)
            Case "EstadoEquipo" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoEquipo)
            Case "EstadoIngreso" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoIngreso)
            Case "EstadoInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoInventario)
            Case "EstadoOperacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoOperacion)
            Case "EstadoPresurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoPresurtido)
            Case "EstadoRegistroSurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoRegistroSurtido)
            Case "EstadoRecepcion" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoRecepcion)
            Case "EstadoSeguridad" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoSeguridad)
            Case "EstadoSurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoSurtido)
            Case "EstadoTarea" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoTarea)
            Case "EstadoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUbicacion)
            Case "EstadoUnidadTransporte" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUnidadTransporte)
            Case "EstadoUsuario" : Return New EntidadC_Class(EntidadC_Class.Entidad.EstadoUsuario)
            Case "NivelImpresionEtiqueta" : Return New EntidadC_Class(EntidadC_Class.Entidad.NivelImpresionEtiqueta)
            Case "Procedencia" : Return New EntidadC_Class(EntidadC_Class.Entidad.Procedencia)
            Case "TipoAgrupacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoAgrupacion)
            Case "TipoCargaCamion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoCargaCamion)
            Case "TipoEmbarque" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoEmbarque)
            Case "TipoCubicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoCubicacion)
            Case "TipoBackOrder" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoBackOrder)
            Case "TipoInventario" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoInventario)
            Case "TipoMovimiento" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoMovimiento)
            Case "TipoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoUbicacion)
            Case "TipoSurtido" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSurtido)
            Case "TipoCapacidadEquipo" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoCapacidadEquipo)
            Case "TipoTarea" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoTarea)
            Case "TipoSecuenciaCarga" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaCarga)
            Case "TipoRecepcion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoRecepcion)
            Case "TipoReposicion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoReposicion)
            Case "TipoRangoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoRangoUbicacion)
            Case "TipoUsuario" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoUsuario)
            Case "TipoEtiqueta" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoEtiqueta)
            Case "TipoSecuencia" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuencia)
            Case "TipoSecuenciaB" : Return New EntidadC_Class(EntidadC_Class.Entidad.TipoSecuenciaB)
            Case "UnidadCubicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.UnidadCubicacion)
            Case "UnidadTiempo" : Return New EntidadC_Class(EntidadC_Class.Entidad.UnidadTiempo)
            Case "UsoAnden" : Return New EntidadC_Class(EntidadC_Class.Entidad.UsoAnden)
            Case "UsoUbicacion" : Return New EntidadC_Class(EntidadC_Class.Entidad.UsoUbicacion)
        End Select
    End Function

    ''' <summary>
    ''' Every plain refresh, including paging, filtering and toggling paging, keeps the last column
    ''' sort (ascending by the catalog's key column until one is chosen).
    ''' </summary>
    Private Sub refreshGrid()
        ' Declared as Object so it can hold whatever Clase returns; member lookups are resolved at
        ' run time.
        Dim objEntidadC As Object
        objEntidadC = Clase()
        '****Agregado para controlar el sorting ********
        '------------------------------------------------
        objEntidadC.CampoOrdena = lblNombreCampo.Text
        ' With no sort saved yet, lblSort is primed with the key column, so the sorting overload
        ' treats the key as already ascending. For example, with key IDEstadoAnden, a first click
        ' on the ID header finds lblSort equal to IDEstadoAnden and switches to DESC.
        If ViewState("CampoOrdena") Is Nothing Then lblSort.Text = objEntidadC.CampoOrdena
        objEntidadC.TipoOrdena = "ASC"
        ' A saved sort replaces the key-column defaults set just above. These ViewState entries
        ' exist only after a header click has gone through refreshGrid(_CampoOrdena).
        If ViewState("CampoOrdena") IsNot Nothing Then
            objEntidadC.CampoOrdena = CStr(ViewState("CampoOrdena"))
            objEntidadC.TipoOrdena = CStr(ViewState("TipoOrdena"))
        End If
        '------------------------------------------------
        Dim dsCampos As Data.DataSet
        ' Trim of a blank or whitespace-only box gives an empty string, which VB compares as equal
        ' to Nothing, so such text loads the whole catalog through Selecciona.
        If Trim(txtBusqueda.Text) = Nothing Then
            dsCampos = objEntidadC.Selecciona(True)
        Else
            ' SelectedIndex indexes ComboSeleccion directly. The dropdown must therefore keep the
            ' order ComboBusqueda gave it in IniciaCamposGrid.
            objEntidadC.CampoBusca = objEntidadC.ComboSeleccion(ddlBusqueda.SelectedIndex)
            ' The text is trimmed before use, so leading or trailing spaces typed in the box never
            ' reach the search.
            objEntidadC.ValorBusca = Trim(txtBusqueda.Text)
            dsCampos = objEntidadC.SeleccionaBusca(True)
        End If
        ' On a data error the message is shown and the method returns before DataSource is set.
        ' The grid is then not rebound, and no pagination setting is passed on.
        If objEntidadC.Err Then
            Common_Class.DisplayError(Me, objEntidadC.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = dsCampos
        ' The inner Try retries once from page 0. Binding with paging on throws when
        ' CurrentPageIndex lies beyond the new page count, for example when page 4 was showing and
        ' a filter leaves only one page of rows.
        Try
            Try
                ' The checkbox is re-enabled before every bind; Common_Class.RevisaTamanoGrid then
                ' receives it together with the freshly bound grid.
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                ' Page 0 exists for any row count, so the second bind does not meet the page-index
                ' problem again.
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try
        Finally
            ' The Finally block runs even if the retry also throws, and the exception still
            ' propagates afterwards. With rows shown, the checkbox state is reported to
            ' Common_Class.EscribePaginacion with the user and page path. With no rows, the grid
            ' is rebound to Nothing so no stale rows remain.
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        objEntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Handles a header click. It maps the generic ID sort expression to the catalog's key column,
    ''' toggles the direction against lblSort and saves the result in ViewState. It then loads and
    ''' binds the same way refreshGrid() does.
    ''' </summary>
    Private Sub refreshGrid(ByVal _CampoOrdena As String)
        Dim objEntidadC As Object
        objEntidadC = Clase()
        '****Agregado para controlar el sorting ********
        '-----------------------------------------------
        If _CampoOrdena = "ID" Then _CampoOrdena = lblNombreCampo.Text
        objEntidadC.CampoOrdena = _CampoOrdena
        ' lblSort holds the column that is currently ascending, or nothing after a switch to
        ' descending. Trace for a column A: first click, A differs from lblSort, so ASC and
        ' lblSort becomes A. Second click, A matches, so DESC and lblSort is cleared. Third click,
        ' ASC again.
        If _CampoOrdena = lblSort.Text Then
            lblSort.Text = Nothing
            objEntidadC.TipoOrdena = "DESC"
        Else
            lblSort.Text = _CampoOrdena
            objEntidadC.TipoOrdena = "ASC"
        End If
        ' Both entries are always written together; the plain overload reads TipoOrdena only when
        ' CampoOrdena is present.
        ViewState("CampoOrdena") = objEntidadC.CampoOrdena
        ViewState("TipoOrdena") = objEntidadC.TipoOrdena
        '---------------------------------------------------
        Dim dsCampos As Data.DataSet
        If Trim(txtBusqueda.Text) = Nothing Then
            dsCampos = objEntidadC.Selecciona(True)
        Else
            objEntidadC.CampoBusca = objEntidadC.ComboSeleccion(ddlBusqueda.SelectedIndex)
            objEntidadC.ValorBusca = Trim(txtBusqueda.Text)
            dsCampos = objEntidadC.SeleccionaBusca(True)
        End If
        If objEntidadC.Err Then
            Common_Class.DisplayError(Me, objEntidadC.ErrorStr, False)
            Exit Sub
        End If
        DGDatos.DataSource = dsCampos
        ' The bind, page-0 retry and empty-grid cleanup match refreshGrid() line for line; a
        ' change to one body must be made to the other.
        Try
            Try
                chkPaginacion.Enabled = True
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            Catch ex As Exception
                DGDatos.CurrentPageIndex = 0
                DGDatos.DataBind()
                Common_Class.RevisaTamanoGrid(chkPaginacion, Common_Class.TipoPaginacionMinima.PaginacionMinima1, DGDatos)
            End Try
        Finally
            If DGDatos.Items.Count > 0 Then
                Common_Class.EscribePaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion.Checked, Nothing)
            Else
                DGDatos.DataSource = Nothing
                DGDatos.DataBind()
            End If
        End Try
        objEntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Sets the page title and subtitle for the catalog in lblNombreTabla. A name that is not
    ''' listed leaves both labels unchanged.
    ''' </summary>
    Private Sub ObtieneTitulo()
        Select Case lblNombreTabla.Text
            Case "ClaseMotivoAjuste"
                lblTitulo.Text = "Clases de motivos de ajustes"
                lblSubtitulo.Text = "Clase Motivo Ajuste"
            Case "ClasePeriodoSecuencia"
                lblTitulo.Text = "Clases de periodos de secuencia"
                lblSubtitulo.Text = "Clase Periodo Secuencia"
            Case "ClaseTipoAnden"
                lblTitulo.Text = "Clase de tipos de anden"
                lblSubtitulo.Text = "Clase Tipo Anden"
            Case "ClaseTipoProducto"
                lblTitulo.Text = "Clase de tipos de productos"
                lblSubtitulo.Text = "Clase Tipo Producto"
            Case "ClaseTipoTransaccion"
                lblTitulo.Text = "Clase de tipos de transacción"
                lblSubtitulo.Text = "Clase Tipo Transacción"
            Case "ClaseTipoTransporte"
                lblTitulo.Text = "Clase de tipos de transporte"
                lblSubtitulo.Text = "Clase Tipo Transporte"
            Case "ClaseUnidadTransporte"
                lblTitulo.Text = "Clases de unidades de transporte"
                lblSubtitulo.Text = "Clase Unidad Transporte"
            Case "CondicionIngreso"
                lblTitulo.Text = "Condiciones de ingreso"
                lblSubtitulo.Text = "Condicion Ingreso"
            Case "CriterioFechaInventario"
                lblTitulo.Text = "Criterio de fecha para inventario"
                lblSubtitulo.Text = "Criterio Fecha Inventario"
            Case "EstadoAnden"
                lblTitulo.Text = "Estados de anden"
                lblSubtitulo.Text = "Estado Anden"
            Case "EstadoArmado"
                lblTitulo.Text = "Estados de armado"
                lblSubtitulo.Text = "Estado Armado"
            Case "EstadoAsignacion"
                lblTitulo.Text = "Estados de asignación"
                lblSubtitulo.Text = "Estado Asignación"
            Case "EstadoCajon"
                lblTitulo.Text = "Estados de cajones"
                lblSubtitulo.Text = "Estado Cajón"
            Case "EstadoCarga"
                lblTitulo.Text = "Estados de carga"
                lblSubtitulo.Text = "Estado Carga"
            Case "EstadoCita"
                lblTitulo.Text = "Estados de citas"
                lblSubtitulo.Text = "Estado Cita"
            Case "EstadoEmbarque"
                lblTitulo.Text = "Estados de embarque"
                lblSubtitulo.Text = "Estado Embarque"
            Case "EstadoEmpaque"
                lblTitulo.Text = "Estados de empaque"
                lblSubtitulo.Text = "Estado Empaque"
            Case "EstadoEquipo"
                lblTitulo.Text = "Estados de equipos"
                lblSubtitulo.Text = "Estado Equipo"
            Case "EstadoIngreso"
                lblTitulo.Text = "Estados de ingresos"
                lblSubtitulo.Text = "Estado Ingreso"
            Case "EstadoInventario"
                lblTitulo.Text = "Estados de inventario"
                lblSubtitulo.Text = "Estado Inventario"
            Case "EstadoOperacion"
                lblTitulo.Text = "Estados de operación"
                lblSubtitulo.Text = "Estado Operación"
            Case "EstadoPresurtido"
                lblTitulo.Text = "Estados de presurtido"
                lblSubtitulo.Text = "Estado Presurtido"
            Case "EstadoRegistroSurtido"
                lblTitulo.Text = "Estados de registro de surtido"
                lblSubtitulo.Text = "Estado Registro Surtido"
            Case "EstadoRecepcion"
                lblTitulo.Text = "Estados de recepción"
                lblSubtitulo.Text = "Estado Recepción"
            Case "EstadoSeguridad"
                lblTitulo.Text = "Estados de seguridad"
                lblSubtitulo.Text = "Estado Seguridad"
            Case "EstadoSurtido"
                lblTitulo.Text = "Estados de surtido"
                lblSubtitulo.Text = "Estado Surtido"
            Case "EstadoTarea"
                lblTitulo.Text = "Estados de tarea"
                lblSubtitulo.Text = "Estado Tarea"
            Case "EstadoUbicacion"
                lblTitulo.Text = "Estados de ubicación"
                lblSubtitulo.Text = "Estado Ubicación"
            Case "EstadoUnidadTransporte"
                lblTitulo.Text = "Estados de unidad  de transporte"
                lblSubtitulo.Text = "Estado Unidad Transporte"
            Case "EstadoUsuario"
                lblTitulo.Text = "Estados de usuario"
                lblSubtitulo.Text = "Estado Usuario"
            Case "NivelImpresionEtiqueta"
                lblTitulo.Text = "Nivel de impresión de etiqueta"
                lblSubtitulo.Text = "Nivel Impresión Etiqueta"
            Case "Procedencia"
                lblTitulo.Text = "Procedencia"
                lblSubtitulo.Text = "Procedencia"
            Case "TipoAgrupacion"
                lblTitulo.Text = "Tipos de agrupación"
                lblSubtitulo.Text = "Tipo Agrupación"
            Case "TipoCargaCamion"
                lblTitulo.Text = "Tipos de Carga de Camión"
                lblSubtitulo.Text = "Tipo Carga Camión"
            Case "TipoEmbarque"
                lblTitulo.Text = "Tipos de embarque"
                lblSubtitulo.Text = "Tipo Embarque"
            Case "TipoCubicacion"
                lblTitulo.Text = "Tipos de cubicación"
                lblSubtitulo.Text = "Tipo Cubicación"
            Case "TipoBackOrder"
                lblTitulo.Text = "Tipos de backorder"
                lblSubtitulo.Text = "Tipo BackOrder"
            Case "TipoInventario"
                lblTitulo.Text = "Tipos de inventario"
                lblSubtitulo.Text = "Tipo Inventario"
            Case "TipoMovimiento"
                lblTitulo.Text = "Tipos de movimiento"
                lblSubtitulo.Text = "Tipo Movimiento"
            Case "TipoUbicacion"
                lblTitulo.Text = "Tipos de ubicación"
                lblSubtitulo.Text = "Tipo Ubicación"
            Case "TipoSurtido"
                lblTitulo.Text = "Tipos de surtido"
                lblSubtitulo.Text = "Tipo Surtido"
            Case "TipoCapacidadEquipo"
                lblTitulo.Text = "Tipos de capacidad de equipo"
                lblSubtitulo.Text = "Tipo Capacidad Equipo"
            Case "TipoTarea"
                lblTitulo.Text = "Tipos de tarea"
                lblSubtitulo.Text = "Tipo Tarea"
            Case "TipoSecuenciaCarga"
                lblTitulo.Text = "Tipos de secuencia de carga"
                lblSubtitulo.Text = "Tipo Secuencia Carga"
            Case "TipoRecepcion"
                lblTitulo.Text = "Tipos de recepción"
                lblSubtitulo.Text = "Tipo Recepción"
            Case "TipoReposicion"
                lblTitulo.Text = "Tipos de reposición"
                lblSubtitulo.Text = "Tipo Reposición"
            Case "TipoRangoUbicacion"
                lblTitulo.Text = "Tipos de rango de ubicación"
                lblSubtitulo.Text = "Tipo Rango Ubicación"
            Case "TipoUsuario"
                lblTitulo.Text = "Tipos de usuarios"
                lblSubtitulo.Text = "Tipo Usuario"
            Case "TipoEtiqueta"
                lblTitulo.Text = "Tipos de etiquetas"
                lblSubtitulo.Text = "Tipo Etiqueta"
            Case "TipoSecuencia"
                lblTitulo.Text = "Tipos de secuencias"
                lblSubtitulo.Text = "Tipo Secuencia"
            Case "TipoSecuenciaB"
                lblTitulo.Text = "Tipos de secuenciasb"
                lblSubtitulo.Text = "Tipo SecuenciaB"
            Case "UnidadCubicacion"
                lblTitulo.Text = "Unidades de cubicación"
                lblSubtitulo.Text = "Unidad Cubicación"
            Case "UnidadTiempo"
                lblTitulo.Text = "Unidades de tiempo"
                lblSubtitulo.Text = "Unidad Tiempo"
            Case "UsoAnden"
                lblTitulo.Text = "Uso de anden"
                lblSubtitulo.Text = "Uso Anden"
            Case "UsoUbicacion"
                lblTitulo.Text = "Uso de ubicación"
                lblSubtitulo.Text = "Uso Ubicación"
        End Select
    End Sub


    ''' <summary>
    ''' Stores the catalog's key column in lblNombreCampo. Both refreshGrid overloads read it: as
    ''' the default sort, and as the column the ID sort expression stands for. Most entries are ID
    ''' plus the catalog name, but NivelImpresionEtiqueta maps to IDNivelImpresion, so each catalog
    ''' needs its own explicit entry.
    ''' </summary>
    Private Sub ObtieneCampo()
        Select Case lblNombreTabla.Text
            Case "ClaseMotivoAjuste" : lblNombreCampo.Text = "IDClaseMotivoAjuste"
            Case "ClasePeriodoSecuencia" : lblNombreCampo.Text = "IDClasePeriodoSecuencia"
            Case "ClaseTipoAnden" : lblNombreCampo.Text = "IDClaseTipoAnden"
            Case "ClaseTipoProducto" : lblNombreCampo.Text = "IDClaseTipoProducto"
            Case "ClaseTipoTransaccion" : lblNombreCampo.Text = "IDClaseTipoTransaccion"
            Case "ClaseTipoTransporte" : lblNombreCampo.Text = "IDClaseTipoTransporte"
            Case "ClaseUnidadTransporte" : lblNombreCampo.Text = "IDClaseUnidadTransporte"
            Case "CondicionIngreso" : lblNombreCampo.Text = "IDCondicionIngreso"
            Case "CriterioFechaInventario" : lblNombreCampo.Text = "IDCriterioFechaInventario"
            Case "EstadoAnden" : lblNombreCampo.Text = "IDEstadoAnden"
            Case "EstadoArmado" : lblNombreCampo.Text = "IDEstadoArmado"
            Case "EstadoAsignacion" : lblNombreCampo.Text = "IDEstadoAsignacion"
            Case "EstadoCajon" : lblNombreCampo.Text = "IDEstadoCajon"
            Case "EstadoCarga" : lblNombreCampo.Text = "IDEstadoCarga"
            Case "EstadoCita" : lblNombreCampo.Text = "IDEstadoCita"
            Case "EstadoEmbarque" : lblNombreCampo.Text = "IDEstadoEmbarque"
            Case "EstadoEmpaque" : lblNombreCampo.Text = "IDEstadoEmpaque"
            Case "EstadoEquipo" : lblNombreCampo.Text = "IDEstadoEquipo"
            Case "EstadoIngreso" : lblNombreCampo.Text = "IDEstadoIngreso"
            Case "EstadoInventario" : lblNombreCampo.Text = "IDEstadoInventario"
            Case "EstadoOperacion" : lblNombreCampo.Text = "IDEstadoOperacion"
            Case "EstadoPresurtido" : lblNombreCampo.Text = "IDEstadoPresurtido"
            Case "EstadoRegistroSurtido" : lblNombreCampo.Text = "IDEstadoRegistroSurtido"
            Case "EstadoRecepcion" : lblNombreCampo.Text = "IDEstadoRecepcion"
            Case "EstadoSeguridad" : lblNombreCampo.Text = "IDEstadoSeguridad"
            Case "EstadoSurtido" : lblNombreCampo.Text = "IDEstadoSurtido"
            Case "EstadoTarea" : lblNombreCampo.Text = "IDEstadoTarea"
            Case "EstadoUbicacion" : lblNombreCampo.Text = "IDEstadoUbicacion"
            Case "EstadoUnidadTransporte" : lblNombreCampo.Text = "IDEstadoUnidadTransporte"
            Case "EstadoUsuario" : lblNombreCampo.Text = "IDEstadoUsuario"
            Case "NivelImpresionEtiqueta" : lblNombreCampo.Text = "IDNivelImpresion"
            Case "Procedencia" : lblNombreCampo.Text = "IDProcedencia"
            Case "TipoAgrupacion" : lblNombreCampo.Text = "IDTipoAgrupacion"
            Case "TipoCargaCamion" : lblNombreCampo.Text = "IDTipoCargaCamion"
            Case "TipoEmbarque" : lblNombreCampo.Text = "IDTipoEmbarque"
            Case "TipoCubicacion" : lblNombreCampo.Text = "IDTipoCubicacion"
            Case "TipoBackOrder" : lblNombreCampo.Text = "IDTipoBackOrder"
            Case "TipoInventario" : lblNombreCampo.Text = "IDTipoInventario"
            Case "TipoMovimiento" : lblNombreCampo.Text = "IDTipoMovimiento"
            Case "TipoUbicacion" : lblNombreCampo.Text = "IDTipoUbicacion"
            Case "TipoSurtido" : lblNombreCampo.Text = "IDTipoSurtido"
            Case "TipoCapacidadEquipo" : lblNombreCampo.Text = "IDTipoCapacidadEquipo"
            Case "TipoTarea" : lblNombreCampo.Text = "IDTipoTarea"
            Case "TipoSecuenciaCarga" : lblNombreCampo.Text = "IDTipoSecuenciaCarga"
            Case "TipoRecepcion" : lblNombreCampo.Text = "IDTipoRecepcion"
            Case "TipoReposicion" : lblNombreCampo.Text = "IDTipoReposicion"
            Case "TipoRangoUbicacion" : lblNombreCampo.Text = "IDTipoRangoUbicacion"
            Case "TipoUsuario" : lblNombreCampo.Text = "IDTipoUsuario"
            Case "TipoEtiqueta" : lblNombreCampo.Text = "IDTipoEtiqueta"
            Case "TipoSecuencia" : lblNombreCampo.Text = "IDTipoSecuencia"
            Case "TipoSecuenciaB" : lblNombreCampo.Text = "IDTipoSecuenciaB"
            Case "UnidadCubicacion" : lblNombreCampo.Text = "IDUnidadCubicacion"
            Case "UnidadTiempo" : lblNombreCampo.Text = "IDUnidadTiempo"
            Case "UsoAnden" : lblNombreCampo.Text = "IDUsoAnden"
            Case "UsoUbicacion" : lblNombreCampo.Text = "IDUsoUbicacion"
        End Select
    End Sub

    ''' <summary>
    ''' The checkbox is read only after Common_Class.IniciaPaginacion has received it with the user
    ''' and page path. Grid paging is then switched on or off to match its Checked state.
    ''' </summary>
    Private Sub InicializaPaginacion()
        Common_Class.IniciaPaginacion(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, chkPaginacion, Nothing)
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
    End Sub

    ''' <summary>
    ''' Runs once, on the first request, before the first bind. ddlBusqueda is filled first, because
    ''' refreshGrid later turns its selected index into a field through ComboSeleccion. ObtieneCampo
    ''' must run before any refreshGrid call, since the sort defaults read lblNombreCampo.
    ''' </summary>
    Private Sub IniciaCamposGrid()
        Dim objEntidadC As Object
        objEntidadC = Clase()
        objEntidadC.ComboBusqueda(ddlBusqueda)
        ObtieneCampo()
        ObtieneTitulo()
        ' Err is checked only after the labels are set. On an error the title and key column
        ' therefore exist, but search and paging are not initialised, and Page_Load still goes on
        ' to call refreshGrid.
        If objEntidadC.Err Then
            Common_Class.DisplayError(Me, objEntidadC.ErrorStr, False)
            Exit Sub
        Else
            ' Receives the same user and page path that cmdAplicaFiltro later passes to
            ' Common_Class.EscribeBusqueda, along with the dropdown and text box it works on.
            Common_Class.IniciaBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda, txtBusqueda)
            InicializaPaginacion()
        End If
        objEntidadC = Nothing
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, and reads the catalog name from the query string
    ''' rather than from lblNombreTabla. Each catalog maps to a system and process identifier pair,
    ''' which is passed to Seguridad_Class.Valida with the user name and session role. A name that
    ''' is not listed leaves both Integer locals at 0.
    ''' </summary>
    Private Sub ValidaPermisos()
        Dim IDSistema As Integer
        Dim IDProceso As Integer
        Dim objSeguridad As New Seguridad_Class
        ' On postbacks only, the page is passed to EliminaCookie before validation.
        If Me.Page.IsPostBack Then objSeguridad.EliminaCookie(Me.Page)
        Select Case Me.Page.Request.QueryString.Get("Entidad")
            ' The quoted literals are converted implicitly to Integer when they are assigned.
            Case "ClaseMotivoAjuste" : IDSistema = "5" : IDProceso = "233"
            Case "ClasePeriodoSecuencia" : IDSistema = "5" : IDProceso = "130"
            Case "ClaseTipoAnden" : IDSistema = "5" : IDProceso = "140"
            Case "ClaseTipoProducto" : IDSistema = "5" : IDProceso = "131"
            Case "ClaseTipoTransaccion" : IDSistema = "5" : IDProceso = "172"
            Case "ClaseTipoTransporte" : IDSistema = "5" : IDProceso = "146"
            Case "ClaseUnidadTransporte" : IDSistema = "5" : IDProceso = "147"
            Case "CondicionIngreso" : IDSistema = "5" : IDProceso = "155"
            Case "CriterioFechaInventario" : IDSistema = "5" : IDProceso = "187"
            Case "EstadoAnden" : IDSistema = "5" : IDProceso = "141"
            Case "EstadoArmado" : IDSistema = "5" : IDProceso = "137"
            Case "EstadoAsignacion" : IDSistema = "5" : IDProceso = "168"
            Case "EstadoCajon" : IDSistema = "5" : IDProceso = "143"
            Case "EstadoCarga" : IDSistema = "5" : IDProceso = "171"
            Case "EstadoCita" : IDSistema = "5" : IDProceso = "149"
            Case "EstadoEmbarque" : IDSistema = "5" : IDProceso = "157"
            Case "EstadoEmpaque" : IDSistema = "5" : IDProceso = "162"
            Case "EstadoEquipo" : IDSistema = "5" : IDProceso = "145"
            Case "EstadoIngreso" : IDSistema = "5" : IDProceso = "153"
            Case "EstadoInventario" : IDSistema = "5" : IDProceso = "186"
            Case "EstadoOperacion" : IDSistema = "5" : IDProceso = "152"
            Case "EstadoPresurtido" : IDSistema = "5" : IDProceso = "169"
            Case "EstadoRegistroSurtido" : IDSistema = "5" : IDProceso = "166"
            Case "EstadoRecepcion" : IDSistema = "5" : IDProceso = "151"
            Case "EstadoSeguridad" : IDSistema = "5" : IDProceso = "174"
            Case "EstadoSurtido" : IDSistema = "5" : IDProceso = "170"
            Case "EstadoTarea" : IDSistema = "5" : IDProceso = "139"
            Case "EstadoUbicacion" : IDSistema = "5" : IDProceso = "133"
            Case "EstadoUnidadTransporte" : IDSistema = "5" : IDProceso = "148"
            Case "EstadoUsuario" : IDSistema = "5" : IDProceso = "176"
            Case "NivelImpresionEtiqueta" : IDSistema = "5" : IDProceso = "129"
            Case "Procedencia" : IDSistema = "5" : IDProceso = "154"
            Case "TipoAgrupacion" : IDSistema = "5" : IDProceso = "158"
            Case "TipoCargaCamion" : IDSistema = "5" : IDProceso = "231"
            Case "TipoEmbarque" : IDSistema = "5" : IDProceso = "156"
            Case "TipoCubicacion" : IDSistema = "5" : IDProceso = "159"
            Case "TipoBackOrder" : IDSistema = "5" : IDProceso = "167"
            Case "TipoInventario" : IDSistema = "5" : IDProceso = "185"
            Case "TipoMovimiento" : IDSistema = "5" : IDProceso = "164"
            Case "TipoUbicacion" : IDSistema = "5" : IDProceso = "135"
            Case "TipoSurtido" : IDSistema = "5" : IDProceso = "163"
            Case "TipoCapacidadEquipo" : IDSistema = "5" : IDProceso = "144"
            Case "TipoTarea" : IDSistema = "5" : IDProceso = "138"
            Case "TipoSecuenciaCarga" : IDSistema = "5" : IDProceso = "160"
            Case "TipoRecepcion" : IDSistema = "5" : IDProceso = "150"
            Case "TipoReposicion" : IDSistema = "5" : IDProceso = "136"
            Case "TipoRangoUbicacion" : IDSistema = "5" : IDProceso = "128"
            Case "TipoUsuario" : IDSistema = "5" : IDProceso = "175"
            Case "TipoEtiqueta" : IDSistema = "5" : IDProceso = "206"
            Case "TipoSecuencia" : IDSistema = "5" : IDProceso = "223"
            Case "TipoSecuenciaB" : IDSistema = "5" : IDProceso = "225"
            Case "UnidadCubicacion" : IDSistema = "5" : IDProceso = "132"
            Case "UnidadTiempo" : IDSistema = "5" : IDProceso = "126"
            Case "UsoAnden" : IDSistema = "5" : IDProceso = "142"
            Case "UsoUbicacion" : IDSistema = "5" : IDProceso = "134"
        End Select
        ' Response.Redirect with a single URL ends the response, so Page_Load does not go on to
        ' set up or bind the grid for a refused user.
        If Not objSeguridad.Valida(User.Identity.Name, Session("Rol"), 1, IDSistema, IDProceso, 1) Then Response.Redirect("/LORSANIX/Personal/prs_InvalidAccess.aspx")
        objSeguridad = Nothing
    End Sub

    ''' <summary>
    ''' The permission check runs first on every request. Only a first request, and only one whose
    ''' Entidad is not "0", fills the labels and binds the grid. Later postbacks rely on label view
    ''' state and rebind only through the event handlers.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidaPermisos()
        If Not Me.Page.IsPostBack Then
            ' Si es la primera vez que se llama a la página
            If Me.Page.Request.QueryString.Get("Entidad") <> "0" Then
                ' lblUsuario keeps the user name so that the search and pagination calls on later
                ' postbacks can use it.
                lblUsuario.Text = User.Identity.Name
                lblNombreTabla.Text = Me.Page.Request.QueryString.Get("Entidad")
                ' IniciaCamposGrid must come before refreshGrid, because it sets lblNombreCampo
                ' and the paging mode that the first bind uses.
                IniciaCamposGrid()
                refreshGrid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only when Common_Class.EscribeBusqueda returns True for the chosen field and text.
    ''' The current page index is kept; if the filtered rows no longer reach it, the retry inside
    ''' refreshGrid falls back to page 0.
    ''' </summary>
    Private Sub cmdAplicaFiltro_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAplicaFiltro.ServerClick
        If Common_Class.EscribeBusqueda(lblUsuario.Text, Page.Request.Url.AbsolutePath.ToString, ddlBusqueda.SelectedValue, txtBusqueda.Text) Then
            refreshGrid()
        End If
    End Sub

    ''' <summary>
    ''' The sort expression comes from the clicked column; the overload it calls maps ID to the key
    ''' column and toggles the direction.
    ''' </summary>
    Private Sub DGDatos_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles DGDatos.SortCommand
        refreshGrid(e.SortExpression)
    End Sub

    ''' <summary>
    ''' The new index must be set before refreshGrid, which binds with CurrentPageIndex. The saved
    ''' sort and the current search text are applied again on the new page.
    ''' </summary>
    Private Sub DGDatos_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles DGDatos.PageIndexChanged
        DGDatos.CurrentPageIndex = e.NewPageIndex
        refreshGrid()
    End Sub

    Private Sub txtBusqueda_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Trim(txtBusqueda.Text) = Nothing Then
            DGDatos.AllowPaging = True
        Else
            DGDatos.AllowPaging = False
        End If
    End Sub

    ''' <summary>
    ''' AllowPaging is set before refreshGrid so the bind uses the new mode. refreshGrid then
    ''' reports the new Checked value to EscribePaginacion if any rows are shown.
    ''' </summary>
    Private Sub chkPaginacion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPaginacion.CheckedChanged
        If chkPaginacion.Checked = False Then
            DGDatos.AllowPaging = False
        Else
            DGDatos.AllowPaging = True
        End If
        refreshGrid()
    End Sub

    ''' <summary>
    ''' Writes a label and a row count into the footer. The footer is created after the data rows,
    ''' so Items.Count is the number of rows on the current page, not the catalog total. For
    ''' example, with 25 rows and a page size of 10, page 3 shows 5. The grid needs at least two
    ''' columns for Cells(1) to exist.
    ''' </summary>
    Private Sub DGDatos_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DGDatos.ItemDataBound
        Select Case e.Item.ItemType
            Case System.Web.UI.WebControls.ListItemType.Footer
                e.Item.Cells(0).Text = "Registros:"
                e.Item.Cells(1).Text = DGDatos.Items.Count.ToString
        End Select
    End Sub

End Class
