''' <summary>
''' Reads rows of the PrioridadReabasto table through the data object returned by
''' TipoDB("strConnSQL"), offering a full listing, a lookup by key and a search filtered by the
''' inherited CampoBusca and ValorBusca. After each query the data object's Err and ErrorStr are
''' copied into _Err and _ErrorStr, so callers check them after every call. The listing and the
''' search both end with _ClausulaOrden, which turns CampoOrdena and TipoOrdena into the ORDER BY
''' clause. SeleccionaProceso needs IDPrioridadReabasto set first and then fills Nombre and
''' CadenaPrioridad from the matching row.
''' </summary>
Public Class PrioridadReabasto_Class
    Inherits EntidadGenerica_Class

    Private _IDPrioridadReabasto As Int32
    Private _Nombre As String
    Private _CadenaPrioridad As String

    Public Property IDPrioridadReabasto() As Int32
        Get
            Return _IDPrioridadReabasto
        End Get
        Set(ByVal value As Int32)
            _IDPrioridadReabasto = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Public Property CadenaPrioridad() As String
        Get
            Return _CadenaPrioridad
        End Get
        Set(ByVal value As String)
            _CadenaPrioridad = value
        End Set
    End Property

    ''' <summary>
    ''' When bAlias is true the key column is renamed Identificador, e.g. "SELECT
    ''' IDPrioridadReabasto Identificador ,Nombre, CadenaPrioridad FROM PrioridadReabasto ORDER BY
    ''' IDPrioridadReabasto ".
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Selecciona los registros necesarios para popular la tabla. 
        'Parámetros de entrada: bAlias 
        '-------------------------------------------------------------------------------------------------------------------------------------
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL as String

        strSQL = "SELECT IDPrioridadReabasto"
        If bAlias Then
            strSQL &= " Identificador"
        End If
        strSQL &= " ,Nombre, CadenaPrioridad"
        strSQL &= " FROM PrioridadReabasto"
        ' The ordering goes last because it must follow FROM and any WHERE clause.
        strSQL &= _ClausulaOrden()

        Dim dsDatos As DataSet = objDatos.SeleccionaDB(strSQL, "PrioridadReabasto")

        ' Error state is overwritten on every query, so a caller reading _Err later sees only the
        ' latest call.
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos
    End Function

    ''' <summary>
    ''' Only a name from this fixed list can reach the SQL: CampoOrdena is trimmed and compared
    ''' ignoring case, and the list's own spelling is used, so " nombre " yields "Nombre". Any other
    ''' value, including empty, falls back to IDPrioridadReabasto.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim strCampo As String = "IDPrioridadReabasto"
        For Each strColumna As String In New String() {"IDPrioridadReabasto", "Identificador", "Nombre", "CadenaPrioridad"}
            If String.Equals(Trim(CampoOrdena), strColumna, StringComparison.OrdinalIgnoreCase) Then
                strCampo = strColumna
            End If
        Next
        ' The direction stays empty unless TipoOrdena is ASC or DESC, leaving SQL's default
        ' ascending order, e.g. TipoOrdena "desc" gives " ORDER BY IDPrioridadReabasto DESC".
        Dim strTipo As String = ""
        If String.Equals(Trim(TipoOrdena), "DESC", StringComparison.OrdinalIgnoreCase) Then
            strTipo = "DESC"
        ElseIf String.Equals(Trim(TipoOrdena), "ASC", StringComparison.OrdinalIgnoreCase) Then
            strTipo = "ASC"
        End If
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    ''' <summary>
    ''' Filters on the current IDPrioridadReabasto property, which is 0 if never assigned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Selecciona los registros necesarios para popular los controles dado el campo Llave. 
        'Parámetros de entrada: Identificador campo llave 
        '-------------------------------------------------------------------------------------------------------------------------------------
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDPrioridadReabasto, Nombre, CadenaPrioridad"
        strSQL &= " FROM PrioridadReabasto"
        ' Being an Int32, the key concatenates as digits only, e.g. 7 gives "WHERE
        ' IDPrioridadReabasto = 7".
        strSQL &= " WHERE IDPrioridadReabasto = " & IDPrioridadReabasto.ToString()


        Dim dsDatos As DataSet = objDatos.SeleccionaDB(strSQL, "PrioridadReabasto")

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Selecciona los registros de búsqueda sobre la tabla PrioridadReabasto en la clase EntidadGenerica_Class. 
        'Parámetros de entrada: 
        '-------------------------------------------------------------------------------------------------------------------------------------
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL as String

        strSQL = "SELECT IDPrioridadReabasto"
        If bAlias Then
            strSQL &= " Identificador"
        End If
        strSQL &= " ,Nombre,CadenaPrioridad"
        strSQL &= " FROM PrioridadReabasto"
        ' The always-true condition lets each search case append " AND ..." the same way; if
        ' CampoBusca matches none of the cases, no filter is added and every row comes back
        ' ordered.
        strSQL &= " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDPrioridadReabasto"
                ' Val reads only the leading number of ValorBusca, so "12abc" becomes 12 and
                ' non-numeric text becomes 0; the invariant culture keeps a period as decimal
                ' separator.
                strSQL &= " AND IDPrioridadReabasto = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Nombre"
                ' Single quotes are doubled so the value stays inside the literal, and the
                ' trailing % makes a prefix match, e.g. "Al" gives Nombre LIKE 'Al%'; an empty
                ' value matches every non-null name.
                strSQL &= " AND " & "Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "CadenaPrioridad"
                strSQL &= " AND " & "CadenaPrioridad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= _ClausulaOrden()

        Dim dsDatos As DataSet = objDatos.SeleccionaDB(strSQL, "PrioridadReabasto")

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dsDatos
    End Function

    ''' <summary>
    ''' Copies the first row found for the current key into the properties; when no row matches,
    ''' _Err is set and the properties keep their earlier values.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Selecciona sobre la llave y asigna a las propiedades de la clase para ser utilizados. 
        'Parámetros de entrada: 
        '-------------------------------------------------------------------------------------------------------------------------------------

        Dim dsDatos As DataSet = _SeleccionaLlave()
        Dim dtDatos As DataTable
        ' On a failed query the table is never read, so dtDatos stays Nothing and the properties
        ' are untouched.
        If Not _Err Then

            dtDatos = dsDatos.Tables(0)

            If dtDatos.Rows.Count > 0 Then
                IDPrioridadReabasto = dtDatos.Rows(0)("IDPrioridadReabasto")
                Nombre = dtDatos.Rows(0)("Nombre")
                CadenaPrioridad = dtDatos.Rows(0)("CadenaPrioridad")
            Else
                ' An empty result is reported as an error with the missing key in the message, so
                ' callers can treat not found like a query failure.
                _Err = True
                _ErrorStr = "Falta información en la entidad PrioridadReabasto para el IDPrioridadReabasto " & IDPrioridadReabasto.ToString()
            End If
        End If

        ' Both objects are disposed after use; the checks for Nothing cover the error path where
        ' dtDatos was never assigned.
        If dsDatos IsNot Nothing Then
            dsDatos.Dispose()
        End If
        dsDatos = Nothing
        If dtDatos IsNot Nothing Then
            dtDatos.Dispose()
        End If
        dtDatos = Nothing
    End Sub

    Private Enum TipoBusqueda
        IDPrioridadReabasto
        Nombre
        CadenaPrioridad
    End Enum
    Private Enum TipoBusquedaAlias
        IDPrioridadReabasto
        Nombre
    End Enum

    ''' <summary>
    ''' Returns the whole table in the order set by CampoOrdena and TipoOrdena.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        ' Almacena los datos generales de la tabla
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        '-------------------------------------------------------------------------------------------------------------------------------------
        ' Muestra la informacion del registro llave
        '-------------------------------------------------------------------------------------------------------------------------------------
        Return _SeleccionaLlave()
    End Function

    ''' <summary>
    ''' Set CampoBusca and ValorBusca before calling, since they decide the WHERE clause.
    ''' </summary>
    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Selecciona los registros que cumplen el criterio de búsqueda. 
        'Parámetros de entrada: 
        '-------------------------------------------------------------------------------------------------------------------------------------
        Return _SeleccionaBusca(bAlias)
        
    End Function

    ''' <summary>
    ''' Set IDPrioridadReabasto first, then check _Err before using Nombre or CadenaPrioridad.
    ''' </summary>
    Public Sub SeleccionaProceso()
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Método que actualiza las propiedades de la clase a partir de la llave y las coloca en las propiedades.
        'Parámetros de entrada: 
        '-------------------------------------------------------------------------------------------------------------------------------------
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' Hands the base class a comma-separated list of searchable columns for the control; alias
    ''' mode offers only IDPrioridadReabasto and Nombre, leaving out CadenaPrioridad.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional bAlias As Boolean = false)
        '-------------------------------------------------------------------------------------------------------------------------------------
        'Descripción: Popula una combo con nombre de columnas de la tabla que tengan la propiedad de Búsqueda. 
        'Parámetros de entrada: Control de tipo ComboBox.
        '-------------------------------------------------------------------------------------------------------------------------------------
        If Not bAlias Then
            _ComboBusqueda("IDPrioridadReabasto,Nombre,CadenaPrioridad", ddlBusqueda)
        Else
            _ComboBusqueda("IDPrioridadReabasto,Nombre", ddlBusqueda)
        End If

    End Sub

End Class
