''' <summary>
''' Maps rows of the SalidaTransaccion link table, each pairing an IDTipoSalida with an
''' IDTipoTransaccion, to and from the database. Callers set the two IDs and then call Agrega,
''' Elimina, SeleccionaLlave or SeleccionaProceso. The public members only forward to private ones.
''' Those build SQL text, run it through the object from TipoDB("strConnSQL"), and copy its Err and
''' ErrorStr into _Err and _ErrorStr after each statement. Selects join TipoSalida and
''' TipoTransaccion to add their Nombre columns. SeleccionaBusca filters on CampoBusca and
''' ValorBusca, and both Selecciona and SeleccionaBusca append the sort from _Ordena.
''' </summary>
Public Class SalidaTransaccion_Class
    Inherits EntidadGenerica_Class
#Region "Propiedades"
    Private _IDTipoSalida As Integer
    Private _IDTipoTransaccion As Integer
    ''' <summary>
    ''' _NombreTipoSalida and _NombreTipoTransaccion are written only by _SeleccionaProceso, from
    ''' the joined Nombre columns; with no setter they keep the last loaded names even after the IDs
    ''' change.
    ''' </summary>
    Private _NombreTipoSalida As String
    Private _NombreTipoTransaccion As String

    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(value As Integer)
            _IDTipoSalida = value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property
    Public ReadOnly Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
    End Property
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property

#End Region
#Region "Métodos"

    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO SalidaTransaccion(IDTipoSalida,IDTipoTransaccion)"

        ' The integers go into the SQL as digits, so IDTipoSalida 3 and IDTipoTransaccion 7 give
        ' VALUES (3,7).
        strSQL &= " VALUES (" & IDTipoSalida.ToString & "," & IDTipoTransaccion.ToString & ")"

        DB.EjecutaDB(strSQL)

        ' Nothing is raised here; callers must read the error state after Agrega, since the DB
        ' object's values overwrite whatever an earlier call left.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM SalidaTransaccion"

        ' Both key columns are matched, so only the row for this exact pair is removed.
        strSQL &= " WHERE IDTipoSalida = " & IDTipoSalida.ToString
        strSQL &= " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

    End Sub
    ''' <summary>
    ''' Returns every link row with both names in a DataSet table named SalidaTransaccion; the INNER
    ''' joins leave out any link whose ID has no row in its lookup table.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT ST.IDTipoSalida, TS.Nombre AS NombreTipoSalida, ST.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"

        strSQL &= " FROM SalidaTransaccion AS ST INNER JOIN"
        strSQL &= " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"

        strSQL &= _Ordena()

        Dim Ds As DataSet = DB.SeleccionaDB(strSQL, "SalidaTransaccion")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT ST.IDTipoSalida, TS.Nombre AS NombreTipoSalida, ST.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"

        strSQL &= " FROM SalidaTransaccion AS ST INNER JOIN"
        strSQL &= " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"

        ' Same query as _Selecciona narrowed to the current pair and without ORDER BY;
        ' _SeleccionaProceso reads its first row.
        strSQL &= " WHERE ST.IDTipoSalida = " & IDTipoSalida.ToString
        strSQL &= " AND ST.IDTipoTransaccion = " & IDTipoTransaccion.ToString

        Dim Ds As DataSet = DB.SeleccionaDB(strSQL, "SalidaTransaccion")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT  ST.IDTipoSalida, TS.Nombre AS NombreTipoSalida, ST.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion"

        strSQL &= " FROM SalidaTransaccion AS ST INNER JOIN"
        strSQL &= " TipoSalida AS TS ON ST.IDTipoSalida = TS.IDTipoSalida INNER JOIN"
        strSQL &= " TipoTransaccion AS TT ON ST.IDTipoTransaccion = TT.IDTipoTransaccion"

        ' WHERE 1 = 1 lets each filter begin with AND, and keeps all rows when CampoBusca matches
        ' none of the four names.
        strSQL &= " WHERE 1 = 1"

        ' CampoBusca is compared with the TipoBusqueda member names, the same strings
        ' ComboSeleccion returns for indexes 0 to 3.
        Select Case CampoBusca
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDTipoSalida)
                ' ID searches go through _ValorEntero, so "15" filters on 15 while "abc" becomes =
                ' NULL, which matches no rows.
                strSQL &= " AND ST.IDTipoSalida = " & _ValorEntero(ValorBusca)
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.TipoSalida)
                ' Name searches are prefix matches: "Ven" becomes LIKE 'Ven%', with any single
                ' quote doubled first.
                strSQL &= " AND TS.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDTipoTransaccion)
                strSQL &= " AND ST.IDTipoTransaccion = " & _ValorEntero(ValorBusca)
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.TipoTransaccion)
                strSQL &= " AND TT.Nombre LIKE '" & _ValorTexto(ValorBusca) & "%'"
        End Select

        strSQL &= _Ordena()

        Dim Ds As DataSet = DB.SeleccionaDB(strSQL, "SalidaTransaccion")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Ds
    End Function
    Private Function _Ordena() As String
        ' Used when either sort setting is missing, the field is not in Campos, or the direction
        ' is not ASC or DESC after trimming and upper-casing, as with "up".
        Dim Defecto As String = " ORDER BY ST.IDTipoSalida, ST.IDTipoTransaccion"
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return Defecto
        End If
        Dim Campos() As String = {"IDTipoSalida", "NombreTipoSalida", "IDTipoTransaccion", "NombreTipoTransaccion", _
                                  "ST.IDTipoSalida", "TS.Nombre", "ST.IDTipoTransaccion", "TT.Nombre"}
        Dim Solicitado As String = CStr(CampoOrdena).Trim()
        ' Only the four listed columns (by output name or qualified column, as the list page
        ' sends them) can be sorted on. The match ignores case and returns the
        ' listed spelling, so " nombretiposalida" with "desc" yields " ORDER BY NombreTipoSalida
        ' DESC".
        Dim Campo As String = Array.Find(Campos, Function(c As String) String.Equals(c, Solicitado, StringComparison.OrdinalIgnoreCase))
        Dim Tipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        If Campo Is Nothing OrElse (Tipo <> "ASC" AndAlso Tipo <> "DESC") Then
            Return Defecto
        End If
        ' Both parts come from fixed values, a listed name and ASC or DESC, so no request text
        ' reaches the SQL here.
        Return " ORDER BY " & Campo & " " & Tipo
    End Function
    ''' <summary>
    ''' Reformatting the parsed number returns the integer's text, so " 42 " becomes 42; anything
    ''' unparsable yields the literal NULL.
    ''' </summary>
    Private Function _ValorEntero(ByVal Valor As String) As String
        Dim Numero As Integer
        If Integer.TryParse(Valor, Numero) Then
            Return Numero.ToString
        End If
        Return "NULL"
    End Function
    ''' <summary>
    ''' Doubles single quotes to keep the value inside the SQL string literal: O'Neil becomes
    ''' O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Function _ValorTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then
            Return Valor
        End If
        Return Valor.Replace("'", "''")
    End Function
