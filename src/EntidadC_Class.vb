' Gives one class for reading many small two-column lookup tables (an integer key column plus
' Nombre) that share the same shape. The constructor maps an Entidad value to a key column name
' and a table name, and every query then builds its SQL from those two fields. Callers can list
' rows, look up one row by key or by exact name, search by key or name prefix, or fill a
' DropDownList with the rows. Each query copies the connection's error flag and text into the
' inherited _Err and _ErrorStr, so callers check Err after every call. The shared readIndex turns
' a key into its Nombre in one step.
Imports System.Web.UI.WebControls

Public Class EntidadC_Class
    Inherits EntidadGenerica_Class
    
    ''' <summary>
    ''' Each member selects one lookup table in the constructor; the numeric values are not stored
    ''' in the database queries, only used to pick the table.
    ''' </summary>
    Public Enum Entidad
        ClaseMotivoAjuste = 0
        ClasePeriodoSecuencia = 1
        ClaseTipoAnden = 2
        ClaseTipoProducto = 3
        ClaseTipoTransaccion = 4
        ClaseTipoTransporte = 5
        ClaseUnidadTransporte = 6
        CondicionIngreso = 7
        CriterioFechaInventario = 8
        EstadoAnden = 9
        EstadoArmado = 10
        EstadoAsignacion = 11
        EstadoCajon = 12
        EstadoCarga = 13
        EstadoCita = 14
        EstadoEmbarque = 15
        EstadoEmpaque = 16
        EstadoEquipo = 17
        EstadoIngreso = 18
        EstadoInventario = 19
        EstadoOperacion = 20
        EstadoPresurtido = 21
        EstadoRegistroSurtido = 22
        EstadoRecepcion = 23
        EstadoSeguridad = 24
        EstadoSurtido = 25
        EstadoTarea = 26
        EstadoUbicacion = 27
        EstadoUnidadTransporte = 28
        EstadoUsuario = 29
        NivelImpresionEtiqueta = 30
        Procedencia = 31
        TipoAgrupacion = 32
        TipoCargaCamion = 33
        TipoEmbarque = 34
        TipoCubicacion = 35
        TipoBackOrder = 36
        TipoInventario = 37
        TipoMovimiento = 38
        TipoUbicacion = 39
        TipoSurtido = 40
        TipoCapacidadEquipo = 41
        TipoTarea = 42
        TipoSecuenciaCarga = 43
        TipoRecepcion = 44
        TipoReposicion = 45
        TipoRangoUbicacion = 46
        TipoUsuario = 47
        TipoReporte = 48
        TipoEtiqueta = 49
        TipoSecuencia = 50
        TipoSecuenciaB = 51
        UnidadCubicacion = 52
        UnidadTiempo = 53
        UsoAnden = 54
        UsoUbicacion = 55
        TipoPDF = 56
        ''' <summary>
        ''' Salida has the same value as EstadoOperacion (20), so the constructor's Select Case
        ''' matches the EstadoOperacion branch and Salida reads the EstadoOperacion table.
        ''' </summary>
        Salida = 20
    End Enum

    ''' <summary>
    ''' Key column of the chosen table; it is used in every SELECT, WHERE and ORDER BY built below
    ''' and is set only by the constructor.
    ''' </summary>
    Private _NombreCampo As String
    ''' <summary>
    ''' Table read by every query; it is also passed as the DataSet table name to SeleccionaDB and
    ''' named in the not-found error text.
    ''' </summary>
    Private _NombreTabla As String

    ''' <summary>
    ''' The member names, turned into strings, are the values that CampoBusca is compared against in
    ''' _SeleccionaBusca and that _ComboSeleccion returns.
    ''' </summary>
    Private Enum TipoBusqueda
        Identificador = 0
        Nombre = 1
    End Enum

    Private _ID As Integer
    Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    Private _Nombre As String
    Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    'FUNCION SELECCIONA
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim objConnSQL = TipoDB("strConnSQL")
        ' Builds, for example with EstadoCita and bAlias True: SELECT IDEstadoCita AS
        ' Identificador ,Nombre FROM EstadoCita WHERE IDEstadoCita > 0 ORDER BY followed by
        ' CampoOrdena and TipoOrdena.
        Dim strSQL As String = "SELECT " & _NombreCampo
        If bAlias Then
            strSQL &= " AS Identificador"
        End If
        strSQL &= " ,Nombre"

        ' ClaseMotivoAjuste is the only table whose listing also returns IDTipoAjuste; the other
        ' tables return just the key and Nombre.
        If _NombreTabla = "ClaseMotivoAjuste" Then
            strSQL &= ", IDTipoAjuste"
        End If

        strSQL &= " FROM " & _NombreTabla
        ' Rows whose key is zero or negative are left out of the listing, unlike the combo fill,
        ' which returns every row.
        strSQL &= " WHERE " & _NombreCampo & " > 0"
        ' Sort column and direction come from the inherited CampoOrdena and TipoOrdena, so they
        ' must be set to a column of this table before the call.
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena

        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        ' Error state is copied right after the query, so a later successful call clears an
        ' earlier error.
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Return dsResultado
    End Function

    'FUNCION SELECCIONA POR LLAVE
    Private Function _SeleccionaLlave() As DataSet
        Dim objConnSQL = TipoDB("strConnSQL")
        ' Exact key lookup with no > 0 filter, so a row with key 0 can still be found here even
        ' though listings hide it.
        Dim strSQL As String = "SELECT " & _NombreCampo & ", Nombre"
        strSQL &= " FROM " & _NombreTabla
        ' The key is an Integer turned to text, so no quoting is needed.
        strSQL &= " WHERE " & _NombreCampo & " = " & Me.ID.ToString
        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Return dsResultado
    End Function

    'FUNCION SELECCIONA POR NOMBRE
    Private Function _SeleccionaLlave(ByVal bNombre As Boolean) As DataSet
        Dim objConnSQL = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT " & _NombreCampo & ", Nombre"
        strSQL &= " FROM " & _NombreTabla
        ' Exact match on Nombre; single quotes are doubled so a name such as D'Leon becomes
        ' 'D''Leon' inside the literal. This overload is chosen by passing the Boolean, not by its
        ' value.
        strSQL &= " WHERE Nombre = '" & Replace(Me.Nombre, "'", "''") & "'"

        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Return dsResultado
    End Function

    'FUNCION SELECCIONA BUSCA
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim objConnSQL = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT " & _NombreCampo
        If bAlias Then
            strSQL &= " AS Identificador"
        End If
        strSQL &= " ,Nombre"
        strSQL &= " FROM " & _NombreTabla
        strSQL &= " WHERE " & _NombreCampo & " > 0"
        ' CampoBusca must equal the text Identificador or Nombre; any other value adds no filter
        ' and returns every row with a key above zero.
        Select Case CampoBusca
            Case TipoBusqueda.Identificador.ToString
                Dim iValorBusca As Integer
                ' A value that is not an integer, such as abc, adds AND 1 = 0, so the query
                ' returns an empty table instead of failing on bad SQL; 12 gives AND key = 12.
                If Integer.TryParse(ValorBusca, iValorBusca) Then
                    strSQL &= " AND " & _NombreCampo & " = " & iValorBusca.ToString
                Else
                    strSQL &= " AND 1 = 0"
                End If
            Case TipoBusqueda.Nombre.ToString
                ' Prefix search: ValorBusca Pal becomes Nombre LIKE 'Pal%' and matches every name
                ' starting with Pal, with quotes doubled as in the name lookup.
                strSQL &= " AND Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Return dsResultado
    End Function

    ''' <summary>
    ''' Loads the first matching row into ID and Nombre, so after a call by name ID holds that row's
    ''' key, and after a call by key Nombre holds its name.
    ''' </summary>
    Private Sub _SeleccionaProceso(ByVal bNombre As Boolean)
        Dim dsResultado As DataSet
        If Not bNombre Then
            dsResultado = _SeleccionaLlave()
        Else
            dsResultado = _SeleccionaLlave(bNombre)
        End If

        Dim dtResultado As DataTable
        ' The DataSet is read only when the query succeeded; on a connection error ID and Nombre
        ' keep their old values.
        If Not _Err Then
            dtResultado = dsResultado.Tables(0)
            If dtResultado.Rows.Count > 0 Then
                ' The name query has no ORDER BY, so if two rows share a name the database decides
                ' which one is taken.
                Me.ID = CInt(dtResultado.Rows(0).Item(_NombreCampo))
                Me.Nombre = CStr(dtResultado.Rows(0).Item("Nombre"))
            Else
                ' An empty result is turned into an error, so readIndex and other callers see a
                ' missing key the same way as a failed query; the message shows the current ID,
                ' which for a name lookup is the value set before the call.
                _Err = True
                _ErrorStr = "Falta información en la entidad " & _NombreTabla & " para el " & _NombreCampo & " " & Me.ID.ToString
            End If
        End If
        If Not dsResultado Is Nothing Then
            dsResultado.Dispose()
            dsResultado = Nothing
        End If
        If Not dtResultado Is Nothing Then
            dtResultado.Dispose()
            dtResultado = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns a combo index into a search field name: 1 gives Nombre and any other value, such as 0,
    ''' 2 or -1, gives Identificador, matching the strings _SeleccionaBusca tests.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case 1
                Return TipoBusqueda.Nombre.ToString
            Case Else
                Return TipoBusqueda.Identificador.ToString
        End Select
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim objConnSQL = TipoDB("strConnSQL")
        ' The combo reads every row, including keys of zero or below, and always sorts by the key
        ' column rather than by CampoOrdena.
        Dim strSQL As String = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
        strSQL &= " ORDER BY " & _NombreCampo

        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Dim dtResultado As DataTable
        If Not _Err Then
            dtResultado = dsResultado.Tables(0)
            ' Items are cleared only after a successful query, so on an error the list keeps
            ' whatever it held before.
            ComboBox.Items.Clear()
            If dtResultado.Rows.Count > 0 Then
                Dim drResultado As DataRow
                For Each drResultado In dtResultado.Rows
                    ' Each item shows Nombre as its text; its value is set on the item just added,
                    ' which is the last one in the list.
                    ComboBox.Items.Add(drResultado("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drResultado.Item(_NombreCampo)
                Next
            End If
        End If
        If Not dsResultado Is Nothing Then
            dsResultado.Dispose()
            dsResultado = Nothing
        End If
        If Not dtResultado Is Nothing Then
            dtResultado.Dispose()
            dtResultado = Nothing
        End If
    End Sub

    Private Sub _CargaComboConFiltroDB(ByRef ComboBox As DropDownList)
        Dim objConnSQL = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT " & _NombreCampo & ", Nombre FROM " & _NombreTabla
        ' CampoBusca and ValorBusca are written into the SQL as given, so ValorBusca must already
        ' be a SQL list; for example CampoBusca IDEstadoCita with ValorBusca 1,3 gives WHERE
        ' IDEstadoCita IN (1,3).
        strSQL &= " WHERE " & CampoBusca & " IN (" & ValorBusca & ")"
        strSQL &= " ORDER BY " & _NombreCampo

        Dim dsResultado As DataSet = objConnSQL.SeleccionaDB(strSQL, _NombreTabla)
        _Err = objConnSQL.Err
        _ErrorStr = objConnSQL.ErrorStr

        Dim dtResultado As DataTable
        If Not _Err Then
            dtResultado = dsResultado.Tables(0)
            ' Same filling rule as _CargaComboDB: cleared and refilled only on success, text from
            ' Nombre and value from the key column.
            ComboBox.Items.Clear()
            If dtResultado.Rows.Count > 0 Then
                Dim drResultado As DataRow
                For Each drResultado In dtResultado.Rows
                    ComboBox.Items.Add(drResultado("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drResultado.Item(_NombreCampo)
                Next
            End If
        End If
        If Not dsResultado Is Nothing Then
            dsResultado.Dispose()
            dsResultado = Nothing
        End If
        If Not dtResultado Is Nothing Then
            dtResultado.Dispose()
            dtResultado = Nothing
        End If
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    ''' <summary>
    ''' False runs the key lookup on ID, True runs the exact name lookup on Nombre.
    ''' </summary>
    Public Function SeleccionaLlave(Optional ByVal bNombre As Boolean = False) As DataSet
        If Not bNombre Then
            Return _SeleccionaLlave()
        End If
        Return _SeleccionaLlave(bNombre)
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso(Optional ByVal bNombre As Boolean = False)
        _SeleccionaProceso(bNombre)
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        ' Passes the two search field names as one comma-separated string, in the order
        ' Identificador then Nombre, which is the order _ComboSeleccion maps from index 0 and 1.
        _ComboBusqueda(TipoBusqueda.Identificador.ToString & ", " & TipoBusqueda.Nombre.ToString, ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub CargaComboConFiltroDB(ByRef ComboBox As DropDownList)
        _CargaComboConFiltroDB(ComboBox)
    End Sub

    ''' <summary>
    ''' One-call key-to-name conversion: readIndex(3, Entidad.EstadoCita) returns the Nombre of the
    ''' EstadoCita row with key 3, or Nothing when the row is missing or the query fails, so callers
    ''' must test for Nothing.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Integer, ByVal iEntidad As Entidad) As String
        Dim EntidadC As New EntidadC_Class(iEntidad)
        EntidadC.ID = _ID
        EntidadC.SeleccionaProceso()
        If Not EntidadC.Err Then
            Return EntidadC.Nombre
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Picks the column and table used by every query; a value outside the listed members matches
    ''' no branch and leaves both names Nothing.
    ''' </summary>
    Public Sub New(ByVal iEntidad As Entidad)
        Select Case iEntidad
            Case Entidad.ClaseMotivoAjuste
                _NombreCampo = "IDClaseMotivoAjuste"
                _NombreTabla = "ClaseMotivoAjuste"
            Case Entidad.ClasePeriodoSecuencia
                _NombreCampo = "IDClasePeriodoSecuencia"
                _NombreTabla = "ClasePeriodoSecuencia"
            Case Entidad.ClaseTipoAnden
                _NombreCampo = "IDClaseTipoAnden"
                _NombreTabla = "ClaseTipoAnden"
            Case Entidad.ClaseTipoProducto
                _NombreCampo = "IDClaseTipoProducto"
                _NombreTabla = "ClaseTipoProducto"
            Case Entidad.ClaseTipoTransaccion
                _NombreCampo = "IDClaseTipoTransaccion"
                _NombreTabla = "ClaseTipoTransaccion"
            Case Entidad.ClaseTipoTransporte
                _NombreCampo = "IDClaseTipoTransporte"
                _NombreTabla = "ClaseTipoTransporte"
            Case Entidad.ClaseUnidadTransporte
                _NombreCampo = "IDClaseUnidadTransporte"
                _NombreTabla = "ClaseUnidadTransporte"
            Case Entidad.CondicionIngreso
                _NombreCampo = "IDCondicionIngreso"
                _NombreTabla = "CondicionIngreso"
            Case Entidad.CriterioFechaInventario
                _NombreCampo = "IDCriterioFechaInventario"
                _NombreTabla = "CriterioFechaInventario"
            Case Entidad.EstadoAnden
                _NombreCampo = "IDEstadoAnden"
                _NombreTabla = "EstadoAnden"
            Case Entidad.EstadoArmado
                _NombreCampo = "IDEstadoArmado"
                _NombreTabla = "EstadoArmado"
            Case Entidad.EstadoAsignacion
                _NombreCampo = "IDEstadoAsignacion"
                _NombreTabla = "EstadoAsignacion"
            Case Entidad.EstadoCajon
                _NombreCampo = "IDEstadoCajon"
                _NombreTabla = "EstadoCajon"
            Case Entidad.EstadoCarga
                _NombreCampo = "IDEstadoCarga"
                _NombreTabla = "EstadoCarga"
            Case Entidad.EstadoCita
                _NombreCampo = "IDEstadoCita"
                _NombreTabla = "EstadoCita"
            Case Entidad.EstadoEmbarque
                _NombreCampo = "IDEstadoEmbarque"
                _NombreTabla = "EstadoEmbarque"
            Case Entidad.EstadoEmpaque
                _NombreCampo = "IDEstadoEmpaque"
                _NombreTabla = "EstadoEmpaque"
            Case Entidad.EstadoEquipo
                _NombreCampo = "IDEstadoEquipo"
                _NombreTabla = "EstadoEquipo"
            Case Entidad.EstadoIngreso
                _NombreCampo = "IDEstadoIngreso"
                _NombreTabla = "EstadoIngreso"
            Case Entidad.EstadoInventario
                _NombreCampo = "IDEstadoInventario"
                _NombreTabla = "EstadoInventario"
            Case Entidad.EstadoOperacion
                _NombreCampo = "IDEstadoOperacion"
                _NombreTabla = "EstadoOperacion"
            Case Entidad.EstadoPresurtido
                _NombreCampo = "IDEstadoPresurtido"
                _NombreTabla = "EstadoPresurtido"
            Case Entidad.EstadoRegistroSurtido
                _NombreCampo = "IDEstadoRegistroSurtido"
                _NombreTabla = "EstadoRegistroSurtido"
            Case Entidad.EstadoRecepcion
                _NombreCampo = "IDEstadoRecepcion"
                _NombreTabla = "EstadoRecepcion"
            Case Entidad.EstadoSeguridad
                _NombreCampo = "IDEstadoSeguridad"
                _NombreTabla = "EstadoSeguridad"
            Case Entidad.EstadoSurtido
                _NombreCampo = "IDEstadoSurtido"
                _NombreTabla = "EstadoSurtido"
            Case Entidad.EstadoTarea
                _NombreCampo = "IDEstadoTarea"
                _NombreTabla = "EstadoTarea"
            Case Entidad.EstadoUbicacion
                _NombreCampo = "IDEstadoUbicacion"
                _NombreTabla = "EstadoUbicacion"
            Case Entidad.EstadoUnidadTransporte
                _NombreCampo = "IDEstadoUnidadTransporte"
                _NombreTabla = "EstadoUnidadTransporte"
            Case Entidad.EstadoUsuario
                _NombreCampo = "IDEstadoUsuario"
                _NombreTabla = "EstadoUsuario"
            ' This table's key column is IDNivelImpresion, not ID followed by the table name as in
            ' the other branches.
            Case Entidad.NivelImpresionEtiqueta
                _NombreCampo = "IDNivelImpresion"
                _NombreTabla = "NivelImpresionEtiqueta"
            Case Entidad.Procedencia
                _NombreCampo = "IDProcedencia"
                _NombreTabla = "Procedencia"
            Case Entidad.TipoAgrupacion
                _NombreCampo = "IDTipoAgrupacion"
                _NombreTabla = "TipoAgrupacion"
            Case Entidad.TipoCargaCamion
                _NombreCampo = "IDTipoCargaCamion"
                _NombreTabla = "TipoCargaCamion"
            Case Entidad.TipoEmbarque
                _NombreCampo = "IDTipoEmbarque"
                _NombreTabla = "TipoEmbarque"
            Case Entidad.TipoCubicacion
                _NombreCampo = "IDTipoCubicacion"
                _NombreTabla = "TipoCubicacion"
            Case Entidad.TipoBackOrder
                _NombreCampo = "IDTipoBackOrder"
                _NombreTabla = "TipoBackOrder"
            Case Entidad.TipoInventario
                _NombreCampo = "IDTipoInventario"
                _NombreTabla = "TipoInventario"
            Case Entidad.TipoMovimiento
                _NombreCampo = "IDTipoMovimiento"
                _NombreTabla = "TipoMovimiento"
            Case Entidad.TipoUbicacion
                _NombreCampo = "IDTipoUbicacion"
                _NombreTabla = "TipoUbicacion"
            Case Entidad.TipoSurtido
                _NombreCampo = "IDTipoSurtido"
                _NombreTabla = "TipoSurtido"
            Case Entidad.TipoCapacidadEquipo
                _NombreCampo = "IDTipoCapacidadEquipo"
                _NombreTabla = "TipoCapacidadEquipo"
            Case Entidad.TipoTarea
                _NombreCampo = "IDTipoTarea"
                _NombreTabla = "TipoTarea"
            Case Entidad.TipoSecuenciaCarga
                _NombreCampo = "IDTipoSecuenciaCarga"
                _NombreTabla = "TipoSecuenciaCarga"
            Case Entidad.TipoRecepcion
                _NombreCampo = "IDTipoRecepcion"
                _NombreTabla = "TipoRecepcion"
            Case Entidad.TipoReposicion
                _NombreCampo = "IDTipoReposicion"
                _NombreTabla = "TipoReposicion"
            Case Entidad.TipoRangoUbicacion
                _NombreCampo = "IDTipoRangoUbicacion"
                _NombreTabla = "TipoRangoUbicacion"
            Case Entidad.TipoUsuario
                _NombreCampo = "IDTipoUsuario"
                _NombreTabla = "TipoUsuario"
            Case Entidad.TipoReporte
                _NombreCampo = "IDTipoReporte"
                _NombreTabla = "TipoReporte"
            Case Entidad.TipoEtiqueta
                _NombreCampo = "IDTipoEtiqueta"
                _NombreTabla = "TipoEtiqueta"
            Case Entidad.TipoSecuencia
                _NombreCampo = "IDTipoSecuencia"
                _NombreTabla = "TipoSecuencia"
            Case Entidad.TipoSecuenciaB
                _NombreCampo = "IDTipoSecuenciaB"
                _NombreTabla = "TipoSecuenciaB"
            Case Entidad.UnidadCubicacion
                _NombreCampo = "IDUnidadCubicacion"
                _NombreTabla = "UnidadCubicacion"
            Case Entidad.UnidadTiempo
                _NombreCampo = "IDUnidadTiempo"
                _NombreTabla = "UnidadTiempo"
            Case Entidad.UsoAnden
                _NombreCampo = "IDUsoAnden"
                _NombreTabla = "UsoAnden"
            Case Entidad.UsoUbicacion
                _NombreCampo = "IDUsoUbicacion"
                _NombreTabla = "UsoUbicacion"
            Case Entidad.TipoPDF
                _NombreCampo = "IDTipoPDF"
                _NombreTabla = "TipoPDF"
        End Select
    End Sub

End Class
