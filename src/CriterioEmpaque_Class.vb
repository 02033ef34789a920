' Stores and queries packing-criteria rows in the CriterioEmpaque table, each keyed by
' IDTipoEmpaque, IDCompania and IDProducto, with three Mezclar text columns. Callers set the
' public properties and then call a public method, which forwards to a private one. That method
' builds literal SQL text and runs it through the object returned by TipoDB("strConnSQL"). It then
' copies that object's Err and ErrorStr into _Err and _ErrorStr, so callers check those after
' every call. Assigning Comando makes later statements run on that command, and SeleccionaProceso
' loads one row back into the properties.
#Region "Imports"

Imports System.Data
Imports System.Text.RegularExpressions

#End Region

Public Class CriterioEmpaque_Class
#Region "Declaraciones"
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command passed to EjecutaDB and SeleccionaDB while _EsTransaccion is True, so this entity's
    ''' statements run inside a caller's transaction.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter sets this flag, and nothing here resets it, not even Reinicia. Once
    ''' Comando has been assigned, every later statement uses it, even if the value assigned was
    ''' Nothing.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDTipoEmpaque As Integer
    Private _IDCompania As Integer
    ''' <summary>
    ''' No member of this class assigns this field, so it keeps Integer's default of 0, and that 0
    ''' is the value _Agrega writes.
    ''' </summary>
    Private _IDTipoUbicacion As Integer
    Private _IDProducto As String
    Private _MezclarProducto As String
    Private _MezclarLote As String
    Private _MezclarEstadoCalidad As String
    Private _NombreTipoEmpaque As String
    Private _NombreCompania As String
    Private _NombreProducto As String

    ''' <summary>
    ''' The ordinals run from 0 to 6 in declaration order, and _ComboSeleccion maps them to the
    ''' field names that _SeleccionaBusca recognises in CampoBusca.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoEmpaque
        TipoEmpaque
        IDProducto
        Producto
        MezclarProducto
        MezclarLote
        MezclarEstadoCalidad
    End Enum
#End Region

#Region "Propiedades"

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Raising the flag here means a caller has to assign Comando before the first
            ' statement it wants inside the transaction.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDTipoEmpaque() As Integer
        Get
            Return _IDTipoEmpaque
        End Get
        Set(ByVal value As Integer)
            _IDTipoEmpaque = value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Integer)
            _IDCompania = value
        End Set
    End Property
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal value As String)
            _IDProducto = value
        End Set
    End Property
    Public Property MezclarProducto() As String
        Get
            Return _MezclarProducto
        End Get
        Set(ByVal value As String)
            _MezclarProducto = value
        End Set
    End Property
    Public Property MezclarLote() As String
        Get
            Return _MezclarLote
        End Get
        Set(ByVal value As String)
            _MezclarLote = value
        End Set
    End Property
    Public Property MezclarEstadoCalidad() As String
        Get
            Return _MezclarEstadoCalidad
        End Get
        Set(ByVal value As String)
            _MezclarEstadoCalidad = value
        End Set
    End Property

    ''' <summary>
    ''' The three Nombre properties are read-only; only _SeleccionaProceso fills them, from the
    ''' joined lookup tables.
    ''' </summary>
    Public ReadOnly Property NombreTipoEmpaque() As String
        Get
            Return _NombreTipoEmpaque
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property

#End Region