#Region "Selecciona Tablas Relacionadas"

#End Region
#Region "Seleccion En Procesos"
    ''' <summary>
    ''' When the query errs the properties stay as they were; when it returns no rows _Err is set
    ''' with a message naming both IDs.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet

        Ds = _SeleccionaLlave()
        If Not _Err Then
            Dim _Tabla As DataTable
            _Tabla = Ds.Tables(0)
            If _Tabla.Rows.Count > 0 Then
                ' Only the first row is read.
                IDTipoSalida = CInt(_Tabla.Rows(0)("IDTipoSalida"))
                _NombreTipoSalida = CStr(_Tabla.Rows(0)("NombreTipoSalida"))
                IDTipoTransaccion = CInt(_Tabla.Rows(0)("IDTipoTransaccion"))
                _NombreTipoTransaccion = CStr(_Tabla.Rows(0)("NombreTipoTransaccion"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad SalidaTransaccion para el IDTipoSalida " & IDTipoSalida.ToString & " IDTipoTransaccion " & IDTipoTransaccion.ToString
            End If
        End If

    End Sub
#End Region
    Private Enum TipoBusqueda
        IDTipoSalida
        TipoSalida
        IDTipoTransaccion
        TipoTransaccion
    End Enum
    ''' <summary>
    ''' Maps a combo index 0 to 3 to the TipoBusqueda name SeleccionaBusca expects; any other index
    ''' falls through and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case 0
                Return [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDTipoSalida)
            Case 1
                Return [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.TipoSalida)
            Case 2
                Return [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDTipoTransaccion)
            Case 3
                Return [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.TipoTransaccion)
        End Select

    End Function


    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()

        _Elimina()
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
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The column list uses the same aliases the selects return.
        _ComboBusqueda("IDTipoSalida, NombreTipoSalida, IDTipoTransaccion, NombreTipoTransaccion", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region


End Class
