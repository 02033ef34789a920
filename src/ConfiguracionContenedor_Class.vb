' Maps one row of the ConfiguracionContenedor table, keyed by warehouse, company and container
' type, to properties, and builds SQL text to insert, update, delete and select it. Each operation
' gets a database object from TipoDB, runs its statement either alone or on the shared Comando
' once one is assigned, and copies that object's Err and ErrorStr into the inherited error fields
' for the caller to check. Selects join BodegaCompania, Bodega, Compania, TipoContenedor and
' Etiqueta to get display names. They order by a caller-given column list only after _OrdenValido
' accepts it. SeleccionaProceso loads one keyed row back into the properties, including the
' read-only names.
Imports System.Text.RegularExpressions

Public Class ConfiguracionContenedor_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command passed to every EjecutaDB and SeleccionaDB call once the Comando setter has run, so
    ''' several entities can share one transaction.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True only through the Comando setter. No shown code sets it back, so every later
    ''' call on this instance goes through the shared command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    ''' <summary>
    ''' Stored as String even though the IDCompania property reads and writes Long, so each get and
    ''' set goes through an implicit conversion.
    ''' </summary>
    Private _IDCompania As String
    Private _IDTipoContenedor As Integer
    Private _IDEtiqueta As Integer
    Private _MezclarOrigen As String
    Private _MezclarDestino As String
    Private _MezclarEstadoCalidad As String
    Private _AsociaArmadoCompleto As String

    ''' <summary>
    ''' The four name fields are filled only by _SeleccionaProceso from the joined tables. Until it
    ''' succeeds they stay Nothing.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoContenedor As String
    Private _NombreEtiqueta As String

    ''' <summary>
    ''' Ordinals 0 to 5 follow the same order as the comma-separated list that ComboBusqueda passes,
    ''' so a list position maps back to the same search field name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoContenedor
        TipoContenedor
        IDEtiqueta
        Etiqueta
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            ' Assigning any command, even Nothing, switches the instance to transactional mode.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(value As Long)
            _IDBodega = value
        End Set
    End Property
    ''' <summary>
    ''' Part of the composite key. A value of 0 also means "no company filter" in the list selects.
    ''' </summary>
    Public Property IDCompania As Long
        Get
            Return _IDCompania
        End Get
        Set(value As Long)
            _IDCompania = value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(value As Integer)
            _IDTipoContenedor = value
        End Set
    End Property
    Public Property MezclarOrigen() As String
        Get
            Return _MezclarOrigen
        End Get
        Set(ByVal Value As String)
            _MezclarOrigen = Value
        End Set
    End Property
    Public Property MezclarEstadoCalidad() As String
        Get
            Return _MezclarEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _MezclarEstadoCalidad = Value
        End Set
    End Property
    Public Property MezclarDestino() As String
        Get
            Return _MezclarDestino
        End Get
        Set(ByVal Value As String)
            _MezclarDestino = Value
        End Set
    End Property
    Public Property AsociaArmadoCompleto() As String
        Get
            Return _AsociaArmadoCompleto
        End Get
        Set(ByVal Value As String)
            _AsociaArmadoCompleto = Value
        End Set
    End Property
    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(value As Integer)
            _IDEtiqueta = value
        End Set
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property
    Public ReadOnly Property NombreEtiqueta() As String
        Get
            Return _NombreEtiqueta
        End Get
    End Property
    Private Function _OrdenValido() As Boolean
        ' Rejects ordering when either the column list or the direction is unset. The
        ' non-short-circuit Or evaluates both comparisons.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        ' Matches a plain identifier optionally qualified by one alias, such as IDBodega or
        ' CC.IDBodega.
        Dim strIdent As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?"
        ' Accepts only comma-separated identifiers with optional spaces. "CC.IDBodega, B.Nombre"
        ' passes, while "CC.IDBodega;x" or "Nombre desc" fails, so only checked text reaches the
        ' ORDER BY clause.
        If Not Regex.IsMatch(CStr(CampoOrdena), "^\s*" & strIdent & "(\s*,\s*" & strIdent & ")*\s*$") Then Return False
        ' The direction is compared trimmed and upper-cased, so " asc " is accepted. The selects
        ' still append the untrimmed TipoOrdena.
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        Return strTipo = "ASC" OrElse strTipo = "DESC"
    End Function
    ''' <summary>
    ''' Inserts a new row from the current properties. Numeric keys are written as plain numbers and
    ''' the four text flags are single-quoted with embedded apostrophes doubled, so O'Neil becomes
    ''' 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO ConfiguracionContenedor (IDBodega,IDCompania,IDTipoContenedor,IDEtiqueta,"
        strSQL += " MezclarOrigen,MezclarDestino,MezclarEstadoCalidad,AsociaArmadoCompleto)"
        strSQL += " VALUES ("
        strSQL += Me.IDBodega.ToString & ","
        strSQL += Me.IDCompania.ToString & ","
        strSQL += Me.IDTipoContenedor.ToString & ","
        strSQL += Me.IDEtiqueta.ToString & ",'"
        strSQL += Replace(Me.MezclarOrigen, "'", "''") & "','"
        strSQL += Replace(Me.MezclarDestino, "'", "''") & "','"
        strSQL += Replace(Me.MezclarEstadoCalidad, "'", "''") & "','"
        strSQL += Replace(Me.AsociaArmadoCompleto, "'", "''") & "')"


        ' The same branch appears in every operation. With a shared command the statement joins
        ' the caller's transaction, otherwise the database object runs it on its own.
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        ' Errors are not thrown here. Callers must read the inherited error fields after each
        ' call.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes by the three-part key only. IDEtiqueta and the text flags play no part in which row
    ''' is removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object

        DB = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE " & _
                               "FROM ConfiguracionContenedor"
        strSQL += " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND IDCompania = " & Me.IDCompania.ToString
        strSQL += " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString


        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Rewrites the label and the four text flags of the row that matches the three key properties.
    ''' The key columns themselves cannot be changed by this statement.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object

        DB = TipoDB("strConnSQL")

        Dim strSQL As String = "UPDATE ConfiguracionContenedor SET "

        strSQL += " IDEtiqueta = " & Me.IDEtiqueta.ToString & ","
        strSQL += " MezclarOrigen = '" & Replace(Me.MezclarOrigen, "'", "''") & "',"
        strSQL += " MezclarDestino = '" & Replace(Me.MezclarDestino, "'", "''") & "',"
        strSQL += " MezclarEstadoCalidad = '" & Replace(Me.MezclarEstadoCalidad, "'", "''") & "',"
        strSQL += " AsociaArmadoCompleto = '" & Replace(Me.AsociaArmadoCompleto, "'", "''") & "'"

        strSQL += " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND IDCompania = " & Me.IDCompania.ToString
        strSQL += " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString


        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Me.Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Lists all configurations, narrowed to one company only when IDCompania is non-zero. Because
    ''' every join is INNER, a row whose warehouse-company pair, container type or label has no
    ''' match in its table is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object
        Dim DDS As DataSet

        DB = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL += " CC.IDEtiqueta, E.Nombre AS NombreEtiqueta, CC.MezclarOrigen, CC.MezclarDestino, CC.MezclarEstadoCalidad, CC.AsociaArmadoCompleto"
        strSQL += " FROM ConfiguracionContenedor AS CC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " Etiqueta AS E ON CC.IDEtiqueta = E.IDEtiqueta"
        ' The always-true condition lets each optional filter start with AND regardless of whether
        ' an earlier one was added.
        strSQL += " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            strSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If

        ' Falls back to key order when no valid ordering was given, so an unchecked CampoOrdena is
        ' never inserted into the SQL.
        If Not _OrdenValido() Then
            strSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoContenedor"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If


        If _EsTransaccion Then
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor", Me.Comando)
        Else
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor")
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr


        Return DDS
    End Function
    ''' <summary>
    ''' Fetches at most the one row matching the full key, with the same joined names as the list
    ''' selects and no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object
        Dim DDS As DataSet

        DB = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT  CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL += " CC.IDEtiqueta, E.Nombre AS NombreEtiqueta, CC.MezclarOrigen, CC.MezclarDestino, CC.MezclarEstadoCalidad, CC.AsociaArmadoCompleto"
        strSQL += " FROM ConfiguracionContenedor AS CC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " Etiqueta AS E ON CC.IDEtiqueta = E.IDEtiqueta"
        strSQL += " WHERE CC.IDBodega = " & Me.IDBodega.ToString
        strSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        strSQL += " AND CC.IDTipoContenedor = " & Me.IDTipoContenedor.ToString

        If _EsTransaccion Then
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor", Me.Comando)
        Else
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DDS
    End Function
    ''' <summary>
    ''' Adds a single filter chosen by CampoBusca on top of the optional company filter. A
    ''' CampoBusca value not handled by the Select Case adds no filter and returns every row for the
    ''' company.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object
        Dim DDS As DataSet

        DB = TipoDB("strConnSQL")

        Dim strSQL As String
        strSQL = "SELECT CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL += " CC.IDEtiqueta, E.Nombre AS NombreEtiqueta, CC.MezclarOrigen, CC.MezclarDestino, CC.MezclarEstadoCalidad, CC.AsociaArmadoCompleto"
        strSQL += " FROM ConfiguracionContenedor AS CC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " Etiqueta AS E ON CC.IDEtiqueta = E.IDEtiqueta"

        strSQL += " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            strSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If

        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads the leading number of the text, so "12abc" gives 12 and "abc" gives 0,
                ' which keeps the comparison numeric.
                strSQL += " AND CC.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                ' The name filters are prefix matches: ValorBusca "Cen" becomes LIKE 'Cen%'.
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            ' The IDCompania and Compania branches are not in the list that ComboBusqueda passes,
            ' so they apply only when CampoBusca is set to them some other way.
            Case "IDCompania"
                strSQL += " AND CC.IDCompania = " & Val(ValorBusca).ToString
            Case "Compania"
                strSQL += " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoContenedor"
                strSQL += " AND CC.IDTipoContenedor = " & Val(ValorBusca).ToString
            Case "TipoContenedor"
                strSQL += " AND TC.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEtiqueta"
                strSQL += " AND CC.IDEtiqueta = " & Val(ValorBusca).ToString
            Case "Etiqueta"
                strSQL += " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            strSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoContenedor"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If


        If _EsTransaccion Then
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor", Me.Comando)
        Else
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor")
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DDS
    End Function
    ''' <summary>
    ''' Loads the row for the current key into the properties and the read-only names. An empty
    ''' result is turned into an error whose text ends with the key values, for example 3,1,7.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DDS As DataSet
        Dim DDT As DataTable

        DDS = _SeleccionaLlave()

        ' When the query itself failed, DDT is never assigned and the properties keep their
        ' previous values.
        If Not _Err Then
            DDT = DDS.Tables(0)

            ' Only the first row is read. With the full key in the WHERE clause there is at most
            ' one match.
            If DDT.Rows.Count > 0 Then
                With DDT.Rows(0)
                    Me.IDBodega = .Item("IDBodega")
                    _NombreBodega = .Item("NombreBodega")
                    Me.IDCompania = .Item("IDCompania")
                    _NombreCompania = .Item("NombreCompania")
                    Me.IDTipoContenedor = .Item("IDTipoContenedor")
                    _NombreTipoContenedor = .Item("NombreTipoContenedor")
                    Me.IDEtiqueta = .Item("IDEtiqueta")
                    _NombreEtiqueta = .Item("NombreEtiqueta")
                    Me.MezclarOrigen = .Item("MezclarOrigen")
                    Me.MezclarDestino = .Item("MezclarDestino")
                    Me.MezclarEstadoCalidad = .Item("MezclarEstadoCalidad")
                    Me.AsociaArmadoCompleto = .Item("AsociaArmadoCompleto")
                End With
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionContenedor para el IDBodega,IDCompania,IDTipoContenedor "
                _ErrorStr += Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoContenedor.ToString
            End If

        End If

        ' The DataSet and table are disposed here, so callers get the data only through the
        ' properties.
        If DDS IsNot Nothing Then
            DDS.Dispose()
            DDS = Nothing
        End If

        If DDT IsNot Nothing Then
            DDT.Dispose()
            DDT = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Filters by warehouse and company, each only when non-zero, and ignores CampoBusca. With both
    ''' at 0 it returns every configuration.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim DB As Object
        Dim DDS As DataSet

        DB = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT  CC.IDBodega, B.Nombre AS NombreBodega, CC.IDCompania, C.Nombre AS NombreCompania, CC.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL += " CC.IDEtiqueta, E.Nombre AS NombreEtiqueta, CC.MezclarOrigen, CC.MezclarDestino, CC.MezclarEstadoCalidad, CC.AsociaArmadoCompleto"
        strSQL += " FROM ConfiguracionContenedor AS CC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CC.IDBodega = BC.IDBodega AND CC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoContenedor AS TC ON CC.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL += " Etiqueta AS E ON CC.IDEtiqueta = E.IDEtiqueta"
        strSQL += " WHERE 1 = 1"
        If Me.IDBodega <> 0 Then
            strSQL += " AND CC.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL += " AND CC.IDCompania = " & Me.IDCompania.ToString
        End If


        If Not _OrdenValido() Then
            strSQL += " ORDER BY CC.IDBodega,CC.IDCompania,CC.IDTipoContenedor"
        Else
            strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If


        If _EsTransaccion Then
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor", Me.Comando)
        Else
            DDS = DB.SeleccionaDB(strSQL, "ConfiguracionContenedor")
        End If


        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return DDS
    End Function
    ''' <summary>
    ''' Turns a search-type ordinal into the field name that _SeleccionaBusca recognises. For
    ''' example, 3 gives "TipoContenedor".
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDTipoContenedor
                Return "IDTipoContenedor"
            Case TipoBusqueda.TipoContenedor
                Return "TipoContenedor"
            Case TipoBusqueda.IDEtiqueta
                Return "IDEtiqueta"
            Case TipoBusqueda.Etiqueta
                Return "Etiqueta"

        End Select
        ' Any value outside 0 to 5 yields Nothing, which _SeleccionaBusca treats as no search
        ' filter.
        Return Nothing
    End Function
    ''' <summary>
    ''' The public members below only forward to the private implementations, so behaviour changes
    ''' belong in the underscore methods.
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
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    ''' <summary>
    ''' The list order given here must stay aligned with the TipoBusqueda enum, or ComboSeleccion
    ''' will return the wrong field name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoContenedor,TipoContenedor,IDEtiqueta,Etiqueta", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
End Class
