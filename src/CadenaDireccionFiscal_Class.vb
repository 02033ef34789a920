' Reads and writes rows of the CadenaDireccionFiscal table, which links an IDDestino to an
' IDCadena and an IDDireccionFiscal, and shows all three as names by joining the Destino table.
' Callers set the ID properties, then call a public method that forwards to its private
' counterpart. That method builds the SQL text, runs it through the object returned by
' TipoDB("strConnSQL") and copies that object's Err and ErrorStr into the inherited error fields.
' Every string value goes through SqlTexto before it is quoted, and the listing queries append
' OrdenSql. SeleccionaProceso is the only path that fills the read-only name properties.
Imports System.Text.RegularExpressions

Public Class CadenaDireccionFiscal_Class : Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Its member names are the search keys that _SeleccionaBusca compares CampoBusca against and
    ''' that _ComboSeleccion returns. Its implicit values, 0 to 5, are the integers that
    ''' ComboSeleccion accepts.
    ''' </summary>
    Private Enum TipoBusqueda
        IDDestino
        Destino
        IDCadena
        Cadena
        IDDireccionFiscal
        DireccionFiscal
    End Enum
    Private _IDDestino As String
    Private _IDCadena As String
    Private _IDDireccionFiscal As String
    ''' <summary>
    ''' These three are set only by _SeleccionaProceso from the joined Destino names. They have no
    ''' setter, so they stay Nothing until a lookup finds a row.
    ''' </summary>
    Private _NombreDestino As String
    Private _NombreCadena As String
    Private _NombreDireccionFiscal As String

    Public Sub New()
    End Sub
    Public Property IDDestino As String
        Get
            Return _IDDestino
        End Get
        Set(value As String)
            _IDDestino = value
        End Set
    End Property
    Public Property IDCadena As String
        Get
            Return _IDCadena
        End Get
        Set(value As String)
            _IDCadena = value
        End Set
    End Property
    Public Property IDDireccionFiscal As String
        Get
            Return _IDDireccionFiscal
        End Get
        Set(value As String)
            _IDDireccionFiscal = value
        End Set
    End Property
    Public ReadOnly Property NombreDestino As String
        Get
            Return _NombreDestino
        End Get
    End Property

    Public ReadOnly Property NombreCadena As String
        Get
            Return _NombreCadena
        End Get
    End Property
    Public ReadOnly Property NombreDireccionFiscal As String
        Get
            Return _NombreDireccionFiscal
        End Get
    End Property
    ''' <summary>
    ''' Turns Nothing into an empty string and doubles each single quote so the value stays inside
    ''' its quoted literal, e.g. O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal valor As String) As String
        Return If(valor, "").Replace("'", "''")
    End Function
    ''' <summary>
    ''' Builds the ORDER BY clause from the inherited CampoOrdena and TipoOrdena, and falls back to
    ''' CDF.IDDestino when either is empty or fails validation.
    ''' </summary>
    Private Function OrdenSql() As String
        Dim campo As String = CStr(CampoOrdena)
        Dim tipo As String = CStr(TipoOrdena)
        ' For strings, = Nothing is also true for an empty string, so blank settings take the
        ' default order too.
        If campo = Nothing Or tipo = Nothing Then
            Return " ORDER BY CDF.IDDestino"
        End If
        tipo = tipo.Trim()
        ' Accepts only a comma-separated list of identifiers, each optionally qualified by one
        ' dot, with spaces around them. Anything else, such as a quote or a parenthesis, selects
        ' the default order.
        Dim campoValido As Boolean = Regex.IsMatch(campo, "^\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?(\s*,\s*[A-Za-z_]\w*(\.[A-Za-z_]\w*)?)*\s*$")
        Dim tipoValido As Boolean = String.Equals(tipo, "ASC", StringComparison.OrdinalIgnoreCase) Or String.Equals(tipo, "DESC", StringComparison.OrdinalIgnoreCase)
        If Not campoValido Or Not tipoValido Then
            Return " ORDER BY CDF.IDDestino"
        End If
        ' Example: campo "CDF.IDCadena, D.Nombre" and tipo " desc" give " ORDER BY CDF.IDCadena,
        ' D.Nombre DESC". The direction applies to the last column only, so the earlier columns
        ' sort ascending.
        Return " ORDER BY " & campo.Trim() & " " & tipo.ToUpperInvariant()
    End Function
    ''' <summary>
    ''' Inserts one row from the three ID properties. The outcome is reported only through _Err and
    ''' _ErrorStr, which callers read afterwards.
    ''' </summary>
    Private Sub _Agrega()
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO CadenaDireccionFiscal(IDDestino, IDCadena, IDDireccionFiscal)"
        strSQL += " VALUES('" & SqlTexto(IDDestino) & "','"
        strSQL += SqlTexto(IDCadena) & "','"
        strSQL += SqlTexto(IDDireccionFiscal) & "')"
        Db.EjecutaDB(strSQL)
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes the rows whose IDDestino equals the property, so IDDestino must be set first; the
    ''' other two IDs are ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM CadenaDireccionFiscal"
        strSQL += " WHERE IDDestino = '" & SqlTexto(IDDestino) & "'"
        Db.EjecutaDB(strSQL)
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub
    ''' <summary>
    ''' Rewrites IDCadena and IDDireccionFiscal for the rows matching IDDestino, so IDDestino itself
    ''' cannot be changed here.
    ''' </summary>
    Private Sub _Modifica()
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE CadenaDireccionFiscal SET "
        strSQL += " IDCadena = '" & SqlTexto(IDCadena) & "'"
        strSQL += ", IDDireccionFiscal = '" & SqlTexto(IDDireccionFiscal) & "'"
        strSQL += " WHERE IDDestino = '" & SqlTexto(IDDestino) & "'"
        Db.EjecutaDB(strSQL)
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists every link with its three names. Destino is joined three times, under the aliases D, C
    ''' and DF, once per ID column. Because the joins are INNER, a row with any ID that has no
    ''' matching Destino.IDDestino is left out.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CDF.IDDestino, D.Nombre AS NombreDestino, CDF.IDCadena, C.Nombre AS NombreCadena, CDF.IDDireccionFiscal, DF.Nombre AS NombreDireccionFiscal"
        strSQL += " FROM CadenaDireccionFiscal AS CDF INNER JOIN"
        strSQL += " Destino AS D ON CDF.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Destino AS C ON CDF.IDCadena = C.IDDestino INNER JOIN"
        strSQL += " Destino AS DF ON CDF.IDDireccionFiscal = DF.IDDestino"
        strSQL += OrdenSql()
        ' The result table is named CadenaDireccionFiscal, and callers such as _SeleccionaProceso
        ' read it as Tables(0).
        Dim LDs As DataSet = Db.SeleccionaDB(strSQL, "CadenaDireccionFiscal")
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return LDs
    End Function
    ''' <summary>
    ''' Runs the same joined query as _Selecciona, restricted to one IDDestino and without ordering.
    ''' _SeleccionaProceso relies on its column aliases.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CDF.IDDestino, D.Nombre AS NombreDestino, CDF.IDCadena, C.Nombre AS NombreCadena, CDF.IDDireccionFiscal, DF.Nombre AS NombreDireccionFiscal"
        strSQL += " FROM CadenaDireccionFiscal AS CDF INNER JOIN"
        strSQL += " Destino AS D ON CDF.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Destino AS C ON CDF.IDCadena = C.IDDestino INNER JOIN"
        strSQL += " Destino AS DF ON CDF.IDDireccionFiscal = DF.IDDestino"
        strSQL += " WHERE CDF.IDDestino = '" & SqlTexto(IDDestino) & "'"
        Dim LDs As DataSet = Db.SeleccionaDB(strSQL, "CadenaDireccionFiscal")
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return LDs
    End Function
    ''' <summary>
    ''' Runs a prefix search on the column chosen by CampoBusca, using ValorBusca. WHERE 1 = 1 lets
    ''' the filter be appended with AND.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CDF.IDDestino, D.Nombre AS NombreDestino, CDF.IDCadena, C.Nombre AS NombreCadena, CDF.IDDireccionFiscal, DF.Nombre AS NombreDireccionFiscal"
        strSQL += " FROM CadenaDireccionFiscal AS CDF INNER JOIN"
        strSQL += " Destino AS D ON CDF.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Destino AS C ON CDF.IDCadena = C.IDDestino INNER JOIN"
        strSQL += " Destino AS DF ON CDF.IDDireccionFiscal = DF.IDDestino"
        strSQL += " WHERE 1 = 1"
        ' The case labels are the TipoBusqueda names, which are also what _ComboSeleccion returns.
        ' An unmatched or empty CampoBusca adds no filter, so every row comes back. Example:
        ' CampoBusca "Cadena" with ValorBusca "Nor" adds AND C.Nombre LIKE 'Nor%'.
        Select Case CampoBusca
            Case TipoBusqueda.IDDestino.ToString
                strSQL += " AND CDF.IDDestino LIKE '" & SqlTexto(ValorBusca) & "%'"
            Case "Destino"
                strSQL += " AND D.Nombre LIKE '" & SqlTexto(ValorBusca) & "%'"
            Case TipoBusqueda.IDCadena.ToString
                strSQL += " AND CDF.IDCadena LIKE '" & SqlTexto(ValorBusca) & "%'"
            Case TipoBusqueda.Cadena.ToString
                strSQL += " AND C.Nombre LIKE '" & SqlTexto(ValorBusca) & "%'"
            Case TipoBusqueda.IDDireccionFiscal.ToString
                strSQL += " AND CDF.IDDireccionFiscal LIKE '" & SqlTexto(ValorBusca) & "%'"
            Case "DireccionFiscal"
                strSQL += " AND DF.Nombre LIKE '" & SqlTexto(ValorBusca) & "%'"
        End Select

        strSQL += OrdenSql()
        Dim LDs As DataSet = Db.SeleccionaDB(strSQL, "CadenaDireccionFiscal")
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return LDs
    End Function
    ''' <summary>
    ''' Matches exactly on whichever ID properties are set, combining them with AND. An empty or
    ''' Nothing ID adds no condition, so with none set every joined row is returned. Example: with
    ''' only IDCadena = "C1" the clause is WHERE 1 = 1 AND CDF.IDCadena = 'C1'.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Db As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT CDF.IDDestino, D.Nombre AS NombreDestino, CDF.IDCadena, C.Nombre AS NombreCadena, CDF.IDDireccionFiscal, DF.Nombre AS NombreDireccionFiscal"
        strSQL += " FROM CadenaDireccionFiscal AS CDF INNER JOIN"
        strSQL += " Destino AS D ON CDF.IDDestino = D.IDDestino INNER JOIN"
        strSQL += " Destino AS C ON CDF.IDCadena = C.IDDestino INNER JOIN"
        strSQL += " Destino AS DF ON CDF.IDDireccionFiscal = DF.IDDestino"
        strSQL += " WHERE 1 = 1"
        If IDDestino <> Nothing Then
            strSQL += " AND CDF.IDDestino = '" & SqlTexto(IDDestino) & "'"
        End If
        If IDCadena <> Nothing Then
            strSQL += " AND CDF.IDCadena = '" & SqlTexto(IDCadena) & "'"
        End If
        If IDDireccionFiscal <> Nothing Then
            strSQL += " AND CDF.IDDireccionFiscal = '" & SqlTexto(IDDireccionFiscal) & "'"
        End If
        strSQL += OrdenSql()
        Dim LDs As DataSet = Db.SeleccionaDB(strSQL, "CadenaDireccionFiscal")
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr
        Return LDs
    End Function
    ''' <summary>
    ''' Loads the link for the current IDDestino and copies the first row into the ID properties and
    ''' the name fields. If no row is found, it sets _Err with a message that names the IDDestino.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim LDs As DataSet = _SeleccionaLlave()
        Dim x As DataTable = Nothing
        ' If the query itself failed, _Err already holds the database error and nothing is copied.
        If _Err = False Then
            x = LDs.Tables(0)

            If x.Rows.Count > 0 Then
                IDCadena = CStr(x.Rows(0)("IDCadena"))
                IDDireccionFiscal = CStr(x.Rows(0)("IDDireccionFiscal"))

                _NombreDestino = CStr(x.Rows(0)("NombreDestino"))
                _NombreCadena = CStr(x.Rows(0)("NombreCadena"))
                _NombreDireccionFiscal = CStr(x.Rows(0)("NombreDireccionFiscal"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad CadenaDireccionFiscal para el IDDestino "
                _ErrorStr &= IDDestino
            End If
        End If
        ' The DataSet, and its table when it was read, are disposed whether or not a row was
        ' found.
        If LDs IsNot Nothing Then
            LDs.Dispose()
            LDs = Nothing
        End If
        If x IsNot Nothing Then
            x.Dispose()
            x = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Maps the integer position of a search choice to its TipoBusqueda name, e.g. 3 gives
    ''' "Cadena". Any value outside 0 to 5 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDDestino
                Return TipoBusqueda.IDDestino.ToString
            Case TipoBusqueda.Destino
                Return "Destino"
            Case TipoBusqueda.IDCadena
                Return TipoBusqueda.IDCadena.ToString
            Case TipoBusqueda.Cadena
                Return "Cadena"
            Case TipoBusqueda.IDDireccionFiscal
                Return TipoBusqueda.IDDireccionFiscal.ToString
            Case TipoBusqueda.DireccionFiscal
                Return "DireccionFiscal"
        End Select
        Return Nothing
    End Function
    ''' <summary>
    ''' Each public method only forwards to its private counterpart, which holds the SQL and the
    ''' error handling.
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
    ''' The six column names are listed in the same order as the TipoBusqueda members.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDDestino,NombreDestino,IDCadena,NombreCadena,IDDireccionFiscal,NombreDireccionFiscal", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
