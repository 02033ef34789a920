''' <summary>
''' Keeps one Empaque record in its properties and moves it to and from the Empaque table through
''' SQL text built by string concatenation and run by the object that TipoDB("strConnSQL") returns.
''' Callers fill the properties and then call Agrega, Modifica or Elimina to write. They call
''' SeleccionaProceso to load one record by IDEmpaque, or one of the Selecciona functions to get a
''' DataSet that also carries the TipoEmpaque and EstadoEmpaque names. Each database routine copies
''' Err and ErrorStr from the database object into _Err and _ErrorStr, so callers check those after
''' every call. Setting Comando moves all later statements onto that command, and ComboSeleccion
''' turns a search-list index into the field name that SeleccionaBusca filters on.
''' </summary>
Public Class Empaque_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' The order here is the index order of the list that ComboBusqueda fills, so index 0 is
    ''' IDEmpaque and index 7 is Volumen; reordering either one breaks ComboSeleccion.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDEmpaque
        IDTipoEmpaque
        TipoEmpaque
        IDEstadoEmpaque
        EstadoEmpaque
        Nombre
        Peso
        Volumen
    End Enum
    '-- registros
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and only the Comando setter sets it True; nothing here resets it, not even
    ''' Reinicia, so once a command is assigned every later statement runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDEmpaque As String
    Private _IDTipoEmpaque As Integer
    Private _IDEstadoEmpaque As Integer
    Private _Nombre As String
    Private _Peso As Double
    Private _Volumen As Double
    Private _Observacion As String
    Private _Nota1 As String
    Private _Nota2 As String
    '-- tablas anidadas
    Private _NombreTipoEmpaque As String
    ''' <summary>
    ''' These two names are filled only by SeleccionaProceso from the joined lookup tables and have
    ''' no setter; Reinicia leaves them as they were.
    ''' </summary>
    Private _NombreEstadoEmpaque As String
    '-- accesadores y mutadores
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal valor As Object)
            _Comando = valor
            ' Assigning any value, even Nothing, turns on transaction mode, and the routines then
            ' pass Comando as the extra argument to EjecutaDB and SeleccionaDB.
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDEmpaque() As String
        Get
            Return _IDEmpaque
        End Get
        Set(ByVal valor As String)
            _IDEmpaque = valor
        End Set
    End Property
    Public Property IDTipoEmpaque() As Integer
        Get
            Return _IDTipoEmpaque
        End Get
        Set(ByVal valor As Integer)
            _IDTipoEmpaque = valor
        End Set
    End Property
    Public Property IDEstadoEmpaque() As Integer
        Get
            Return _IDEstadoEmpaque
        End Get
        Set(ByVal valor As Integer)
            _IDEstadoEmpaque = valor
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal valor As String)
            _Nombre = valor
        End Set
    End Property
    Public Property Peso() As Double
        Get
            ' Both get and set round to nDECIMALES places with Math.Round, which rounds a midpoint
            ' to the even digit by default, so the value written to SQL already has that
            ' precision.
            Return Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal valor As Double)
            _Peso = Math.Round(valor, nDECIMALES)
        End Set
    End Property
    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal valor As Double)
            _Volumen = Math.Round(valor, nDECIMALES)
        End Set
    End Property
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal valor As String)
            _Observacion = valor
        End Set
    End Property
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal valor As String)
            _Nota1 = valor
        End Set
    End Property
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal valor As String)
            _Nota2 = valor
        End Set
    End Property
    '-- tablas anidadas
    Public ReadOnly Property NombreTipoEmpaque() As String
        Get
            Return _NombreTipoEmpaque
        End Get
    End Property
    Public ReadOnly Property NombreEstadoEmpaque() As String
        Get
            Return _NombreEstadoEmpaque
        End Get
    End Property
    '-- rutinas
    Private Sub _Agrega()
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        sSQL = "INSERT INTO Empaque("
        sSQL = sSQL + " IDEmpaque, IDTipoEmpaque, IDEstadoEmpaque, Nombre, Peso, Volumen, Observacion, Nota1, Nota2)"
        sSQL = sSQL + " VALUES ('"
        ' Single quotes are doubled, so a value such as caja 'A' becomes the literal 'caja ''A'''
        ' and the string stays closed.
        sSQL = sSQL & Replace(IDEmpaque, "'", "''") & "',"
        sSQL = sSQL & IDTipoEmpaque.ToString & ","
        sSQL = sSQL & IDEstadoEmpaque.ToString & ",'"
        sSQL = sSQL & Replace(Nombre, "'", "''") & "',"
        ' InvariantCulture always writes a dot as the decimal separator, so 1.5 cannot come out as
        ' 1,5 and add an extra column to the comma-separated VALUES list.
        sSQL = sSQL & Peso.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        sSQL = sSQL & Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        ' In VB an empty string equals Nothing, so both an unset and an empty Observacion, Nota1
        ' or Nota2 are stored as NULL rather than as ''.
        sSQL = sSQL + IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        sSQL = sSQL + IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") + ","
        sSQL = sSQL + IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'") + ")"
        If _EsTransaccion Then
            objDB.EjecutaDB(sSQL, Comando)
        Else
            objDB.EjecutaDB(sSQL)
        End If
        ' _Err and _ErrorStr are overwritten on every call, so a caller must read them before
        ' running another routine.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        sSQL = "DELETE FROM Empaque"
        ' IDEmpaque is the only condition, so it must be set before calling Elimina.
        sSQL = sSQL & " WHERE IDEmpaque = '" & Replace(IDEmpaque, "'", "''") & "'"
        If _EsTransaccion Then
            objDB.EjecutaDB(sSQL, Comando)
        Else
            objDB.EjecutaDB(sSQL)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        ' Every column except the key is rewritten, so properties left unset overwrite stored
        ' values: numbers with 0, Observacion and the notes with NULL; load with SeleccionaProceso
        ' first to change only some fields.
        sSQL = "UPDATE Empaque SET "
        sSQL = sSQL & " IDTipoEmpaque   = " & IDTipoEmpaque.ToString & ","
        sSQL = sSQL & " IDEstadoEmpaque = " & IDEstadoEmpaque.ToString & ","
        sSQL = sSQL & " Nombre          = '" & Replace(Nombre, "'", "''") & "',"
        sSQL = sSQL & " Peso            = " & Peso.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        sSQL = sSQL & " Volumen         = " & Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        sSQL = sSQL & " Observacion     = " + IIf(Observacion = Nothing, "NULL", "'" & Replace(Observacion, "'", "''") & "'") + ","
        sSQL = sSQL & " Nota1           = " + IIf(Nota1 = Nothing, "NULL", "'" & Replace(Nota1, "'", "''") & "'") + ","
        sSQL = sSQL & " Nota2           = " + IIf(Nota2 = Nothing, "NULL", "'" & Replace(Nota2, "'", "''") & "'")
        sSQL = sSQL & " WHERE IDEmpaque = '" & Replace(IDEmpaque, "'", "''") & "'"
        If _EsTransaccion Then
            objDB.EjecutaDB(sSQL, Comando)
        Else
            objDB.EjecutaDB(sSQL)
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        ' The inner joins mean an Empaque whose IDTipoEmpaque or IDEstadoEmpaque has no match in
        ' its lookup table is left out of the result.
        sSQL = "SELECT  E.IDEmpaque, E.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, E.IDEstadoEmpaque, EE.Nombre AS NombreEstadoEmpaque, E.Nombre, E.Peso, E.Volumen, "
        sSQL = sSQL + " E.Observacion, E.Nota1, E.Nota2"
        sSQL = sSQL + " FROM Empaque AS E INNER JOIN"
        sSQL = sSQL + " TipoEmpaque AS TE ON E.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        sSQL = sSQL + " EstadoEmpaque AS EE ON E.IDEstadoEmpaque = EE.IDEstadoEmpaque"
        ' Ordering falls back to IDEmpaque unless _OrdenValido accepts both CampoOrdena and
        ' TipoOrdena, because those two values are pasted into the SQL as written.
        If Not _OrdenValido() Then
            sSQL = sSQL + " ORDER BY IDEmpaque"
        Else
            sSQL = sSQL + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            _Selecciona = objDB.SeleccionaDB(sSQL, "Empaque", Comando)
        Else
            _Selecciona = objDB.SeleccionaDB(sSQL, "Empaque")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT E.IDEmpaque, E.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, E.IDEstadoEmpaque, EE.Nombre AS NombreEstadoEmpaque, E.Nombre, E.Peso, E.Volumen, "
        sSQL = sSQL + " E.Observacion, E.Nota1, E.Nota2"
        sSQL = sSQL + " FROM Empaque AS E INNER JOIN"
        sSQL = sSQL + " TipoEmpaque AS TE ON E.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        sSQL = sSQL + " EstadoEmpaque AS EE ON E.IDEstadoEmpaque = EE.IDEstadoEmpaque"
        ' Matches the key exactly; SeleccionaProceso reads this result and uses only its first
        ' row.
        sSQL = sSQL & " WHERE E.IDEmpaque = '" & Replace(IDEmpaque, "'", "''") & "'"
        If _EsTransaccion Then
            _SeleccionaLlave = objDB.SeleccionaDB(sSQL, "Empaque", Comando)
        Else
            _SeleccionaLlave = objDB.SeleccionaDB(sSQL, "Empaque")
        End If
        '-- para obtener el resultado
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT E.IDEmpaque, E.IDTipoEmpaque, TE.Nombre AS NombreTipoEmpaque, E.IDEstadoEmpaque, EE.Nombre AS NombreEstadoEmpaque, E.Nombre, E.Peso, E.Volumen, "
        sSQL = sSQL + " E.Observacion, E.Nota1, E.Nota2"
        sSQL = sSQL + " FROM Empaque AS E INNER JOIN"
        sSQL = sSQL + " TipoEmpaque AS TE ON E.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        sSQL = sSQL + " EstadoEmpaque AS EE ON E.IDEstadoEmpaque = EE.IDEstadoEmpaque"
        ' WHERE 1 = 1 lets each optional condition start with AND; a CampoBusca that matches no
        ' Case adds nothing, and every joined row is returned.
        sSQL = sSQL & " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDEmpaque"
                ' Text fields match as a prefix: ValorBusca CA gives LIKE 'CA%', which finds CAJA
                ' and CARTON.
                sSQL = sSQL & " AND E.IDEmpaque LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoEmpaque"
                ' Val reads leading digits and stops at the first other character, so 12abc
                ' filters on 12 and abc filters on 0.
                sSQL = sSQL & " AND E.IDTipoEmpaque = " & Val(ValorBusca)
            Case "TipoEmpaque"
                sSQL = sSQL & " AND TE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDEstadoEmpaque"
                sSQL = sSQL & " AND E.IDEstadoEmpaque = " & Val(ValorBusca)
            Case "EstadoEmpaque"
                sSQL = sSQL & " AND EE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Nombre"
                sSQL = sSQL & " AND E.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Peso"
                ' Peso and Volumen use exact equality after Val, so 1,5 is read as 1 and matches
                ' only rows stored as exactly 1.
                sSQL = sSQL & " AND E.Peso = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case "Volumen"
                sSQL = sSQL & " AND E.Volumen = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Select
        If Not _OrdenValido() Then
            sSQL = sSQL + " ORDER BY IDEmpaque"
        Else
            sSQL = sSQL + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            _SeleccionaBusca = objDB.SeleccionaDB(sSQL, "Empaque", Comando)
        Else
            _SeleccionaBusca = objDB.SeleccionaDB(sSQL, "Empaque")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    Private Sub _SeleccionaProceso()
        Dim ds As Data.DataSet
        Dim itblData As Data.DataTable
        ' Loads by the current IDEmpaque; if the query itself failed, the properties are left
        ' unchanged and _Err keeps the database error.
        ds = _SeleccionaLlave()
        If Not _Err Then
            ' Only the first row is used. A NULL Observacion, Nota1 or Nota2 is loaded as
            ' Nothing.
            itblData = ds.Tables(0)
            If itblData.Rows.Count > 0 Then
                IDEmpaque = itblData.Rows(0).Item("IDEmpaque")
                IDTipoEmpaque = itblData.Rows(0).Item("IDTipoEmpaque")
                ' The name fields are written straight to the private fields because their
                ' properties are read-only.
                _NombreTipoEmpaque = itblData.Rows(0).Item("NombreTipoEmpaque")
                IDEstadoEmpaque = itblData.Rows(0).Item("IDEstadoEmpaque")
                _NombreEstadoEmpaque = itblData.Rows(0).Item("NombreEstadoEmpaque")
                Nombre = itblData.Rows(0).Item("Nombre")
                ' Going through the Peso and Volumen setters rounds loaded values to nDECIMALES
                ' places.
                Peso = itblData.Rows(0).Item("Peso")
                Volumen = itblData.Rows(0).Item("Volumen")
                Observacion = IIf(IsDBNull(itblData.Rows(0).Item("Observacion")), Nothing, itblData.Rows(0).Item("Observacion"))
                Nota1 = IIf(IsDBNull(itblData.Rows(0).Item("Nota1")), Nothing, itblData.Rows(0).Item("Nota1"))
                Nota2 = IIf(IsDBNull(itblData.Rows(0).Item("Nota2")), Nothing, itblData.Rows(0).Item("Nota2"))
            Else
                ' An empty result is reported as an error, with the missing IDEmpaque in the
                ' message, so callers handle not-found like any other failure.
                _Err = True
                _ErrorStr = "Falta información en la entidad Empaque para IDEmpaque " & IDEmpaque
            End If
        End If
        ' Both objects are disposed whether or not loading succeeded; the properties already hold
        ' the values read.
        If Not ds Is Nothing Then ds.Dispose() : ds = Nothing
        If Not itblData Is Nothing Then itblData.Dispose() : itblData = Nothing
    End Sub
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object
        Dim sSQL As String
        objDB = TipoDB("strConnSQL")
        ' Unlike SeleccionaBusca, each filled property becomes an exact-match condition, and the
        ' conditions are combined with AND.
        sSQL = "SELECT IDEmpaque, E.IDTipoEmpaque, TE.Nombre NombreTipoEmpaque, E.IDEstadoEmpaque, "
        sSQL = sSQL + " EE.Nombre NombreEstadoEmpaque, E.Nombre, Peso, Volumen, Observacion, Nota1, Nota2"
        sSQL = sSQL + " FROM Empaque AS E INNER JOIN"
        sSQL = sSQL + " TipoEmpaque AS TE ON E.IDTipoEmpaque = TE.IDTipoEmpaque INNER JOIN"
        sSQL = sSQL + " EstadoEmpaque AS EE ON E.IDEstadoEmpaque = EE.IDEstadoEmpaque"
        sSQL = sSQL & " WHERE 1 = 1"
        ' A property is skipped when it equals Nothing, which means an empty string for text and 0
        ' for numbers. With only IDTipoEmpaque = 3 set after Reinicia, the filter is just AND
        ' E.IDTipoEmpaque = 3, and a value of 0 can never be used as a filter.
        If IDEmpaque <> Nothing Then sSQL = sSQL & " AND E.IDEmpaque = '" & Replace(IDEmpaque, "'", "''") & "'"
        If IDTipoEmpaque <> Nothing Then sSQL = sSQL & " AND E.IDTipoEmpaque = " & IDTipoEmpaque.ToString
        If IDEstadoEmpaque <> Nothing Then sSQL = sSQL & " AND E.IDEstadoEmpaque = " & IDEstadoEmpaque.ToString
        If Nombre <> Nothing Then sSQL = sSQL & " AND E.Nombre = '" & Replace(Nombre, "'", "''") & "'"
        If Peso <> Nothing Then sSQL = sSQL & " AND E.Peso = " & Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Volumen <> Nothing Then sSQL = sSQL & " AND E.Volumen = " & Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)
        If Not _OrdenValido() Then
            sSQL = sSQL + " ORDER BY IDEmpaque"
        Else
            sSQL = sSQL + " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(sSQL, "Empaque", Comando)
        Else
            _SeleccionaBuscaGeneral = objDB.SeleccionaDB(sSQL, "Empaque")
        End If
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Function
    Private Function _OrdenValido() As Boolean
        ' Either value missing sends callers to the default IDEmpaque order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        ' Accepts one identifier, optionally prefixed by an alias and optionally in brackets, such
        ' as Nombre, E.Nombre or [E].[Nombre]; anything with spaces or other symbols, like Nombre
        ' DESC, is refused.
        If Not System.Text.RegularExpressions.Regex.IsMatch(CStr(CampoOrdena).Trim, _
            "^\[?[A-Za-z_][A-Za-z0-9_]*\]?(\.\[?[A-Za-z_][A-Za-z0-9_]*\]?)?$") Then Return False
        Dim sTipo As String = CStr(TipoOrdena).Trim.ToUpper
        ' The comparison uses the trimmed uppercase copy, so " desc " passes, while the SQL
        ' receives TipoOrdena as given.
        Return sTipo = "ASC" Or sTipo = "DESC"
    End Function
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        ' Example: index 6 maps to TipoBusqueda.Peso and returns Peso, which is the Case name
        ' SeleccionaBusca expects in CampoBusca; an index outside 0 to 7 returns Nothing.
        Select Case Seleccion
            Case TipoBusqueda.IDEmpaque
                _ComboSeleccion = "IDEmpaque"
            Case TipoBusqueda.IDTipoEmpaque
                _ComboSeleccion = "IDTipoEmpaque"
            Case TipoBusqueda.TipoEmpaque
                _ComboSeleccion = "TipoEmpaque"
            Case TipoBusqueda.IDEstadoEmpaque
                _ComboSeleccion = "IDEstadoEmpaque"
            Case TipoBusqueda.EstadoEmpaque
                _ComboSeleccion = "EstadoEmpaque"
            Case TipoBusqueda.Nombre
                _ComboSeleccion = "Nombre"
            Case TipoBusqueda.Peso
                _ComboSeleccion = "Peso"
            Case TipoBusqueda.Volumen
                _ComboSeleccion = "Volumen"
        End Select
    End Function
    Private Sub _Reinicia()
        ' Integer and Double properties set to Nothing become 0, which SeleccionaBuscaGeneral
        ' treats as no filter.
        IDEmpaque = Nothing
        IDTipoEmpaque = Nothing
        IDEstadoEmpaque = Nothing
        Nombre = Nothing
        Peso = Nothing
        Volumen = Nothing
        Observacion = Nothing
        Nota1 = Nothing
        Nota2 = Nothing
        ' The error state is cleared too, but Comando and the transaction flag are kept.
        _Err = False
        _ErrorStr = Nothing
    End Sub
    '-- funciones publicas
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
    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names are listed in TipoBusqueda order, so the selected position in the list, passed
        ' to ComboSeleccion, gives back the same name.
        _ComboBusqueda("IDEmpaque, IDTipoEmpaque, TipoEmpaque, IDEstadoEmpaque, EstadoEmpaque, Nombre, Peso, Volumen", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function
    Public Sub Reinicia()
        _Reinicia()
    End Sub
    Public Sub RegistraHistEtiquetaEmpaque(ByVal IDEmbarque As String, _
                                           ByVal IDUsuario As String, _
                                           ByVal EtiquetaEmpaque As String, _
                                           ByVal NumeroCaja As Integer, _
                                           ByVal IDTipoSalida As String, _
                                           ByVal IDTipoContenedor As Integer, _
                                           ByVal TipoAgrupacion As String, _
                                           ByVal TipoRegistro As String)
        Dim sSQL As String = Nothing
        ' Uses its own DBNew_Class instance with EjecutaQuery instead of TipoDB; it does not pass
        ' Comando and does not set _Err or _ErrorStr.
        Dim objDB As New DBNew_Class
        Try
            ' No column list is given, so the nine values must follow the column order of
            ' HistEtiquetaEmpaque; the vbCrLf breaks only split the statement text.
            sSQL = "Insert Into HistEtiquetaEmpaque values(" & vbCrLf
            sSQL = sSQL & "'" & Replace(IDEmbarque, "'", "''") & "'," & vbCrLf
            ' The timestamp comes from the local clock as text in yyyy-MM-dd HH:mm:ss form, with
            ' the date and the time read in two separate calls.
            sSQL = sSQL & "'" & Date.Today.ToString("yyyy-MM-dd") & " " & TimeOfDay.ToString("HH:mm:ss") & "'," & vbCrLf
            sSQL = sSQL & "'" & Replace(IDUsuario, "'", "''") & "'," & vbCrLf
            sSQL = sSQL & "'" & Replace(EtiquetaEmpaque, "'", "''") & "'," & vbCrLf
            ' Numbers are sent as quoted text, leaving the conversion to the database.
            sSQL = sSQL & "'" & CStr(NumeroCaja) & "'," & vbCrLf
            sSQL = sSQL & "'" & Replace(IDTipoSalida, "'", "''") & "'," & vbCrLf
            sSQL = sSQL & "'" & CStr(IDTipoContenedor) & "'," & vbCrLf
            sSQL = sSQL & "'" & Replace(TipoAgrupacion, "'", "''") & "'," & vbCrLf
            sSQL = sSQL & "'" & Replace(TipoRegistro, "'", "''") & "')" & vbCrLf
            ' Any exception, whether from building the text or from running it, is caught and
            ' dropped, so the caller gets no sign that the insert failed.
            objDB.EjecutaQuery(sSQL)
        Catch ex As Exception
        End Try
    End Sub
End Class