#Region "Procedimientos"

    ''' <summary>
    ''' Inserts one row from the current property values. Text values go inside quotes with each '
    ''' doubled, so IDProducto A'B is written as 'A''B'. Replace returns Nothing for a Nothing
    ''' argument, and concatenation turns that into '' in the statement.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO CriterioEmpaque(IDTipoEmpaque, IDCompania, IDTipoUbicacion,"
        strSQL = strSQL & "IDProducto, MezclarProducto, MezclarLote, MezclarEstadoCalidad)"
        strSQL = strSQL & " VALUES (" & IDTipoEmpaque.ToString & ","
        strSQL = strSQL & IDCompania.ToString & "," & _IDTipoUbicacion.ToString & ",'"
        strSQL = strSQL & Replace(IDProducto, "'", "''") & "','"
        strSQL = strSQL & Replace(MezclarProducto, "'", "''") & "','" & Replace(MezclarLote, "'", "''") & "','" & Replace(MezclarEstadoCalidad, "'", "''") & "')"

        ' The same two-way branch appears in every statement method; with the flag set, the
        ' statement shares the caller's command and transaction instead of running alone.
        If _EsTransaccion Then
            objDatos.EjecutaDB(strSQL, Comando)
        Else
            objDatos.EjecutaDB(strSQL)
        End If

        ' Failures are not thrown here; they are only recorded, so a caller that skips checking
        ' Err carries on after a failed statement.
        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the single row matched by the full composite key. A key with no matching row
    ''' produces no error from this code.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM CriterioEmpaque"
        strSQL = strSQL & " WHERE IDTipoEmpaque = " & IDTipoEmpaque.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion Then
            objDatos.EjecutaDB(strSQL, Comando)
        Else
            objDatos.EjecutaDB(strSQL)
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr
    End Sub

    ''' <summary>
    ''' Updates only the three Mezclar columns. The key columns appear only in the WHERE clause, so
    ''' changing a key means Elimina followed by Agrega.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE CriterioEmpaque"
        strSQL = strSQL & " SET MezclarProducto   = '" & Replace(MezclarProducto, "'", "''") & "',"
        strSQL = strSQL & " MezclarLote           = '" & Replace(MezclarLote, "'", "''") & "',"
        strSQL = strSQL & " MezclarEstadoCalidad  = '" & Replace(MezclarEstadoCalidad, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDTipoEmpaque = " & IDTipoEmpaque.ToString
        strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion Then
            objDatos.EjecutaDB(strSQL, Comando)
        Else
            objDatos.EjecutaDB(strSQL)
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists criteria joined to their type, company and product names. The INNER JOINs leave out
    ''' any row whose IDs have no match in TipoEmpaque, Compania or Producto.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim dtsEntidad As DataSet
        Dim strSQL As String

        strSQL = "SELECT CE.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, CE.IDCompania, C.Nombre AS NombreCompania, CE.IDProducto, P.Nombre AS NombreProducto, "
        strSQL = strSQL & " CE.MezclarProducto, CE.MezclarLote, CE.MezclarEstadoCalidad"
        strSQL = strSQL & " FROM CriterioEmpaque AS CE INNER JOIN"
        strSQL = strSQL & " TipoEmpaque AS TE ON CE.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CE.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON CE.IDProducto = P.IDProducto"
        ' WHERE 1 = 1 lets the optional filters below always start with AND.
        strSQL = strSQL & " WHERE 1 = 1"
        ' An IDCompania of 0 means no company filter, so rows for every company are returned.
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND CE.IDCompania = " & IDCompania.ToString
        End If
        ' Unlike _SeleccionaBuscaGeneral, this query has no default order, so an empty CampoOrdena
        ' makes it return Nothing with _Err set and run no query.
        Dim strOrdena As String = _ClausulaOrdena()
        If strOrdena Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad CriterioEmpaque"
            Return Nothing
        End If
        strSQL = strSQL & strOrdena

        If _EsTransaccion Then
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque", Comando)
        Else
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque")
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Same joined SELECT as _Selecciona, narrowed by the full composite key. It returns at most
    ''' the rows for that key and adds no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim dtsEntidad As DataSet
        Dim strSQL As String

        strSQL = "SELECT CE.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, CE.IDCompania, C.Nombre AS NombreCompania, CE.IDProducto, P.Nombre AS NombreProducto, "
        strSQL = strSQL & " CE.MezclarProducto, CE.MezclarLote, CE.MezclarEstadoCalidad"
        strSQL = strSQL & " FROM CriterioEmpaque AS CE INNER JOIN"
        strSQL = strSQL & " TipoEmpaque AS TE ON CE.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CE.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON CE.IDProducto = P.IDProducto"
        strSQL = strSQL & " WHERE CE.IDTipoEmpaque = " & IDTipoEmpaque.ToString
        strSQL = strSQL & " AND CE.IDCompania = " & IDCompania.ToString
        strSQL = strSQL & " AND CE.IDProducto = '" & Replace(IDProducto, "'", "''") & "'"

        If _EsTransaccion Then
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque", Comando)
        Else
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque")
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Filters by CampoBusca and ValorBusca on top of the optional company filter. A CampoBusca
    ''' that matches no Case adds no filter, so every row passing the company filter is returned.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim dtsEntidad As DataSet
        Dim strSQL As String

        strSQL = "SELECT  CE.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, CE.IDCompania, C.Nombre AS NombreCompania, CE.IDProducto, P.Nombre AS NombreProducto, "
        strSQL = strSQL & " CE.MezclarProducto, CE.MezclarLote, CE.MezclarEstadoCalidad"
        strSQL = strSQL & " FROM CriterioEmpaque AS CE INNER JOIN"
        strSQL = strSQL & " TipoEmpaque AS TE ON CE.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        strSQL = strSQL & " Compania AS C ON CE.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " Producto AS P ON CE.IDProducto = P.IDProducto"
        strSQL = strSQL & " WHERE 1=1"
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND CE.IDCompania = " & IDCompania.ToString
        End If
        Select Case CampoBusca
            Case "IDTipoEmpaque"
                ' Val keeps only the leading number, so no other text from ValorBusca reaches the
                ' SQL: Val("12abc") gives 12, and Val("abc") gives 0, which matches no positive
                ' ID.
                strSQL = strSQL & " AND CE.IDTipoEmpaque = " & Val(ValorBusca)
            Case "TipoEmpaque"
                ' Text searches are prefix matches: ValorBusca Caj becomes LIKE 'Caj%'. Any % or _
                ' typed by the user still acts as a LIKE wildcard, since only quotes are doubled.
                strSQL = strSQL & " AND TE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' The IDCompania and Compania cases have no TipoBusqueda value, so ComboSeleccion
            ' never produces these two names.
            Case "IDCompania"
                strSQL = strSQL & " AND CE.IDCompania = " & Val(ValorBusca)
            Case "Compania"
                strSQL = strSQL & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDProducto"
                strSQL = strSQL & " AND CE.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Producto"
                strSQL = strSQL & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "MezclarProducto"
                strSQL = strSQL & " AND MezclarProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "MezclarLote"
                strSQL = strSQL & " AND MezclarLote LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "MezclarEstadoCalidad"
                strSQL = strSQL & " AND MezclarEstadoCalidad LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' Returning Nothing here skips the query entirely; the caller sees only _Err and
        ' _ErrorStr.
        Dim strOrdena As String = _ClausulaOrdena()
        If strOrdena Is Nothing Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido para la entidad CriterioEmpaque"
            Return Nothing
        End If
        strSQL = strSQL & strOrdena

        If _EsTransaccion Then
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque", Comando)
        Else
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque")
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Reads the row for the current key through _SeleccionaLlave and copies every column into the
    ''' properties, including the read-only names. Each column must be non-null, because CType of
    ''' DBNull.Value to Integer or String throws. If no row is found, the properties are left
    ''' unchanged and _Err is set.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsEntidad As DataSet
        Dim dttEntidad As DataTable

        dtsEntidad = _SeleccionaLlave()
        If Not _Err Then
            ' Only the first table is read, and only its first row, since the key identifies one
            ' row.
            dttEntidad = dtsEntidad.Tables(0)

            If dttEntidad.Rows.Count > 0 Then
                IDTipoEmpaque = CType(dttEntidad.Rows(0)("IDTipoEmpaque"), Integer)
                _NombreTipoEmpaque = CType(dttEntidad.Rows(0)("NombreTipoEmpaque"), String)
                IDCompania = CType(dttEntidad.Rows(0)("IDCompania"), Integer)
                _NombreCompania = CType(dttEntidad.Rows(0)("NombreCompania"), String)
                IDProducto = CType(dttEntidad.Rows(0)("IDProducto"), String)
                _NombreProducto = CType(dttEntidad.Rows(0)("NombreProducto"), String)
                MezclarProducto = CType(dttEntidad.Rows(0)("MezclarProducto"), String)
                MezclarLote = CType(dttEntidad.Rows(0)("MezclarLote"), String)
                MezclarEstadoCalidad = CType(dttEntidad.Rows(0)("MezclarEstadoCalidad"), String)
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CriterioEmpaque para el IDTipoEmpaque " & IDTipoEmpaque.ToString & _
                        " IDCompania " & IDCompania.ToString & " IDProducto " & IDProducto
            End If

        End If

        ' dttEntidad is assigned only when the query succeeded, so each dispose step is guarded
        ' against Nothing on its own.
        If Not dtsEntidad Is Nothing Then
            dtsEntidad.Dispose()
            dtsEntidad = Nothing
        End If
        If Not dttEntidad Is Nothing Then
            dttEntidad.Dispose()
            dttEntidad = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reads the table directly without joins and also returns IDTipoUbicacion. Each key property
    ''' filters only when set: Integers must be nonzero, and IDProducto must be non-empty, because
    ''' VB compares Nothing and "" as equal.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDatos As Object = TipoDB("strConnSQL")
        Dim dtsEntidad As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDTipoEmpaque, IDCompania, IDTipoUbicacion, IDProducto, MezclarProducto,"
        strSQL = strSQL & " MezclarLote, MezclarEstadoCalidad"
        strSQL = strSQL & " FROM CriterioEmpaque"
        strSQL = strSQL & " WHERE 1=1"

        If Me.IDTipoEmpaque <> 0 Then
            strSQL = strSQL & " AND IDTipoEmpaque = " & IDTipoEmpaque.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND IDCompania = " & IDCompania.ToString
        End If
        If Me.IDProducto <> Nothing Then
            strSQL = strSQL & " AND IDProducto = '" & Replace(IDProducto, "'", "''") & "'"
        End If

        ' If either ordering property is empty, the default key order is used instead of failing
        ' as _Selecciona does. For example, CampoOrdena Nombre with an empty TipoOrdena still
        ' sorts by the key.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDTipoEmpaque, IDCompania, IDProducto"
        Else
            Dim strOrdena As String = _ClausulaOrdena()
            If strOrdena Is Nothing Then
                _Err = True
                _ErrorStr = "Criterio de ordenamiento no válido para la entidad CriterioEmpaque"
                Return Nothing
            End If
            strSQL = strSQL & strOrdena
        End If
        If _EsTransaccion Then
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque", Comando)
        Else
            dtsEntidad = objDatos.SeleccionaDB(strSQL, "CriterioEmpaque")
        End If

        _Err = objDatos.Err
        _ErrorStr = objDatos.ErrorStr

        Return dtsEntidad
    End Function

    ''' <summary>
    ''' Builds the ORDER BY text, or returns Nothing when the input does not fit. TipoOrdena must be
    ''' empty, ASC or DESC in any case. Each comma-separated part of CampoOrdena must be an optional
    ''' alias and dot, a column name optionally in brackets, and an optional ASC or DESC. So
    ''' "TE.Nombre, CE.IDProducto" with DESC gives " ORDER BY TE.Nombre, CE.IDProducto DESC", and
    ''' "Nombre)" is rejected.
    ''' </summary>
    Private Function _ClausulaOrdena() As String
        ' If() turns a Nothing property into an empty string, so Trim never runs on Nothing.
        Dim strCampo As String = If(CampoOrdena, String.Empty).Trim()
        Dim strTipo As String = If(TipoOrdena, String.Empty).Trim()

        If strCampo = String.Empty OrElse Not Regex.IsMatch(strTipo, "^(ASC|DESC)?$", RegexOptions.IgnoreCase) Then
            Return Nothing
        End If
        For Each strParte As String In strCampo.Split(","c)
            If Not Regex.IsMatch(strParte.Trim(), "^(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?$", RegexOptions.IgnoreCase) Then
                Return Nothing
            End If
        Next

        ' TipoOrdena is appended once, after the whole list, so in SQL it applies only to the last
        ' column.
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    ''' <summary>
    ''' Maps a TipoBusqueda ordinal to the CampoBusca name: 3 gives Producto, which _SeleccionaBusca
    ''' filters as P.Nombre LIKE. Any value outside 0 to 6 leaves strCampo unassigned, so Nothing is
    ''' returned.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strCampo As String

        Select Case Seleccion
            Case TipoBusqueda.IDTipoEmpaque
                strCampo = "IDTipoEmpaque"
            Case TipoBusqueda.TipoEmpaque
                strCampo = "TipoEmpaque"
            Case TipoBusqueda.IDProducto
                strCampo = "IDProducto"
            Case TipoBusqueda.Producto
                strCampo = "Producto"
            Case TipoBusqueda.MezclarProducto
                strCampo = "MezclarProducto"
            Case TipoBusqueda.MezclarLote
                strCampo = "MezclarLote"
            Case TipoBusqueda.MezclarEstadoCalidad
                strCampo = "MezclarEstadoCalidad"
        End Select

        Return strCampo
    End Function

    ''' <summary>
    ''' Clears the keys, the Mezclar fields and the error state before the instance is reused. It
    ''' leaves the Nombre fields, Comando, _EsTransaccion and _IDTipoUbicacion as they were.
    ''' Assigning Nothing to an Integer property stores 0.
    ''' </summary>
    Private Sub _Reinicia()
        IDTipoEmpaque = Nothing
        IDCompania = Nothing
        IDProducto = Nothing

        MezclarProducto = Nothing
        MezclarLote = Nothing
        MezclarEstadoCalidad = Nothing

        _Err = Nothing
        _ErrorStr = Nothing
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' The public methods only forward to the private ones, so the SQL behaviour and error
    ''' reporting are those described there.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Callers should check Err after this call, since a failure leaves the properties as they were
    ''' before.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
#End Region

#Region "Funciones"

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The four names given here are, in order, the names of the first four TipoBusqueda
        ' ordinals, the same names _ComboSeleccion returns for 0 to 3.
        _ComboBusqueda("IDTipoEmpaque, TipoEmpaque, IDProducto, Producto", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

#Region "Reiniciar"

    Public Sub Reinicia()
        _Reinicia()
    End Sub

#End Region


End Class
