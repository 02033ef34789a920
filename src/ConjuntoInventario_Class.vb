''' <summary>
''' Maps rows of the ConjuntoInventario table, keyed by the string IDConjunto, to properties, and
''' builds SQL text to insert, delete, update, list and count those rows. Each operation gets a
''' late-bound database object from the inherited TipoDB and runs the statement either on its own or
''' through the command stored in Comando. It then copies that object's Err and ErrorStr into the
''' inherited _Err and _ErrorStr, which the caller must check. A caller fills the needed properties
''' first and then calls a public method, which forwards to a private one. Four user slots,
''' IDUsuario1 to IDUsuario4, hold the users for counts one to four, and NumeroConteo chooses which
''' slot an update writes or clears, while SeleccionaProceso loads a row by key back into the
''' properties, including the read-only Nombre values from joined tables.
''' </summary>
Public Class ConjuntoInventario_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command supplied by the caller; once set, it is passed as an extra argument to every
    ''' EjecutaDB and SeleccionaDB call made by this class.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and becomes True only through the Comando setter; nothing in this class sets it
    ''' back, so after one assignment every later call passes the command along.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDConjunto As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDEstadoInventario As Integer
    ''' <summary>
    ''' Slots for the users assigned to counts one to four; Agrega and the full Modifica write an
    ''' empty or Nothing slot as SQL NULL.
    ''' </summary>
    Private _IDUsuario1 As String
    Private _IDUsuario2 As String
    Private _IDUsuario3 As String
    Private _IDUsuario4 As String
    ''' <summary>
    ''' The Nombre fields have no setter; only SeleccionaProceso fills them, from the joined Bodega,
    ''' Compania, EstadoInventario and Usuario tables.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreEstadoInventario As String
    Private _NombreUsuario1 As String
    Private _NombreUsuario2 As String
    Private _NombreUsuario3 As String
    Private _NombreUsuario4 As String
    ''' <summary>
    ''' Chooses which of the four user slots ApartaXInv2, LiberaConjunto and EstadoInventario touch,
    ''' and supplies the count numbers compared in the CierreUbicacion query and the pending-count
    ''' query.
    ''' </summary>
    Private _NumeroConteo As Integer
    ''' <summary>
    ''' Acting user: written into the slot chosen by NumeroConteo, and used to limit listings to
    ''' that user's warehouses when IDBodega is 0.
    ''' </summary>
    Private _IDUsuario As String
    ''' <summary>
    ''' Location filter, read only by the CierreUbicacion query and the pending-count query.
    ''' </summary>
    Private _IDUbicacion As Long
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDConjunto() As String
        Get
            Return _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDEstadoInventario() As Integer
        Get
            Return _IDEstadoInventario
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInventario = Value
        End Set
    End Property
    Public Property IDUsuario1() As String
        Get
            Return _IDUsuario1
        End Get
        Set(ByVal Value As String)
            _IDUsuario1 = Value
        End Set
    End Property
    Public Property IDUsuario2() As String
        Get
            Return _IDUsuario2
        End Get
        Set(ByVal Value As String)
            _IDUsuario2 = Value
        End Set
    End Property
    Public Property IDUsuario3() As String
        Get
            Return _IDUsuario3
        End Get
        Set(ByVal Value As String)
            _IDUsuario3 = Value
        End Set
    End Property
    Public Property IDUsuario4() As String
        Get
            Return _IDUsuario4
        End Get
        Set(ByVal Value As String)
            _IDUsuario4 = Value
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
    Public ReadOnly Property NombreEstadoInventario() As String
        Get
            Return _NombreEstadoInventario
        End Get
    End Property
    Public ReadOnly Property NombreUsuario1() As String
        Get
            Return _NombreUsuario1
        End Get
    End Property
    Public ReadOnly Property NombreUsuario2() As String
        Get
            Return _NombreUsuario2
        End Get
    End Property
    Public ReadOnly Property NombreUsuario3() As String
        Get
            Return _NombreUsuario3
        End Get
    End Property
    Public ReadOnly Property NombreUsuario4() As String
        Get
            Return _NombreUsuario4
        End Get
    End Property
    Public Property NumeroConteo() As Integer
        Get
            Return _NumeroConteo
        End Get
        Set(ByVal Value As Integer)
            _NumeroConteo = Value
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal Value As String)
            _IDUsuario = Value
        End Set
    End Property
    Public Property IDUbicacion() As Long
        Get
            Return _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one INSERT covering every stored column. Text values are quoted with any single quote
    ''' doubled, and numbers are concatenated in their ToString form. IDConjunto must be set,
    ''' because ToString is called on it.
    ''' </summary>
    Private Sub _Agrega()

        Dim objDB As Object
        Dim strSQL As String

        objDB = TipoDB("strConnSQL")

        strSQL = "INSERT INTO ConjuntoInventario(IDConjunto, IDBodega, IDCompania,"
        strSQL = strSQL & " IDEstadoInventario,IDUsuario1, IDUsuario2, IDUsuario3, IDUsuario4)"
        strSQL = strSQL & " VALUES ('" & Replace(Me.IDConjunto.ToString, "'", "''") & "',"
        strSQL = strSQL & Me.IDBodega.ToString & ","
        strSQL = strSQL & Me.IDCompania.ToString & ","
        strSQL = strSQL & Me.IDEstadoInventario.ToString & ","
        ' In Visual Basic string comparison, both Nothing and an empty string equal Nothing, so
        ' either becomes NULL; any other value is quoted, for example ab'c becomes 'ab''c'.
        strSQL = strSQL & IIf(Me.IDUsuario1 = Nothing, "NULL", "'" & Replace(Me.IDUsuario1, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDUsuario2 = Nothing, "NULL", "'" & Replace(Me.IDUsuario2, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDUsuario3 = Nothing, "NULL", "'" & Replace(Me.IDUsuario3, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(Me.IDUsuario4 = Nothing, "NULL", "'" & Replace(Me.IDUsuario4, "'", "''") & "'") & ")"


        ' Every data method uses this branch: with a command the statement runs through it,
        ' otherwise EjecutaDB runs it alone.
        If _EsTransaccion Then

            objDB.EjecutaDB(strSQL, Me.Comando)

        Else

            objDB.EjecutaDB(strSQL)

        End If

        ' Database errors are not thrown here; they are copied from the database object, so the
        ' caller must read the inherited error fields after each call.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes the rows whose IDConjunto matches the property; a key with no row affects nothing.
    ''' </summary>
    Private Sub _Elimina()

        Dim objDB As Object
        Dim strsql As String

        objDB = TipoDB("strConnSQL")

        strSQL = "DELETE FROM ConjuntoInventario"
        strSQL = strSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then

            objDB.EjecutaDB(strSQL, Me.Comando)

        Else

            objDB.EjecutaDB(strSQL)

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes every set of the warehouse in IDBodega, whatever its company or state; with IDBodega
    ''' left at 0 the condition becomes IDBodega = 0.
    ''' </summary>
    Private Sub _EliminaXBodega()
        Dim objDB As Object
        Dim strsql As String

        objDB = TipoDB("strConnSQL")

        strSQL = "DELETE FROM ConjuntoInventario"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString

        If _EsTransaccion Then

            objDB.EjecutaDB(strSQL, Me.Comando)

        Else

            objDB.EjecutaDB(strSQL)

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Returns only the SQL text for the chosen kind of update, which _Modifica then runs; each
    ''' handled case ends with a WHERE on the current IDConjunto.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal OpcionModifica As TipoModificacion) As String
        Dim sSQL As String
        sSQL = "UPDATE ConjuntoInventario SET"
        Select Case OpcionModifica

            ' Writes IDEstadoInventario back as its own value, so matching rows are updated
            ' without any column changing.
            Case TipoModificacion.ApartaXInv
                sSQL = sSQL & " IDEstadoInventario = IDEstadoInventario"
                sSQL = sSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"

            ' Sets the state from the property and stores IDUsuario in the slot chosen by
            ' NumeroConteo. NumeroConteo must be 1 to 4: for any other value no assignment follows
            ' the comma, and the statement does not parse.
            Case TipoModificacion.ApartaXInv2
                sSQL = sSQL & " IDEstadoInventario = " & Me.IDEstadoInventario.ToString & ","
                Select Case Me.NumeroConteo
                    Case 1
                        sSQL = sSQL & " IDUsuario1 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                    Case 2
                        sSQL = sSQL & " IDUsuario2 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                    Case 3
                        sSQL = sSQL & " IDUsuario3 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                    Case 4
                        sSQL = sSQL & " IDUsuario4 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                End Select

                sSQL = sSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
            ' Lowers the stored state by 4 and empties the slot for NumeroConteo. For example, a
            ' stored state of 6 with NumeroConteo 2 gives state 2 and IDUsuario2 = NULL. The same
            ' 1 to 4 range is needed because of the trailing comma.
            Case TipoModificacion.LiberaConjunto
                sSQL = sSQL & " IDEstadoInventario = IDEstadoInventario - 4,"
                Select Case Me.NumeroConteo
                    Case 1
                        sSQL = sSQL & " IDUsuario1 = NULL"
                    Case 2
                        sSQL = sSQL & " IDUsuario2 = NULL"
                    Case 3
                        sSQL = sSQL & " IDUsuario3 = NULL"
                    Case 4
                        sSQL = sSQL & " IDUsuario4 = NULL"
                End Select

                sSQL = sSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"
            ' Sets the state, and also the user slot when NumeroConteo is not 0 and IDUsuario is
            ' neither Nothing nor empty. Here the comma comes before each slot assignment, so a
            ' NumeroConteo outside 1 to 4 just leaves the slots unchanged.
            Case TipoModificacion.EstadoInventario
                sSQL = sSQL & " IDEstadoInventario = " & Me.IDEstadoInventario.ToString

                ' And evaluates both sides; for an Integer, <> Nothing means not zero.
                If Me.NumeroConteo <> Nothing And Me.IDUsuario <> Nothing Then
                    Select Case Me.NumeroConteo
                        Case 1
                            sSQL = sSQL & ", IDUsuario1 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                        Case 2
                            sSQL = sSQL & ", IDUsuario2 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                        Case 3
                            sSQL = sSQL & ", IDUsuario3 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                        Case 4
                            sSQL = sSQL & ", IDUsuario4 = '" & Replace(Me.IDUsuario, "'", "''") & "'"
                    End Select
                End If

                sSQL = sSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"

        End Select

        Return sSQL
    End Function
    ''' <summary>
    ''' Runs the text from _CreaCadenaModificacion with the same command handling and error copying
    ''' as the other writers.
    ''' </summary>
    Private Sub _Modifica(ByVal OpcionModifica As TipoModificacion)
        Dim objDB As Object
        Dim sSQL As String

        objDB = TipoDB("strConnSQL")

        sSQL = _CreaCadenaModificacion(OpcionModifica)

        If _EsTransaccion Then

            objDB.EjecutaDB(sSQL, Me.Comando)

        Else

            objDB.EjecutaDB(sSQL)

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Overwrites every stored column except the key with the current property values, so
    ''' properties never set reach the row as 0 or NULL; loading with SeleccionaProceso first keeps
    ''' the values that were not changed.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object
        Dim strsql As String

        objDB = TipoDB("strConnSQL")

        strSQL = "UPDATE ConjuntoInventario SET"
        strSQL = strSQL & " IDBodega = " & Me.IDBodega.ToString & ","
        strSQL = strSQL & " IDCompania = " & Me.IDCompania.ToString & ","
        strSQL = strSQL & " IDEstadoInventario = " & Me.IDEstadoInventario.ToString & ","
        strSQL = strSQL & " IDUsuario1 = " & IIf(Me.IDUsuario1 = Nothing, "NULL", "'" & Replace(Me.IDUsuario1, "'", "''") & "'") & ","
        strSQL = strSQL & " IDUsuario2 = " & IIf(Me.IDUsuario2 = Nothing, "NULL", "'" & Replace(Me.IDUsuario2, "'", "''") & "'") & ","
        strSQL = strSQL & " IDUsuario3 = " & IIf(Me.IDUsuario3 = Nothing, "NULL", "'" & Replace(Me.IDUsuario3, "'", "''") & "'") & ","
        strSQL = strSQL & " IDUsuario4 = " & IIf(Me.IDUsuario4 = Nothing, "NULL", "'" & Replace(Me.IDUsuario4, "'", "''") & "'")
        strSQL = strSQL & " WHERE IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then

            objDB.EjecutaDB(strSQL, Me.Comando)

        Else

            objDB.EjecutaDB(strSQL)

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    ''' <summary>
    ''' Lists one company's sets with names from the joined tables. The INNER JOINs drop any set
    ''' whose warehouse, company or state has no matching row. The four LEFT OUTER JOINs keep sets
    ''' with empty user slots and return NULL names for them.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim strCadenaOuter As String
        Dim objDB As Object
        Dim sSQL As String
        Dim objDataSet As DataSet

        strCadenaOuter = CadenaOuter()
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT CI.IDConjunto, CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS Nombrecompania, CI.IDEstadoInventario, "
        sSQL = sSQL & " EI.Nombre AS NombreEstadoInventario, CI.IDUsuario1, U1.Nombre AS NombreUsuario1, CI.IDUsuario2, U2.Nombre AS NombreUsuario2, CI.IDUsuario3, "
        sSQL = sSQL & " U3.Nombre AS NombreUsuario3, CI.IDUsuario4, U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM ConjuntoInventario AS CI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON CI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON CI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON CI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON CI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON CI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON CI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE CI.IDCompania = " & Me.IDCompania.ToString
        ' A non-zero IDBodega narrows the list to that warehouse; with 0 it is limited to the
        ' warehouses linked to IDUsuario for this company in UsuarioBodegaCompania.
        If Me.IDBodega <> Nothing Then
            sSQL = sSQL & " AND CI.IDBodega = " & Me.IDBodega.ToString
        Else
            sSQL = sSQL & " AND CI.IDBodega IN (SELECT IDBodega"
            sSQL = sSQL & " FROM UsuarioBodegaCompania"
            sSQL = sSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
            sSQL = sSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"
        End If

        ' The default order by IDConjunto applies unless both CampoOrdena and TipoOrdena hold a
        ' value.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY CI.IDConjunto"
        Else
            sSQL = sSQL & " ORDER BY " & _CadenaOrdena()
        End If

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario")

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objDataSet
    End Function
    ''' <summary>
    ''' Kinds of query accepted by the Selecciona overload that takes an argument; CierreUbicacion
    ''' is the only one.
    ''' </summary>
    Public Enum TipoConsulta
        CierreUbicacion = 0
    End Enum
    ''' <summary>
    ''' CierreUbicacion picks sets that appear in CuentaInventario for the warehouse and location at
    ''' the previous count and whose state equals the current count. For example, NumeroConteo 3
    ''' looks for count 2 rows with state 3.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim sSQL As String
        Select Case OpcionConsulta

            Case TipoConsulta.CierreUbicacion
                sSQL = " SELECT IDConjunto, IDBodega,IDCompania, IDEstadoInventario,"
                sSQL = sSQL & " IDUsuario1,IDUsuario2,IDUsuario3,IDUsuario4"
                sSQL = sSQL & " FROM ConjuntoInventario "
                sSQL = sSQL & " WHERE IDConjunto IN (SELECT IDConjunto "
                sSQL = sSQL & " FROM CuentaInventario"
                sSQL = sSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                sSQL = sSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
                sSQL = sSQL & " AND NumeroConteo = " & (Me.NumeroConteo - 1).ToString & ")"
                sSQL = sSQL & " AND IDEstadoInventario = " & Me.NumeroConteo.ToString
        End Select

        Return sSQL
    End Function
    ''' <summary>
    ''' Takes an Integer, so the public overload's TipoConsulta value widens into it; sSQL starts as
    ''' Nothing, and concatenating Nothing yields just the built text.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim objDB As Object
        Dim sSQL As String
        Dim objDataSet As DataSet
        objDB = TipoDB("strConnSQL")

        sSQL = sSQL & _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario")

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objDataSet
    End Function
    ''' <summary>
    ''' Uses the same columns and joins as _Selecciona but filters only by IDConjunto;
    ''' SeleccionaProceso reads the first row returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strCadenaOuter As String
        Dim objDB As Object
        Dim sSQL As String
        Dim objDataSet As DataSet

        strCadenaOuter = CadenaOuter()
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT CI.IDConjunto, CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS Nombrecompania, CI.IDEstadoInventario, "
        sSQL = sSQL & " EI.Nombre AS NombreEstadoInventario, CI.IDUsuario1, U1.Nombre AS NombreUsuario1, CI.IDUsuario2, U2.Nombre AS NombreUsuario2, CI.IDUsuario3, "
        sSQL = sSQL & " U3.Nombre AS NombreUsuario3, CI.IDUsuario4, U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM ConjuntoInventario AS CI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON CI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON CI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON CI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON CI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON CI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON CI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE CI.IDConjunto = '" & Replace(Me.IDConjunto, "'", "''") & "'"

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario")

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objDataSet
    End Function
    ''' <summary>
    ''' Builds the same statement as _Selecciona, with the same warehouse and ordering rules.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDataSet As DataSet
        Dim objDB As Object
        Dim sSQL As String
        Dim strCadenaOuter As String

        strCadenaOuter = CadenaOuter()
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT CI.IDConjunto, CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS Nombrecompania, CI.IDEstadoInventario, "
        sSQL = sSQL & " EI.Nombre AS NombreEstadoInventario, CI.IDUsuario1, U1.Nombre AS NombreUsuario1, CI.IDUsuario2, U2.Nombre AS NombreUsuario2, CI.IDUsuario3, "
        sSQL = sSQL & " U3.Nombre AS NombreUsuario3, CI.IDUsuario4, U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM ConjuntoInventario AS CI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON CI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON CI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON CI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON CI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON CI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON CI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE CI.IDCompania = " & Me.IDCompania.ToString
        If Me.IDBodega <> Nothing Then
            sSQL = sSQL & " AND CI.IDBodega = " & Me.IDBodega.ToString
        Else
            sSQL = sSQL & " AND CI.IDBodega IN (SELECT IDBodega"
            sSQL = sSQL & " FROM UsuarioBodegaCompania"
            sSQL = sSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
            sSQL = sSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY CI.IDConjunto"
        Else
            sSQL = sSQL & " ORDER BY " & _CadenaOrdena()
        End If

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario")

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objDataSet
    End Function
    ''' <summary>
    ''' Loads the row for IDConjunto into the properties. If the query fails, its error stays in
    ''' _Err; if it returns no rows, _Err is set with a message naming the key. Because of the INNER
    ''' JOINs, a set whose warehouse, company or state cannot be joined is reported the same way.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objData As DataSet
        Dim objTabla As DataTable

        objData = _SeleccionaLlave()

        If Not _Err Then

            objTabla = objData.Tables(0)

            If objTabla.Rows.Count > 0 Then

                Me.IDBodega = objTabla.Rows(0).Item("IDBodega")
                Me.IDCompania = objTabla.Rows(0).Item("IDCompania")
                Me.IDEstadoInventario = objTabla.Rows(0).Item("IDEstadoInventario")
                ' NULL user slots become Nothing, so a later full Modifica writes them back as
                ' NULL.
                Me.IDUsuario1 = IIf(objTabla.Rows(0).IsNull("IDUsuario1"), Nothing, objTabla.Rows(0).Item("IDUsuario1"))
                Me.IDUsuario2 = IIf(objTabla.Rows(0).IsNull("IDUsuario2"), Nothing, objTabla.Rows(0).Item("IDUsuario2"))
                Me.IDUsuario3 = IIf(objTabla.Rows(0).IsNull("IDUsuario3"), Nothing, objTabla.Rows(0).Item("IDUsuario3"))
                Me.IDUsuario4 = IIf(objTabla.Rows(0).IsNull("IDUsuario4"), Nothing, objTabla.Rows(0).Item("IDUsuario4"))
                _NombreBodega = objTabla.Rows(0).Item("NombreBodega")
                ' Column lookup by name falls back to a case-insensitive match, so this finds the
                ' alias Nombrecompania used in the query.
                _NombreCompania = objTabla.Rows(0).Item("NombreCompania")
                _NombreEstadoInventario = objTabla.Rows(0).Item("NombreEstadoInventario")
                _NombreUsuario1 = IIf(objTabla.Rows(0).IsNull("NombreUsuario1"), Nothing, objTabla.Rows(0).Item("NombreUsuario1"))
                _NombreUsuario2 = IIf(objTabla.Rows(0).IsNull("NombreUsuario2"), Nothing, objTabla.Rows(0).Item("NombreUsuario2"))
                _NombreUsuario3 = IIf(objTabla.Rows(0).IsNull("NombreUsuario3"), Nothing, objTabla.Rows(0).Item("NombreUsuario3"))
                _NombreUsuario4 = IIf(objTabla.Rows(0).IsNull("NombreUsuario4"), Nothing, objTabla.Rows(0).Item("NombreUsuario4"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConjuntoInventario para el IDConjunto " & Me.IDConjunto

            End If
        End If
        ' Both objects are released whether or not the load succeeded; objTabla is still Nothing
        ' when the query failed.
        If Not IsNothing(objData) Then
            objData.Dispose()
            objData = Nothing
        End If
        If Not IsNothing(objTabla) Then
            objTabla.Dispose()
            objTabla = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the same statement as _Selecciona, differing only in spacing and in the letter case
    ''' of the default ORDER BY column.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim objDataSet As DataSet
        Dim objDB As Object
        Dim sSQL As String
        Dim strCadenaOuter As String

        strCadenaOuter = CadenaOuter()
        objDB = TipoDB("strConnSQL")
        sSQL = "SELECT  CI.IDConjunto, CI.IDBodega, B.Nombre AS NombreBodega, CI.IDCompania, C.Nombre AS Nombrecompania, CI.IDEstadoInventario, "
        sSQL = sSQL & " EI.Nombre AS NombreEstadoInventario, CI.IDUsuario1, U1.Nombre AS NombreUsuario1, CI.IDUsuario2, U2.Nombre AS NombreUsuario2, CI.IDUsuario3, "
        sSQL = sSQL & " U3.Nombre AS NombreUsuario3, CI.IDUsuario4, U4.Nombre AS NombreUsuario4"
        sSQL = sSQL & " FROM ConjuntoInventario AS CI INNER JOIN"
        sSQL = sSQL & " Bodega AS B ON CI.IDBodega = B.IDBodega INNER JOIN"
        sSQL = sSQL & " Compania AS C ON CI.IDCompania = C.IDCompania INNER JOIN"
        sSQL = sSQL & " EstadoInventario AS EI ON CI.IDEstadoInventario = EI.IDEstadoInventario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U1 ON CI.IDUsuario1 = U1.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U2 ON CI.IDUsuario2 = U2.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U3 ON CI.IDUsuario3 = U3.IDUsuario LEFT OUTER JOIN"
        sSQL = sSQL & " Usuario AS U4 ON CI.IDUsuario4 = U4.IDUsuario"
        sSQL = sSQL & " WHERE CI.IDCompania = " & Me.IDCompania.ToString
        If Me.IDBodega <> Nothing Then
            sSQL = sSQL & " AND CI.IDBodega = " & Me.IDBodega.ToString
        Else
            sSQL = sSQL & " AND CI.IDBodega IN (SELECT IDBodega"
            sSQL = sSQL & " FROM UsuarioBodegaCompania"
            sSQL = sSQL & " WHERE IDCompania = " & Me.IDCompania.ToString
            sSQL = sSQL & " AND IDUsuario = '" & Replace(Me.IDUsuario, "'", "''") & "')"
        End If

        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            sSQL = sSQL & " ORDER BY CI.IDconjunto"
        Else
            sSQL = sSQL & " ORDER BY " & _CadenaOrdena()
        End If

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(sSQL, "ConjuntoInventario")

        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return objDataSet
    End Function
    ''' <summary>
    ''' Turns CampoOrdena into bracketed identifiers: it splits on commas, then splits each name on
    ''' dots, trims any existing brackets and doubles any inner closing bracket. For example,
    ''' CampoOrdena 'B.Nombre, CI.IDConjunto' with TipoOrdena 'desc' gives [B].[Nombre],
    ''' [CI].[IDConjunto] DESC.
    ''' </summary>
    Private Function _CadenaOrdena() As String
        Dim sbCampos As New System.Text.StringBuilder()
        For Each strCampo As String In CStr(Me.CampoOrdena).Split(","c)
            Dim strPartes() As String = strCampo.Trim().Split("."c)
            For i As Integer = 0 To strPartes.Length - 1
                strPartes(i) = "[" & strPartes(i).Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
            Next
            If sbCampos.Length > 0 Then sbCampos.Append(", ")
            sbCampos.Append(String.Join(".", strPartes))
        Next
        ' Any TipoOrdena other than DESC, in any letter case, becomes ASC. The word is added once
        ' after all the columns, so in SQL it applies only to the last one, and earlier columns
        ' sort ascending.
        Dim strTipo As String = If(String.Equals(CStr(Me.TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return sbCampos.ToString() & " " & strTipo
    End Function
    Private Enum TipoBusqueda
        IDConjunto = 0
        IDBodega = 1
        IDCompania = 2
        IDEstadoInventario = 3
        IDUsuario1 = 4
        IDUsuario2 = 5
        IDUsuario3 = 6
        IDUsuario4 = 7
        NombreBodega = 8
        NombreEstadoInventario = 9
        NombreUsuario1 = 10
        NombreUsuario2 = 11
        NombreUsuario3 = 12
        NombreUsuario4 = 13
    End Enum
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim sWhereCond As String

        Return sWhereCond

    End Function

    ''' <summary>
    ''' Kinds of count that CuentaPorCondicion can run; _CreaCuentaCondicion builds the text.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorEstadoInventario
        CuentaPendienteConteoUbicacion
    End Enum
    ''' <summary>
    ''' CuentaPendienteConteoUbicacion counts sets listed in CuentaInventario for the warehouse and
    ''' location at the current count whose state is one higher. For example, NumeroConteo 2 matches
    ''' count 2 rows with state 3, the same pair the CierreUbicacion query uses with NumeroConteo 3.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim strSQL As String


        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPendienteConteoUbicacion
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL = strSQL & " FROM ConjuntoInventario"
                strSQL = strSQL & " WHERE IDConjunto IN (SELECT IDConjunto "
                strSQL = strSQL & " FROM CuentaInventario"
                strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
                strSQL = strSQL & " AND IDUbicacion = " & Me.IDUbicacion.ToString
                strSQL = strSQL & " AND NumeroConteo = " & Me.NumeroConteo.ToString & ")"
                strSQL = strSQL & " AND IDEstadoInventario = " & (Me.NumeroConteo + 1).ToString
        End Select
        Return strSQL

    End Function
    ''' <summary>
    ''' Runs the count and returns the first row's nRegistros, or 0 when there are no rows or the
    ''' value is NULL, because Nothing assigned to an Integer becomes 0. _Err and _ErrorStr are
    ''' written only when the query fails.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim intRegistros As Integer = 0
        Dim strSQL As String
        Dim objDB As Object
        Dim objDataSet As DataSet
        Dim objTabla As DataTable
        Dim strCadenaOuter As String

        objDB = TipoDB("strConnSQL")
        strCadenaOuter = CadenaOuter()

        strSQL = strSQL & _CreaCuentaCondicion(OpcionCuenta, strCadenaOuter)

        If _EsTransaccion Then

            objDataSet = objDB.SeleccionaDB(strSQL, "ConjuntoInventario", Me.Comando)

        Else

            objDataSet = objDB.SeleccionaDB(strSQL, "ConjuntoInventario")

        End If

        If Not objDB.err Then
            objTabla = objDataSet.Tables(0)
            If objTabla.Rows.Count > 0 Then
                intRegistros = IIf(objTabla.Rows(0).IsNull("nRegistros"), Nothing, objTabla.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr
        End If

        If Not IsNothing(objDataSet) Then
            objDataSet.Dispose()
            objDataSet = Nothing
        End If

        If Not IsNothing(objTabla) Then
            objTabla.Dispose()
            objTabla = Nothing
        End If

        Return intRegistros

    End Function


    ''' <summary>
    ''' The public members below only forward to the private implementations, so their behavior and
    ''' preconditions are those of the matching underscore method.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
    End Sub
    Public Sub EliminaXBodega()
        _EliminaXBodega()
    End Sub
    Public Sub Modifica(ByVal OpcionModifica As TipoModificacion)
        _Modifica(OpcionModifica)
    End Sub
    Public Sub Modifica()
        _Modifica()
    End Sub
    ''' <summary>
    ''' Update kinds passed to Modifica and switched on in _CreaCadenaModificacion.
    ''' </summary>
    Public Enum TipoModificacion
        ApartaXInv = 0
        ApartaXInv2 = 1
        LiberaConjunto = 2
        EstadoInventario = 3
        PorCierreUbicacion = 4
    End Enum
    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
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
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' Passes a fixed comma-separated column list, and the control by reference, to the inherited
    ''' _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega, Bodega, IDUbicacion, IDNave, IDArea, IDSector, IDPasillo, IDLado, IDUsoUbicacion, Uso, IDTipoUbicacion, Tipo, IDEstadoUbicacion, Estado, PosX, PosY, Capacidad", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    ''' <summary>
    ''' Returns the count as a Double, widened from the Integer computed in _CuentaPorCondicion.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
