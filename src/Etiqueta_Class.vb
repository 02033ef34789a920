' Maps one row of the Etiqueta table to an object and builds the SQL for inserting, updating,
' deleting and reading it, including joined names from TipoEtiqueta, Servidor and
' DirectorioArchivo. Connection access, the error state (_Err, _ErrorStr), the search and sort
' settings and the server and directory fields come from the base class. Every data method gets a
' late-bound DB object from TipoDB("strConnSQL"), runs one statement and copies that object's Err
' and ErrorStr into the shared error state, so callers check Err after each call. Zero in an
' optional integer property is written as NULL, and a NULL read back becomes zero.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Linq
Imports System.Web
Imports System.Web.UI.WebControls

Public Class Etiqueta_Class
    Inherits ImagenGenerica_Class

    Private _IDEtiqueta As Integer
    Private _Nombre As String
    Private _IDTipoEtiqueta As Integer
    ''' <summary>
    ''' Filled only when SeleccionaProceso loads a row, which is why its property has no setter.
    ''' </summary>
    Private _NombreTipoEtiqueta As String
    Private _Extension As String
    ''' <summary>
    ''' Zero means no value and is stored as NULL by Agrega and Modifica.
    ''' </summary>
    Private _LineasDetalle As Integer


    Public Property IDEtiqueta() As Integer
        Get
            Return _IDEtiqueta
        End Get
        Set(value As Integer)
            _IDEtiqueta = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property

    Public Property IDTipoEtiqueta() As Integer
        Get
            Return _IDTipoEtiqueta
        End Get
        Set(value As Integer)
            _IDTipoEtiqueta = value
        End Set
    End Property

    Public Property Extension() As String
        Get
            Return _Extension
        End Get
        Set(value As String)
            _Extension = value
        End Set
    End Property

    Public ReadOnly Property NombreTipoEtiqueta() As String
        Get
            Return _NombreTipoEtiqueta
        End Get
    End Property

    Public Property LineasDetalle() As Integer
        Get
            Return _LineasDetalle
        End Get
        Set(value As Integer)
            _LineasDetalle = value
        End Set
    End Property

    ''' <summary>
    ''' The order of these members fixes the integers that ComboSeleccion accepts: IDEtiqueta is 0
    ''' and Extension is 8.
    ''' </summary>
    Private Enum TipoBusqueda
        IDEtiqueta
        Nombre
        IDTipoEtiqueta
        TipoEtiqueta
        IDServidor
        Servidor
        IDDirectorioArchivo
        DirectorioArchivo
        Extension
    End Enum

    ''' <summary>
    ''' IDEtiqueta is written as given, so the caller must assign it first. Text values have single
    ''' quotes doubled, so a Nombre of O'Brien is sent as 'O''Brien'.
    ''' </summary>
    Private Sub _Agrega()
        ' DB is typed as Object, so EjecutaDB, Err and ErrorStr are resolved by late binding at
        ' run time.
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "INSERT INTO Etiqueta(IDEtiqueta, IDTipoEtiqueta, IDServidor, IDDirectorioArchivo, Nombre, Extension,LineasDetalle)"
        strSQL += " VALUES (" & IDEtiqueta.ToString & "," & IDTipoEtiqueta.ToString & "," & IIf(IDServidor = 0, "NULL", IDServidor.ToString) + "," & IIf(IDDirectorioArchivo = 0, "NULL", IDDirectorioArchivo.ToString) + ",'" & Replace(Nombre, "'", "''") & "','" & Replace(Extension, "'", "''") & "'," & IIf(LineasDetalle = 0, "NULL", LineasDetalle.ToString) & ")"

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes only the row whose key equals the current IDEtiqueta. If no row matches, the
    ''' statement affects nothing.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "DELETE FROM Etiqueta"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites every column of the row keyed by IDEtiqueta with the object's current values. Any
    ''' property left at zero becomes NULL, using the same mapping as the insert.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "UPDATE Etiqueta"
        strSQL += " SET Nombre = '" & Replace(Nombre, "'", "''") & "',"
        strSQL += " IDTipoEtiqueta = " & IDTipoEtiqueta.ToString & ","
        strSQL += " IDServidor = " + IIf(IDServidor = 0, "NULL", IDServidor.ToString) + ","
        strSQL += " IDDirectorioArchivo = " + IIf(IDDirectorioArchivo = 0, "NULL", IDDirectorioArchivo.ToString) + ","
        strSQL += " Extension = '" + Replace(Extension, "'", "''") + "',"
        strSQL += " LineasDetalle = " + IIf(LineasDetalle = 0, "NULL", LineasDetalle.ToString)
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString

        DB.EjecutaDB(strSQL)

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns all rows, with no filter. When bAlias is True the key column is named Identificador.
    ''' Otherwise it keeps the name IDEtiqueta, which is why the other branch starts with a comma.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strCampos As String = CadenaOuter()

        Dim strSQL As String = "SELECT IDEtiqueta"
        If bAlias Then
            strSQL += " AS Identificador, E.Nombre, E.IDTipoEtiqueta, T.Nombre AS NombreTipoEtiqueta,"
            strSQL += " E.Nombre, E.IDServidor, S.Nombre AS NombreServidor,"
            strSQL += " E.IDDirectorioArchivo, D.Nombre AS NombreDirectorioArchivo, Extension,LineasDetalle"
        Else
            strSQL += " ,E.Nombre, E.IDTipoEtiqueta, T.Nombre AS NombreTipoEtiqueta,"
            strSQL += " E.Nombre, E.IDServidor, S.Nombre AS NombreServidor,"
            strSQL += " E.IDDirectorioArchivo, D.Nombre AS NombreDirectorioArchivo, Extension,LineasDetalle"
        End If

        ' The inner join drops any label whose type is missing. The outer joins keep labels with
        ' no server or directory and return NULL for those names.
        strSQL += " FROM Etiqueta AS E INNER JOIN"
        strSQL += " TipoEtiqueta AS T ON E.IDTipoEtiqueta = T.IDTipoEtiqueta LEFT OUTER JOIN"
        strSQL += " Servidor AS S ON E.IDServidor = S.IDServidor LEFT OUTER JOIN"
        strSQL += " DirectorioArchivo AS D ON E.IDDirectorioArchivo = D.IDDirectorioArchivo"
        ' The sort column comes from CampoOrdena as given. For example, "E.Nombre" becomes
        ' [E].[Nombre] followed by ASC, DESC or nothing.
        strSQL += " ORDER BY " + _ColumnaOrden(CampoOrdena) + " " + _DireccionOrden(TipoOrdena)

        Dim ds As DataSet = DB.SeleccionaDB(strSQL, "Etiqueta")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Reads the single row matching the current IDEtiqueta, with the same joins as the unfiltered
    ''' query, and no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strCampos As String = CadenaOuter()

        Dim strSQL As String = "SELECT  E.IDEtiqueta, E.Nombre, E.IDServidor, S.Nombre AS NombreServidor, E.IDTipoEtiqueta, T.Nombre AS NombreTipoEtiqueta, E.IDDirectorioArchivo, "
        strSQL += " D.Nombre AS NombreDirectorioArchivo, E.Extension, E.LineasDetalle"
        strSQL += " FROM Etiqueta AS E INNER JOIN"
        strSQL += " TipoEtiqueta AS T ON E.IDTipoEtiqueta = T.IDTipoEtiqueta LEFT OUTER JOIN"
        strSQL += " Servidor AS S ON E.IDServidor = S.IDServidor LEFT OUTER JOIN"
        strSQL += " DirectorioArchivo AS D ON E.IDDirectorioArchivo = D.IDDirectorioArchivo"
        strSQL += " WHERE IDEtiqueta = " & IDEtiqueta.ToString

        Dim ds As DataSet = DB.SeleccionaDB(strSQL, "Etiqueta")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Applies at most one filter, chosen by CampoBusca and using ValorBusca. An unrecognised
    ''' CampoBusca adds no condition and returns every row.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strCampos As String = CadenaOuter()

        Dim strSQL As String = "SELECT IDEtiqueta"
        If bAlias Then
            strSQL += " AS Identificador, E.Nombre, E.IDTipoEtiqueta, T.Nombre AS NombreTipoEtiqueta,"
            strSQL += " E.Nombre, E.IDServidor, S.Nombre AS NombreServidor,"
            strSQL += " E.IDDirectorioArchivo, D.Nombre AS NombreDirectorioArchivo, Extension,LineasDetalle"
        Else
            strSQL += " ,E.Nombre, E.IDTipoEtiqueta, T.Nombre AS NombreTipoEtiqueta,"
            strSQL += " E.Nombre, E.IDServidor, S.Nombre AS NombreServidor,"
            strSQL += " E.IDDirectorioArchivo, D.Nombre AS NombreDirectorioArchivo, Extension,LineasDetalle"
        End If
        strSQL += " FROM Etiqueta AS E INNER JOIN"
        strSQL += " TipoEtiqueta AS T ON E.IDTipoEtiqueta = T.IDTipoEtiqueta LEFT OUTER JOIN"
        strSQL += " Servidor AS S ON E.IDServidor = S.IDServidor LEFT OUTER JOIN"
        strSQL += " DirectorioArchivo AS D ON E.IDDirectorioArchivo = D.IDDirectorioArchivo"
        ' The always-true condition lets each filter below start with AND.
        strSQL += " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDEtiqueta"
                ' Val keeps only the leading number, so "12abc" gives 12 and "abc" gives 0. The
                ' invariant culture keeps a decimal point as "." in the SQL.
                strSQL += " AND IDEtiqueta = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Nombre"
                ' Text filters are prefix matches: with quotes doubled, "Ro" becomes LIKE 'Ro%'.
                ' Any % or _ in the value still acts as a wildcard.
                strSQL += " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoEtiqueta"
                strSQL += " AND E.IDTipoEtiqueta = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "TipoEtiqueta"
                strSQL += " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDServidor"
                strSQL += " AND E.IDServidor = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Servidor"
                strSQL += " AND S.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDDirectorioArchivo"
                strSQL += " AND E.IDDirectorioArchivo = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "DirectorioArchivo"
                strSQL += " AND D.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Extension"
                strSQL += " AND E.Extension LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' E. is prepended here, so CampoOrdena should be a bare column name. For example, "Nombre"
        ' becomes E.[Nombre].
        strSQL += " ORDER BY E." + _ColumnaOrden(CampoOrdena) + " " + _DireccionOrden(TipoOrdena)

        Dim ds As DataSet = DB.SeleccionaDB(strSQL, "Etiqueta")

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Brackets each dot-separated part and doubles any "]" inside it. For example, " E . Nombre"
    ''' becomes [E].[Nombre], and a]b becomes [a]]b]. Nothing or an empty string becomes [].
    ''' </summary>
    Private Shared Function _ColumnaOrden(ByVal Campo As String) As String
        Dim partes As String() = If(Campo, String.Empty).Split("."c)
        For i As Integer = 0 To partes.Length - 1
            partes(i) = "[" & partes(i).Trim().Replace("]", "]]") & "]"
        Next
        Return String.Join(".", partes)
    End Function

    ''' <summary>
    ''' Accepts only ASC or DESC in any case, with surrounding spaces ignored. Anything else returns
    ''' an empty string, which leaves the database's default ascending order.
    ''' </summary>
    Private Shared Function _DireccionOrden(ByVal Tipo As String) As String
        Dim valor As String = If(Tipo, String.Empty).Trim().ToUpperInvariant()
        If valor = "ASC" OrElse valor = "DESC" Then
            Return valor
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Loads the row for the current IDEtiqueta into the properties. If the query fails, the
    ''' properties are left unchanged. An empty result sets _Err and a message instead.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable = Nothing

        If Not _Err Then
            dt = ds.Tables(0)

            If dt.Rows.Count > 0 Then
                IDEtiqueta = CInt(dt.Rows(0).Item("IDEtiqueta"))
                Nombre = CStr(dt.Rows(0).Item("Nombre"))
                IDTipoEtiqueta = CInt(dt.Rows(0).Item("IDTipoEtiqueta"))
                _NombreTipoEtiqueta = CStr(dt.Rows(0).Item("NombreTipoEtiqueta"))
                ' A NULL column gives Nothing, and CInt(Nothing) is 0. This restores the zero that
                ' Agrega and Modifica wrote as NULL.
                IDServidor = CInt(IIf(dt.Rows(0).IsNull("IDServidor"), Nothing, dt.Rows(0).Item("IDServidor")))
                ' The joined names are stored straight into the inherited fields, because those
                ' values are read-only.
                _NombreServidor = CStr(IIf(dt.Rows(0).IsNull("NombreServidor"), Nothing, dt.Rows(0).Item("NombreServidor")))
                IDDirectorioArchivo = CInt(IIf(dt.Rows(0).IsNull("IDDirectorioArchivo"), Nothing, dt.Rows(0).Item("IDDirectorioArchivo")))
                _NombreDirectorioArchivo = CStr(IIf(dt.Rows(0).IsNull("NombreDirectorioArchivo"), Nothing, dt.Rows(0).Item("NombreDirectorioArchivo")))
                Extension = CStr(dt.Rows(0).Item("Extension"))
                LineasDetalle = CInt(IIf(dt.Rows(0).IsNull("LineasDetalle"), Nothing, dt.Rows(0).Item("LineasDetalle")))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Etiqueta para IDEtiqueta " + IDEtiqueta.ToString
            End If
        End If

        ' Both objects are released whether or not a row was found.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest key in the table. Val turns a non-numeric result into 0.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT Max(IDEtiqueta) FROM Etiqueta"

        Dim Maximo As Long = CLng(Val(CStr(DB.CampoDB(strSQL))))

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Maximo
    End Function

    ''' <summary>
    ''' Converts a TipoBusqueda ordinal into the CampoBusca text that _SeleccionaBusca recognises.
    ''' For example, 3 gives "TipoEtiqueta". A value outside 0 to 8 matches no case and returns
    ''' Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDEtiqueta
                Return "IDEtiqueta"
            Case TipoBusqueda.Nombre
                Return "Nombre"
            Case TipoBusqueda.IDTipoEtiqueta
                Return "IDTipoEtiqueta"
            Case TipoBusqueda.TipoEtiqueta
                Return "TipoEtiqueta"
            Case TipoBusqueda.IDServidor
                Return "IDServidor"
            Case TipoBusqueda.Servidor
                Return "Servidor"
            Case TipoBusqueda.IDDirectorioArchivo
                Return "IDDirectorioArchivo"
            Case TipoBusqueda.DirectorioArchivo
                Return "DirectorioArchivo"
            Case TipoBusqueda.Extension
                Return "Extension"
        End Select
    End Function

    ''' <summary>
    ''' Replaces the list's items with one entry per label, showing Nombre and using IDEtiqueta as
    ''' the value. Items appear in whatever order the database returns them.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim Db As Object = TipoDB("strConnSQL")

        Dim strSQL As String = "SELECT IDEtiqueta, Nombre FROM Etiqueta"

        Dim ds As DataSet = Db.SeleccionaDB(strSQL, "Etiqueta")
        Dim dt As DataTable = Nothing

        ' The error is copied before the result is used. On failure the list is not cleared and
        ' keeps its previous items.
        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        If Not _Err Then
            dt = ds.Tables(0)
            Dim drow As DataRow

            ComboBox.Items.Clear()
            If dt.Rows.Count > 0 Then
                For Each drow In dt.Rows
                    ComboBox.Items.Add(drow("Nombre"))
                    ' The value is set on the item just added, which is the last index in the
                    ' list.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = drow("IDEtiqueta")
                Next
            End If
        End If

        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The field names are in the same order as TipoBusqueda, so their positions line up with the
    ''' ordinals that ComboSeleccion accepts.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        _ComboBusqueda("IDEtiqueta, Nombre, IDTipoEtiqueta, TipoEtiqueta, IDServidor, Servidor, IDDirectorioArchivo, DirectorioArchivo, Extension", ddlBusqueda)
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Returns the Nombre for the key passed as text, or Nothing when the lookup sets Err,
    ''' including when no row exists. CInt throws if _ID is not numeric.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As String) As String
        Dim tipoEtiqueta As Etiqueta_Class = New Etiqueta_Class()
        tipoEtiqueta.IDEtiqueta = CInt(_ID)
        tipoEtiqueta.SeleccionaProceso()
        If tipoEtiqueta.Err = False Then
            Return tipoEtiqueta.Nombre
        Else
            Return Nothing
        End If
    End Function
End Class
