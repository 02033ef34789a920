''' <summary>
''' Reads and writes rows of the ImagenUsuario table, whose key is the pair IDUsuario plus IDImagen.
''' Each public method hands off to a private twin, which builds SQL text from the object's own
''' properties. It runs that SQL through the object returned by TipoDB("strConnSQL") and then copies
''' that object's Err and ErrorStr into _Err and _ErrorStr. Nothing is thrown here, so callers set
''' the key and data properties first and check the error fields after each call. Searches read
''' CampoBusca and ValorBusca, and sorting reads CampoOrdena and TipoOrdena, through _Orden.
''' </summary>
Public Class ImagenUsuario_Class
    Inherits ImagenGenerica_Class

    Public Property IDUsuario As String


    Private Sub _Agrega()

        ' The connection object is typed As Object, so EjecutaDB, Err and ErrorStr are bound late,
        ' and a misspelled member fails only at run time.
        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO ImagenUsuario(IDUsuario, IDImagen, IDServidor,"
        strSQL &= " IDDirectorioArchivo, FechaHora, Observacion)"
        ' Single quotes are doubled so text values stay inside their quoted literals. FechaHora is
        ' written as 'yyyyMMdd HH:mm:ss', whatever the current culture.
        strSQL &= " VALUES ('" & Replace(IDUsuario, "'", "''") & "'," & IDImagen.ToString & "," & IDServidor.ToString & "," & IDDirectorioArchivo.ToString & "," & FormateaFechaHora(FechaHora) & ",'" & Replace(Observacion, "'", "''") & "')"
        dDB.EjecutaDB(strSQL, True)

        ' Error state is copied after every statement, so each call overwrites the result of the
        ' previous one.
        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Sub

    Private Sub _Elimina()

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM ImagenUsuario"
        strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDImagen = " & IDImagen.ToString
        dDB.EjecutaDB(strSQL, True)

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Sub

    Private Sub _Modifica()

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE ImagenUsuario"
        ' Only the non-key columns are rewritten; IDUsuario and IDImagen pick the row, so changing
        ' either of them means deleting the row and adding it again.
        strSQL &= " SET IDServidor       = " & IDServidor.ToString & ","
        strSQL &= " IDDirectorioArchivo  = " & IDDirectorioArchivo.ToString & ","
        strSQL &= " FechaHora            = " & FormateaFechaHora(FechaHora) & ","
        strSQL &= " Observacion          = '" & Replace(Observacion, "'", "''") & "'"
        strSQL &= " WHERE IDUsuario      = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDImagen = " & IDImagen.ToString
        dDB.EjecutaDB(strSQL, True)

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDUsuario, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL &= " FechaHora, Observacion"
        strSQL &= " FROM ImagenUsuario"
        ' _Orden returns the caller's sort when it passes validation and otherwise falls back to
        ' the key order given here.
        strSQL &= " ORDER BY " & _Orden("IDUsuario, IDImagen")
        _Selecciona = dDB.SeleccionaDB(strSQL, "ImagenUsuario")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDUsuario, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL &= " FechaHora, Observacion"
        strSQL &= " FROM ImagenUsuario"
        strSQL &= " WHERE IDUsuario = '" & Replace(IDUsuario, "'", "''") & "'"
        strSQL &= " AND IDImagen = " & IDImagen.ToString
        _SeleccionaLlave = dDB.SeleccionaDB(strSQL, "ImagenUsuario")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim dDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDUsuario, IDImagen, IDServidor, IDDirectorioArchivo,"
        strSQL &= " FechaHora, Observacion"
        strSQL &= " FROM ImagenUsuario"
        ' A CampoBusca matching neither case adds no WHERE clause, so every row comes back. The
        ' label "ImagenUsuario" is the string _ComboSeleccion returns for IDImagen, so both places
        ' must change together.
        Select Case CampoBusca
            Case "IDUsuario"
                ' Only single quotes are doubled, so any % or _ typed into ValorBusca still acts
                ' as a LIKE wildcard after the trailing prefix %.
                strSQL &= " WHERE IDUsuario LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "ImagenUsuario"
                ' Val reads only the leading number, so "12abc" searches IDImagen = 12 and "abc"
                ' searches IDImagen = 0. The invariant culture keeps a point, not a comma, in a
                ' value such as 12.5.
                strSQL &= " WHERE IDImagen = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
        End Select
        strSQL &= " ORDER BY " & _Orden("IDUsuario, IDImagen")
        _SeleccionaBusca = dDB.SeleccionaDB(strSQL, "ImagenUsuario")

        _Err = dDB.Err
        _ErrorStr = dDB.ErrorStr

    End Function

    Private Function _Orden(ByVal strDefecto As String) As String

        ' One sort item is an optionally bracketed column name, optionally prefixed by a table
        ' alias and a dot, and optionally followed by ASC or DESC.
        Const strColumna As String = "(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?"
        Dim opciones As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase

        ' A Nothing CampoOrdena becomes "", which fails because at least one column is required.
        ' For example, "M.Nombre DESC, IDModulo" with an empty TipoOrdena passes, while "Nombre)"
        ' falls back to strDefecto.
        If System.Text.RegularExpressions.Regex.IsMatch(If(CampoOrdena, ""), "^\s*" & strColumna & "(\s*,\s*" & strColumna & ")*\s*$", opciones) _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(If(TipoOrdena, ""), "^\s*(ASC|DESC)?\s*$", opciones) Then
            Return CampoOrdena & " " & TipoOrdena
        End If

        Return strDefecto

    End Function

    ''' <summary>
    ''' A Seleccion with no matching case leaves the result unassigned, so the function returns
    ''' Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDUsuario
                _ComboSeleccion = "IDUsuario"
            Case TipoBusqueda.IDImagen
                _ComboSeleccion = "ImagenUsuario"
        End Select

    End Function

    Private Enum TipoBusqueda As Integer
        IDUsuario = 0
        IDImagen = 1
    End Enum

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
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("ImagenUsuario", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function

End Class
