''' <summary>
''' Maps rows of the VistaReporte table, one per user, report and column position, onto properties,
''' and runs insert, delete, update, select and count statements against that table. Each operation
''' gets a connection object from the inherited TipoDB using "strConnSQL". It builds SQL text from
''' the current property values, doubling single quotes in text fields, and runs it through the
''' late-bound EjecutaDB or SeleccionaDB. It then copies that object's Err and ErrorStr into the
''' inherited error fields. Callers set IDUsuario and NombreReporte, and Posicion for row-level
''' calls, before calling, and read the error fields afterwards.
''' </summary>
Public Class VistaReporte_Class
    Inherits EntidadGenerica_Class
    Private _IDUsuario As String
    Private _NombreReporte As String
    Private _Posicion As Integer
    Private _NombreColumna As String
    ''' <summary>
    ''' Stored and written to SQL as quoted text, not as a Boolean, so whatever string is assigned
    ''' is what the table receives.
    ''' </summary>
    Private _Visible As String
    Sub New()
    End Sub

    ''' <summary>
    ''' Chooses the WHERE filter used by Selecciona(OpcionConsulta): user only, or user and report
    ''' together.
    ''' </summary>
    Public Enum TipoConsulta
        PorUsuario = 0
        PorUsuarioReporte = 1
    End Enum

    ''' <summary>
    ''' Chooses how wide Elimina(OpcionElimina) deletes: every row of the user, or every position of
    ''' one report of the user.
    ''' </summary>
    Public Enum TipoEliminacion
        PorUsuario = 0
        PorUsuarioReporte = 1
    End Enum

    ''' <summary>
    ''' Chooses whether CuentaPorCondicion counts rows at the full key (user, report, position) or
    ''' across all positions of one user and report.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave = 0
        CuentaPorUsuarioReporte = 1
    End Enum

    Property IDUsuario() As String
        Get
            IDUsuario = _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property

    Property NombreReporte() As String
        Get
            NombreReporte = _NombreReporte
        End Get
        Set(ByVal Value As String)
            _NombreReporte = Value
        End Set
    End Property

    Property Posicion() As Integer
        Get
            Posicion = _Posicion
        End Get
        Set(ByVal Value As Integer)
            _Posicion = Value
        End Set
    End Property
    Property NombreColumna() As String
        Get
            NombreColumna = _NombreColumna
        End Get
        Set(ByVal Value As String)
            _NombreColumna = Value
        End Set
    End Property
    Property Visible() As String
        Get
            Visible = _Visible
        End Get
        Set(ByVal Value As String)
            _Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its quoted literal, e.g. O'Neil becomes
    ''' O''Neil; Posicion is numeric and is appended unquoted with ToString instead.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Inserts one row from all five properties; Posicion is appended bare between the quoted text
    ''' values.
    ''' </summary>
    Private Sub _Agrega()
        Dim MiConSQL As Object
        Dim strCadenaIS As String
        MiConSQL = TipoDB("strConnSQL")
        strCadenaIS = "INSERT INTO VistaReporte(IDUsuario,NombreReporte,Posicion,NombreColumna,Visible)"
        strCadenaIS = strCadenaIS & " VALUES ('"
        strCadenaIS = strCadenaIS & _TextoSQL(IDUsuario) & "','"
        strCadenaIS = strCadenaIS & _TextoSQL(NombreReporte) & "',"
        strCadenaIS = strCadenaIS & Posicion.ToString & ",'"
        strCadenaIS = strCadenaIS & _TextoSQL(NombreColumna) & "','"
        strCadenaIS = strCadenaIS & _TextoSQL(Visible) & "')"
        MiConSQL.EjecutaDB(strCadenaIS)
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes only the row matching all three key fields, so other positions of the same user and
    ''' report are kept.
    ''' </summary>
    Private Sub _Elimina()
        Dim MiConSQL As Object
        Dim Cad As String
        MiConSQL = TipoDB("strConnSQL")
        Cad = "DELETE FROM VistaReporte"
        Cad = Cad & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
        Cad = Cad & " AND NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        Cad = Cad & " AND Posicion = " & Posicion.ToString
        MiConSQL.EjecutaDB(Cad)
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns Nothing for an integer cast to TipoEliminacion that matches neither Case, and that
    ''' Nothing is then passed on to EjecutaDB.
    ''' </summary>
    Private Function _CreaCadenaElimina(ByVal OpcionElimina As TipoEliminacion) As String
        Dim cadElimina As String = Nothing
        Select Case OpcionElimina
            Case TipoEliminacion.PorUsuario
                cadElimina = "DELETE FROM VistaReporte"
                cadElimina = cadElimina & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
            Case TipoEliminacion.PorUsuarioReporte
                cadElimina = "DELETE FROM VistaReporte"
                cadElimina = cadElimina & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
                cadElimina = cadElimina & " AND NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        End Select
        Return cadElimina
    End Function

    Private Sub _Elimina(ByVal OpcionElimina As TipoEliminacion)
        Dim MiConSQL As Object
        Dim Cad As String
        MiConSQL = TipoDB("strConnSQL")
        Cad = _CreaCadenaElimina(OpcionElimina)
        MiConSQL.EjecutaDB(Cad)
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Key fields appear only in the WHERE clause, so this can change NombreColumna and Visible but
    ''' never move a row to another user, report or position; no affected-row count is examined
    ''' here.
    ''' </summary>
    Private Sub _Modifica()
        Dim MiConSQL As Object
        Dim Cad As String
        MiConSQL = TipoDB("strConnSQL")
        Cad = "UPDATE VistaReporte"
        Cad = Cad & " SET NombreColumna = '" & _TextoSQL(NombreColumna) & "',"
        Cad = Cad & " Visible = '" & _TextoSQL(Visible) & "'"
        Cad = Cad & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
        Cad = Cad & " AND NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        Cad = Cad & " AND Posicion = " & Posicion.ToString
        MiConSQL.EjecutaDB(Cad)
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
    End Sub

    ''' <summary>
    ''' Ignores every property and returns the whole table with no ORDER BY, so row order is left to
    ''' the database.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim MiConSQL As Object
        Dim MiDataSet As DataSet
        Dim Cad As String
        MiConSQL = TipoDB("strConnSQL")
        Cad = "SELECT IDUsuario,NombreReporte,Posicion,NombreColumna,Visible"
        Cad = Cad & " FROM VistaReporte"
        MiDataSet = MiConSQL.SeleccionaDB(Cad, "VistaReporte")
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
        Return MiDataSet
    End Function

    ''' <summary>
    ''' PorUsuario has no ORDER BY, while PorUsuarioReporte sorts by position, e.g. positions 3, 1,
    ''' 2 come back as 1, 2, 3.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim cadConsulta As String = Nothing

        Select Case OpcionConsulta
            Case TipoConsulta.PorUsuario
                cadConsulta = "SELECT IDUsuario, NombreReporte, Posicion, NombreColumna, Visible"
                cadConsulta = cadConsulta & " FROM VistaReporte"
                cadConsulta = cadConsulta & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
            Case TipoConsulta.PorUsuarioReporte
                cadConsulta = "SELECT IDUsuario, NombreReporte, Posicion, NombreColumna, Visible"
                cadConsulta = cadConsulta & " FROM VistaReporte"
                cadConsulta = cadConsulta & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
                cadConsulta = cadConsulta & " AND NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
                cadConsulta = cadConsulta & " ORDER BY IDUsuario, NombreReporte, Posicion"
        End Select

        Return cadConsulta
    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim MiConSQL As Object
        Dim Cad As String
        Dim MiDataSet As DataSet

        MiConSQL = TipoDB("strConnSQL")
        Cad = _CreaCadenaConsulta(OpcionConsulta)
        MiDataSet = MiConSQL.SeleccionaDB(Cad, "VistaReporte")
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
        Return MiDataSet
    End Function

    ''' <summary>
    ''' Looks up the single row at the full key. The column order differs from the other SELECTs,
    ''' but callers read the columns by name.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim MiConSQL As Object
        Dim MiDataSet As DataSet
        Dim Cad As String
        MiConSQL = TipoDB("strConnSQL")
        Cad = "SELECT IDUsuario, NombreReporte, NombreColumna, Posicion, Visible"
        Cad = Cad & " FROM VistaReporte"
        Cad = Cad & " WHERE IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
        Cad = Cad & " AND NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        Cad = Cad & " AND Posicion = " & Posicion.ToString
        MiDataSet = MiConSQL.SeleccionaDB(Cad, "VistaReporte")
        _Err = MiConSQL.Err
        _ErrorStr = MiConSQL.ErrorStr
        Return MiDataSet
    End Function

    ''' <summary>
    ''' Loads the keyed row back into the properties. If the lookup fails, the error recorded by
    ''' _SeleccionaLlave stays as is.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim MiConSQL As DataSet
        Dim MiTabla As DataTable
        MiConSQL = _SeleccionaLlave()
        If Not _Err Then
            MiTabla = MiConSQL.Tables(0)
            ' Only the first row is used; with the full key in the filter, more than one row could
            ' only come from duplicate keys in the table.
            If MiTabla.Rows.Count > 0 Then
                IDUsuario = MiTabla.Rows(0)("IDUsuario")
                NombreReporte = MiTabla.Rows(0)("NombreReporte")
                Posicion = MiTabla.Rows(0)("Posicion")
                NombreColumna = MiTabla.Rows(0)("NombreColumna")
                Visible = MiTabla.Rows(0)("Visible")
            Else
                ' Reports an empty result as an error, e.g. user ana, report Ventas, position 3
                ' gives a message ending "ana,Ventas,3," followed by the current NombreColumna.
                _Err = True
                _ErrorStr = "Falta información en la entidad VistaReporte para el IDUsuario, NombreReporte, Posicion, NombreColumna " & IDUsuario & "," & NombreReporte & "," & Posicion.ToString & "," & NombreColumna
            End If
        End If
        ' The DataSet is disposed here, so callers get only the copied property values and never
        ' the table itself.
        If Not MiConSQL Is Nothing Then
            MiConSQL.Dispose()
            MiConSQL = Nothing
        End If
        If Not MiTabla Is Nothing Then
            MiTabla.Dispose()
            MiTabla = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Counts rows at the full key; 0 means no row exists there yet.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorLlave() As String
        Dim miCadena As String
        miCadena = "SELECT Count(*) AS nRegistros"
        miCadena = miCadena & " FROM VistaReporte "
        miCadena = miCadena & " WHERE " & "IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
        miCadena = miCadena & " AND " & "NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        miCadena = miCadena & " AND " & "Posicion = " & Posicion.ToString
        Return miCadena
    End Function

    ''' <summary>
    ''' Counts every position stored for one user and report, e.g. a report with five configured
    ''' columns gives 5.
    ''' </summary>
    Private Function _CreaCadenaCuentaPorUsuarioReporte() As String
        Dim miCadena As String
        miCadena = "SELECT Count(*) AS nRegistros"
        miCadena = miCadena & " FROM VistaReporte "
        miCadena = miCadena & " WHERE " & "IDUsuario = '" & _TextoSQL(IDUsuario) & "'"
        miCadena = miCadena & " AND " & "NombreReporte = '" & _TextoSQL(NombreReporte) & "'"
        Return miCadena
    End Function

    ''' <summary>
    ''' Dispatches to the count builder for the option and returns Nothing for any value outside the
    ''' enum.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim Cad As String = Nothing
        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                Cad = _CreaCadenaCuentaPorLlave()
            Case OpcionCuenta.CuentaPorUsuarioReporte
                Cad = _CreaCadenaCuentaPorUsuarioReporte()
        End Select
        Return Cad
    End Function

    ''' <summary>
    ''' Runs the chosen count and returns it as a Double, though it is accumulated in the Integer
    ''' salida; with no rows or on failure the result stays 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim MiConSQL As Object
        Dim MiDataSet As DataSet
        Dim Cad As String
        Dim cadOuter As String
        Dim MiTabla As DataTable
        Dim salida As Integer = 0

        MiConSQL = TipoDB("strConnSQL")
        cadOuter = CadenaOuter()
        Cad = _CreaCuentaCondicion(OpcionCuenta, cadOuter)
        MiDataSet = MiConSQL.SeleccionaDB(Cad, "VistaReporte")
        ' Reads the connection object's own error flag, and copies it to _Err only when it is set,
        ' so a successful count does not reset an earlier error.
        If Not MiConSQL.err Then
            MiTabla = MiDataSet.Tables(0)
            If MiTabla.Rows.Count > 0 Then
                ' A NULL count yields 0, because Nothing converted to Integer is 0.
                salida = IIf(MiTabla.Rows(0).IsNull("nRegistros"), Nothing, MiTabla.Rows(0)("nRegistros"))
            End If
        Else
            _Err = MiConSQL.Err
            _ErrorStr = MiConSQL.ErrorStr
        End If
        If Not MiDataSet Is Nothing Then
            MiDataSet.Dispose()
            MiDataSet = Nothing
        End If
        If Not MiTabla Is Nothing Then
            MiTabla.Dispose()
            MiTabla = Nothing
        End If
        _CuentaPorCondicion = salida
    End Function

    ''' <summary>
    ''' The public members below only forward to the private implementations above, with no extra
    ''' checks.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Elimina(ByVal OpcionElimina As TipoEliminacion)
        _Elimina(OpcionElimina)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

    Public Function Selecciona() As DataSet
        Selecciona = _Selecciona()
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    ''' <summary>
    ''' Returns the raw DataSet for the full key without copying anything into the properties,
    ''' unlike SeleccionaProceso.
    ''' </summary>
    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' With CuentaPorLlave, a result of 0 means no row exists at the current key, and a result of 1
    ''' means one does.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
