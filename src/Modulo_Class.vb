''' <summary>
''' Keeps rows of the Modulo table, keyed by IDSistema plus IDModulo, in step with this object's
''' properties. Public methods delegate to private versions that build SQL from the properties, run
''' it through the object returned by TipoDB("strConnSQL"), and copy its Err and ErrorStr into _Err
''' and _ErrorStr. The read queries join Sistema, which supplies the read-only NombreSistema.
''' SeleccionaProceso loads one row into the properties after IDSistema and IDModulo have been set,
''' and the shared readIndex wraps that step to fetch just a module's Nombre.
''' </summary>
Public Class Modulo_Class
    Inherits EntidadGenerica_Class


#Region "Properties"

    Public Property IDSistema As Integer
    Public Property IDModulo As Integer
    Public Property Nombre As String
    Public Property Descripcion As String
    ''' <summary>
    ''' This read-only property has no setter, so it is filled only through its backing field
    ''' _NombreSistema in _SeleccionaProceso, from the joined Sistema.Nombre.
    ''' </summary>
    Public ReadOnly Property NombreSistema As String

#End Region

#Region "Methods"

    Private Function _Agrega() As Boolean

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO Modulo(IDSistema, IDModulo, Nombre, Descripcion)"
        strSQL &= " VALUES ("
        strSQL &= IDSistema.ToString & ",".ToString
        strSQL &= IDModulo.ToString & ",'"
        strSQL &= Replace(Nombre, "'", "''") & "',"
        ' VB string equality treats Nothing and "" alike, so both an empty and an unset
        ' Descripcion are stored as SQL NULL.
        strSQL &= IIf(Descripcion = vbNullString, "NULL", "'" & Replace(Descripcion, "'", "''") & "'") & ")"
        dDB.EjecutaDB(strSQL, True)

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _Elimina() As Boolean

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM Modulo"
        strSQL &= " WHERE IDSistema = " & IDSistema.ToString
        strSQL &= " AND IDModulo = " & IDModulo.ToString
        dDB.EjecutaDB(strSQL, True)

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _Modifica() As Boolean

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE Modulo"
        strSQL &= " SET Nombre = '" & Replace(Nombre, "'", "''") & "',"
        ' Only Nombre and Descripcion change; IDSistema and IDModulo pick the row, and an empty
        ' Descripcion again becomes NULL.
        strSQL &= " Descripcion = " & IIf(Descripcion = vbNullString, "NULL", "'" & Replace(Descripcion, "'", "''") & "'")
        strSQL &= " WHERE IDSistema = " & IDSistema.ToString
        strSQL &= " AND IDModulo = " & IDModulo.ToString
        dDB.EjecutaDB(strSQL, True)

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT M.IDSistema "
        ' When bAlias is True, the first column comes back named Identificador instead of
        ' IDSistema, so code reading the column "IDSistema" from the DataSet must use the default
        ' of False.
        If bAlias Then
            strSQL &= " AS Identificador"       ' Para el default.aspx del correo Correspondencia
        End If
        ' The comma opens this fragment so the column list stays valid whether or not the alias
        ' was appended, giving "M.IDSistema  AS Identificador ,S.Nombre ..." or "M.IDSistema
        ' ,S.Nombre ...".
        strSQL &= " ,S.Nombre AS NombreSistema, IDModulo, M.Nombre, M.Descripcion"
        strSQL &= " FROM Modulo AS M INNER JOIN Sistema AS S ON M.IDSistema = S.IDSistema"
        ' _Orden is consulted only when both sort fields are non-empty. A CampoOrdena such as
        ' "M.Nombre DESC" is ignored here unless TipoOrdena is also set, whereas _SeleccionaBusca
        ' always calls _Orden.
        If CampoOrdena = vbNullString Or TipoOrdena = vbNullString Then
            strSQL &= " ORDER BY M.IDSistema, IDModulo"
        Else
            strSQL &= " ORDER BY " & _Orden("M.IDSistema, IDModulo")
        End If
        _Selecciona = dDB.SeleccionaDB(strSQL, "Modulo")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT  M.IDSistema, S.Nombre AS NombreSistema, M.IDModulo, M.Nombre, M.Descripcion"
        strSQL &= " FROM Modulo AS M INNER JOIN Sistema AS S ON M.IDSistema = S.IDSistema"
        strSQL &= " WHERE M.IDSistema = " & IDSistema.ToString
        strSQL &= " AND M.IDModulo = " & IDModulo.ToString
        _SeleccionaLlave = dDB.SeleccionaDB(strSQL, "Modulo")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT M.IDSistema "
        If bAlias Then
            strSQL &= " AS Identificador"       ' Para el default.aspx del correo Correspondencia
        End If
        strSQL &= " ,S.Nombre AS NombreSistema, IDModulo, M.Nombre, M.Descripcion"
        strSQL &= " FROM Modulo AS M INNER JOIN Sistema AS S ON M.IDSistema = S.IDSistema"
        ' "1 = 1" lets every search case append " AND ..." without tracking whether a condition
        ' already exists. An unrecognised CampoBusca leaves just this clause, so every row is
        ' returned.
        strSQL &= " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDSistema"
                ' Val keeps only the leading number, so "3x" filters IDSistema = 3 and non-numeric
                ' text filters on 0.
                strSQL &= " AND M.IDSistema = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Sistema"
                ' This is a prefix match: "Ven" becomes LIKE 'Ven%'. Because only quotes are
                ' doubled, % and _ typed into ValorBusca still act as wildcards.
                strSQL &= " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDModulo"
                strSQL &= " AND IDModulo = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Nombre"
                strSQL &= " AND M.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= " ORDER BY " & _Orden("M.IDSistema, IDModulo")
        _SeleccionaBusca = dDB.SeleccionaDB(strSQL, "Modulo")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()

        Dim dsData As DataSet = _SeleccionaLlave()
        Dim dtDatos As DataTable

        ' _SeleccionaLlave has already set _Err, and Tables(0) is read only when that query
        ' succeeded.
        If Not _Err Then
            dtDatos = dsData.Tables(0)
            If dtDatos.Rows.Count > 0 Then
                ' The row values are converted implicitly to the property types, and
                ' _NombreSistema is assigned directly because NombreSistema is read-only.
                IDSistema = dtDatos.Rows(0)("IDSistema")
                _NombreSistema = dtDatos.Rows(0)("NombreSistema")

                IDModulo = dtDatos.Rows(0)("IDModulo")
                Nombre = dtDatos.Rows(0)("Nombre")
                ' A NULL Descripcion becomes Nothing, which _Agrega and _Modifica turn back into
                ' NULL, so a load followed by a save keeps it NULL.
                Descripcion = IIf(dtDatos.Rows(0).IsNull("Descripcion"), Nothing, dtDatos.Rows(0)("Descripcion"))
            Else
                ' An empty result is reported as an error naming both key values, so readIndex
                ' returns Nothing for a module that is not there.
                _Err = True
                _ErrorStr = "Falta información en la entidad Modulo para el IDSistema " & IDSistema.ToString & " y para el IDModulo " & IDModulo.ToString
            End If
        End If

        If dsData IsNot Nothing Then
            dsData.Dispose()
            dsData = Nothing
        End If

        ' dtDatos stays Nothing when the query failed, which this check allows for.
        If dtDatos IsNot Nothing Then
            dtDatos.Dispose()
            dtDatos = Nothing
        End If

    End Sub

    Private Function _Maximo() As Long

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim linMaximo As Long

        strSQL = "SELECT Max(IDModulo) FROM Modulo"
        strSQL &= " WHERE IDSistema = " & IDSistema.ToString
        ' Val takes the leading number of the value CampoDB returns, so "7" gives 7 and text
        ' without a leading number gives 0; the maximum is taken within the current IDSistema
        ' only.
        linMaximo = Val(dDB.CampoDB(strSQL))
        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

        Return linMaximo

    End Function

    Private Function _Orden(ByVal strDefecto As String) As String

        Const strColumna As String = "(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?"
        Dim opciones As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase

        ' This uses the same validation as ImagenUsuario_Class._Orden. For example, CampoOrdena
        ' "S.Nombre" with TipoOrdena "asc" passes because the match ignores case, and returns
        ' "S.Nombre asc".
        If System.Text.RegularExpressions.Regex.IsMatch(If(CampoOrdena, ""), "^\s*" & strColumna & "(\s*,\s*" & strColumna & ")*\s*$", opciones) _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(If(TipoOrdena, ""), "^\s*(ASC|DESC)?\s*$", opciones) Then
            Return CampoOrdena & " " & TipoOrdena
        End If

        Return strDefecto

    End Function

    ''' <summary>
    ''' An unmatched Seleccion, including Descripcion, returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDSistema
                _ComboSeleccion = "IDSistema"
            Case TipoBusqueda.Sistema
                _ComboSeleccion = "Sistema"
            Case TipoBusqueda.IDModulo
                _ComboSeleccion = "IDModulo"
            Case TipoBusqueda.Nombre
                _ComboSeleccion = "Nombre"
        End Select

    End Function

    ''' <summary>
    ''' Values 0 to 3 follow the order of the names passed to _ComboBusqueda in ComboBusqueda, and
    ''' _ComboSeleccion maps each one to a CampoBusca label used by _SeleccionaBusca.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDSistema = 0
        Sistema = 1
        IDModulo = 2
        Nombre = 3
        Descripcion = 4
    End Enum

    Public Function Agrega() As Boolean
        Agrega = _Agrega()
    End Function

    Public Function Elimina() As Boolean
        Elimina = _Elimina()
    End Function

    Public Function Modifica() As Boolean
        Modifica = _Modifica()
    End Function

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' These names match, in order, TipoBusqueda 0 to 3 and the Select Case labels in
        ' _SeleccionaBusca, so all three must be edited together.
        _ComboBusqueda("IDSistema, Sistema, IDModulo, Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

    Public Shared Function readIndex(ByVal _IDSistema As String, _
                                     ByVal _IDModulo As String _
                                     ) As String

        Dim objModulo As New Modulo_Class

        ' The string arguments are converted implicitly to Integer, so text that is not numeric
        ' throws an InvalidCastException here before any query runs.
        objModulo.IDSistema = _IDSistema
        objModulo.IDModulo = _IDModulo

        objModulo.SeleccionaProceso()

        ' Returns the module's Nombre, or Nothing when the query failed or no row matched the key.
        If objModulo.Err = False Then
            Return objModulo.Nombre
        Else
            Return Nothing
        End If

    End Function

#End Region

End Class
