''' <summary>
''' Maps one row of the DetalleTareaEmpaque table to properties and builds SQL text from them to
''' insert, update, delete, look up by key, list, search and count rows. Each public method forwards
''' to a private counterpart, which gets a database object from TipoDB("strConnSQL") and runs its
''' statement through EjecutaDB or SeleccionaDB. Most private methods then copy that object's Err
''' and ErrorStr into the inherited _Err and _ErrorStr. Assigning Comando switches every later call
''' to the overloads that take the command. Callers set the key (IDTarea, IDEmpaque) or the shipment
''' pair (IDEmbarque, IDDetalleEmbarque) first, then check the error fields afterwards.
''' </summary>
Public Class DetalleTareaEmpaque_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB whenever _EsTransaccion is True; it is
    ''' typed Object, so nothing here checks what it holds.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter changes this, and nothing here sets it back, not even Reinicia. Once
    ''' Comando has been assigned, every statement uses the overloads that take the command.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDTarea As String
    Private _IDEmpaque As String
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDEmbarque As String
    Private _IDDetalleEmbarque As Long
    Private _IDUsuario As String
    ''' <summary>
    ''' Holds the value already rounded to nDECIMALES places by the property setter.
    ''' </summary>
    Private _CantidadXEmpacar As Double

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment sets this flag, including an assignment of Nothing.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDTarea() As String
        Get
            Return _IDTarea
        End Get
        Set(ByVal value As String)
            _IDTarea = value
        End Set
    End Property

    Public Property IDEmpaque() As String
        Get
            Return _IDEmpaque
        End Get
        Set(ByVal value As String)
            _IDEmpaque = value
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Public Property IDEmbarque() As String
        Get
            Return _IDEmbarque
        End Get
        Set(ByVal value As String)
            _IDEmbarque = value
        End Set
    End Property

    Public Property IDDetalleEmbarque() As Long
        Get
            Return _IDDetalleEmbarque
        End Get
        Set(ByVal value As Long)
            _IDDetalleEmbarque = value
        End Set
    End Property

    Public Property CantidadXEmpacar() As Double
        Get
            ' Rounds on both read and write with Math.Round's default midpoint rule, which rounds
            ' to even. With nDECIMALES = 2, 0.125 is stored and read back as 0.12.
            Return Math.Round(_CantidadXEmpacar, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _CantidadXEmpacar = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property

    Private Function _TextoSQL(ByVal Valor As String) As String
        ' Doubles each single quote so the value can sit inside a '...' SQL literal, for example
        ' a'b becomes a''b.
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from the inherited CampoOrdena and TipoOrdena. Only listed column
    ''' names and ASC or DESC pass through; anything else falls back to the default order.
    ''' </summary>
    Private Function _CadenaOrdena() As String
        Dim OrdenDefault As String = " ORDER BY IDBodega,IDCompania,IDTarea"
        Dim Columnas() As String = {"IDTarea", "IDEmpaque", "IDBodega", "IDCompania", "IDEmbarque", "IDDetalleEmbarque", "IDUsuario", "CantidadXEmpacar"}

        ' If either setting is unset, the default order by warehouse, company and task is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return OrdenDefault

        ' Trimming and upper-casing first means " desc" and "Asc" are both accepted.
        Dim Direccion As String = Trim(CStr(TipoOrdena)).ToUpperInvariant()
        If Direccion <> "ASC" And Direccion <> "DESC" Then Return OrdenDefault

        ' CampoOrdena may list several columns; "idtarea, IDEMPAQUE" with "desc" gives " ORDER BY
        ' IDTarea,IDEmpaque DESC". "IDTarea,Foo" gives the default order, because Foo matches no
        ' column.
        Dim Partes() As String = CStr(CampoOrdena).Split(","c)
        For i As Integer = 0 To Partes.Length - 1
            Dim Campo As String = Trim(Partes(i))
            Dim Encontrado As String = Nothing
            For Each Columna As String In Columnas
                If String.Equals(Columna, Campo, StringComparison.OrdinalIgnoreCase) Then
                    Encontrado = Columna
                    Exit For
                End If
            Next
            If Encontrado Is Nothing Then Return OrdenDefault
            ' Uses the spelling from the list rather than the caller's, so only listed names reach
            ' the SQL text.
            Partes(i) = Encontrado
        Next

        ' The single direction word follows the last column, so in SQL it governs only that
        ' column; earlier columns sort ascending.
        Return " ORDER BY " & String.Join(",", Partes) & " " & Direccion
    End Function

    ''' <summary>
    ''' Inserts the current property values as one row. IDEmbarque and IDUsuario are written as NULL
    ''' when Nothing, and IDDetalleEmbarque when it is 0.
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO DetalleTareaEmpaque("
        strSQL += " IDTarea,IDEmpaque,IDBodega,IDCompania,IDEmbarque,IDDetalleEmbarque,IDUsuario,CantidadXEmpacar)"
        strSQL += " VALUES ('"
        strSQL += _TextoSQL(IDTarea) & "',"
        strSQL += "'" & _TextoSQL(IDEmpaque) & "',"
        strSQL += IDBodega.ToString & ","
        strSQL += IDCompania.ToString & ","
        ' IIf evaluates both branches, so _TextoSQL runs even when NULL is chosen.
        strSQL += IIf(IDEmbarque = Nothing, "NULL", "'" & _TextoSQL(IDEmbarque) & "'") & ","
        strSQL += IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & ","
        strSQL += IIf(IDUsuario = Nothing, "NULL", "'" & _TextoSQL(IDUsuario) & "'") & ","
        ' Invariant culture writes a decimal point regardless of the machine locale, so 2.5 never
        ' becomes 2,5 in the SQL.
        strSQL += CantidadXEmpacar.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

        ' The same branch appears in every database method: use the shared command while in
        ' transactional mode, otherwise let the database object run the statement alone.
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' Each call overwrites the error state, so callers must check it after every operation.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the single row identified by IDTarea together with IDEmpaque.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM DetalleTareaEmpaque"
        strSQL += " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"
        strSQL += " AND IDEmpaque = '" & _TextoSQL(IDEmpaque) & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by a rule chosen from TipoElimina; the statement text comes from _CreaCadenaElimina.
    ''' </summary>
    Private Sub _Elimina(ByVal TipoEliminacion As TipoElimina)
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = _CreaCadenaElimina(TipoEliminacion)

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _CreaCadenaElimina(ByVal TipoEliminacion As TipoElimina)
        Dim CadElimina As String = "DELETE FROM DetalleTareaEmpaque"

        Select Case TipoEliminacion
            Case TipoElimina.TodoEmbarque
                CadElimina += " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                ' A zero IDDetalleEmbarque is written as "= 0" here, not NULL as in insert and
                ' update.
                CadElimina += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString
        End Select

        Return CadElimina
    End Function

    ''' <summary>
    ''' Updates every non-key column of the row matched by IDTarea and IDEmpaque, using the NULL
    ''' rules of _Agrega. The key columns themselves cannot be changed this way.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE DetalleTareaEmpaque SET "
        strSQL += " IDBodega = " & IDBodega.ToString & ","
        strSQL += " IDCompania = " & IDCompania.ToString & ","
        strSQL += " IDEmbarque = " & IIf(IDEmbarque = Nothing, "NULL", "'" & _TextoSQL(IDEmbarque) & "'") & ","
        strSQL += " IDDetalleEmbarque = " & IIf(IDDetalleEmbarque = 0, "NULL", IDDetalleEmbarque.ToString) & ","
        strSQL += " IDUsuario = " & IIf(IDUsuario = Nothing, "NULL", "'" & _TextoSQL(IDUsuario) & "'") & ","
        strSQL += " CantidadXEmpacar = " & CantidadXEmpacar.ToString(System.Globalization.CultureInfo.InvariantCulture)
        strSQL += " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"
        strSQL += " AND IDEmpaque = '" & _TextoSQL(IDEmpaque) & "'"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every row of the table, ordered by _CadenaOrdena, in a DataSet table named
    ''' DetalleTareaEmpaque.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim datRes As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDTarea,IDEmpaque,IDBodega,IDCompania,IDEmbarque,IDDetalleEmbarque,"
        strSQL += "IDUsuario,CantidadXEmpacar"
        strSQL += " FROM DetalleTareaEmpaque"

        strSQL += _CadenaOrdena()

        If _EsTransaccion Then
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return datRes
    End Function

    ''' <summary>
    ''' Runs a predefined query whose text is chosen by OpcionConsulta in _CreaCadenaConsulta.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim datRes As DataSet
        Dim strSQL As String

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        If _EsTransaccion Then
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return datRes
    End Function

    ''' <summary>
    ''' For SeleccionaEmbarque, rows for the current shipment line are inner-joined to Embarque and
    ''' to DetalleTareaSurtido by IDTarea, adding weight, volume, product and quality state. Rows
    ''' without a matching shipment are dropped, and a task with several DetalleTareaSurtido rows
    ''' appears once per row.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim CadConsulta As String

        Select Case OpcionConsulta
            Case TipoConsulta.SeleccionaEmbarque

                CadConsulta = "SELECT DTE.IDTarea, DTE.IDEmpaque, DTE.IDBodega, DTE.IDCompania, DTE.IDEmbarque, DTE.IDDetalleEmbarque, DTE.IDUsuario, DTE.CantidadXEmpacar, DTS.Peso, "
                CadConsulta += " DTS.Volumen, DTS.IDProducto, DTS.IDEstadoCalidad"
                CadConsulta += " FROM DetalleTareaEmpaque AS DTE INNER JOIN"
                CadConsulta += " Embarque AS E ON DTE.IDEmbarque = E.IDEmbarque INNER JOIN"
                CadConsulta += " DetalleTareaSurtido AS DTS ON DTE.IDTarea = DTS.IDTarea"
                CadConsulta += " WHERE DTE.IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                CadConsulta += " AND DTE.IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        End Select

        Return CadConsulta
    End Function

    ''' <summary>
    ''' Fetches the row for the full key IDTarea plus IDEmpaque; SeleccionaProceso relies on this
    ''' result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim datRes As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDTarea,IDEmpaque,IDBodega,IDCompania,IDEmbarque,IDDetalleEmbarque,"
        strSQL += "IDUsuario,CantidadXEmpacar"
        strSQL += " FROM DetalleTareaEmpaque"
        strSQL += " WHERE IDTarea = '" & _TextoSQL(IDTarea) & "'"
        strSQL += " AND IDEmpaque = '" & _TextoSQL(IDEmpaque) & "'"

        If _EsTransaccion Then
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return datRes
    End Function

    ''' <summary>
    ''' Filters by the inherited CampoBusca: "IDTarea" is an exact match, and "IDEmpaque" is a
    ''' prefix match, so ValorBusca "EMP1" also finds EMP10. Any other CampoBusca returns all rows.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim datRes As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDTarea,IDEmpaque,IDBodega,IDCompania,IDEmbarque,IDDetalleEmbarque,"
        strSQL += "IDUsuario,CantidadXEmpacar"
        strSQL += " FROM DetalleTareaEmpaque"

        Select Case CampoBusca
            Case "IDTarea"
                strSQL += " WHERE IDTarea= '" & _TextoSQL(ValorBusca) & "'"
            Case "IDEmpaque"
                strSQL += " WHERE IDEmpaque LIKE '" & _TextoSQL(ValorBusca) & "%'"
        End Select

        strSQL += _CadenaOrdena()

        If _EsTransaccion Then
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return datRes
    End Function

    ''' <summary>
    ''' Copies the first keyed row into the properties. If the query succeeds but finds no row, it
    ''' reports the miss through _Err and _ErrorStr.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objData As DataSet = _SeleccionaLlave()
        Dim objTable As DataTable

        If Not _Err Then
            objTable = objData.Tables(0)

            If objTable.Rows.Count > 0 Then
                IDTarea = objTable.Rows(0)("IDTarea")
                IDEmpaque = objTable.Rows(0)("IDEmpaque")
                IDBodega = objTable.Rows(0)("IDBodega")
                IDCompania = objTable.Rows(0)("IDCompania")
                ' A database NULL becomes Nothing, and for IDDetalleEmbarque Nothing converts to
                ' 0. That matches the NULL rules used on write, so a load followed by Modifica
                ' keeps NULL columns NULL.
                IDEmbarque = IIf(objTable.Rows(0).IsNull("IDEmbarque"), Nothing, objTable.Rows(0)("IDEmbarque"))
                IDDetalleEmbarque = IIf(objTable.Rows(0).IsNull("IDDetalleEmbarque"), Nothing, objTable.Rows(0)("IDDetalleEmbarque"))
                IDUsuario = IIf(objTable.Rows(0).IsNull("IDUsuario"), Nothing, objTable.Rows(0)("IDUsuario"))
                ' Assigning through the property rounds the loaded amount to nDECIMALES again.
                CantidadXEmpacar = objTable.Rows(0)("CantidadXEmpacar")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad DetalleTareaEmpaque para IDTarea " & IDTarea & " IDEmpaque " & IDEmpaque

            End If
        End If

        ' objTable stays Nothing when the query failed, so the second check skips it.
        If Not objData Is Nothing Then
            objData.Dispose()
            objData = Nothing
        End If

        If Not objTable Is Nothing Then
            objTable.Dispose()
            objTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The members take the values 0 to 7 in order; _ComboSeleccion receives these as plain
    ''' integers.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTarea
        IDEmpaque
        IDBodega
        IDCompania
        IDEmbarque
        IDDetalleEmbarque
        IDUsuario
        CantidadXEmpacar
    End Enum

    ''' <summary>
    ''' Lists rows, filtered by IDBodega only when it is non-zero. "WHERE 1 = 1" lets each optional
    ''' condition start with AND.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim datRes As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDTarea,IDEmpaque,IDBodega,IDCompania,IDEmbarque,IDDetalleEmbarque,"
        strSQL += "IDUsuario,CantidadXEmpacar"
        strSQL += " FROM DetalleTareaEmpaque"
        strSQL += " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL += " AND IDBodega = " & IDBodega.ToString
        End If

        strSQL += _CadenaOrdena()

        If _EsTransaccion Then
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            datRes = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return datRes
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda value into a column name for CampoBusca: 0 gives "IDTarea" and 1 gives
    ''' "IDEmpaque". Any other value returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strSeleccion As String

        Select Case Seleccion
            Case TipoBusqueda.IDTarea
                strSeleccion = "IDTarea"
            Case TipoBusqueda.IDEmpaque
                strSeleccion = "IDEmpaque"
        End Select

        Return strSeleccion
    End Function

    ''' <summary>
    ''' Clears all data properties and the error state, but leaves Comando and _EsTransaccion as
    ''' they were, so a reset object stays in transactional mode.
    ''' </summary>
    Private Sub _Reinicia()
        IDTarea = Nothing
        IDEmpaque = Nothing
        IDBodega = 0
        IDCompania = 0
        IDEmbarque = Nothing
        IDDetalleEmbarque = 0
        IDUsuario = Nothing
        CantidadXEmpacar = 0
        _Err = False
        _ErrorStr = Nothing
    End Sub

    ''' <summary>
    ''' Counts the rows for the current shipment line. A database error is not copied into _Err
    ''' here; the method simply returns 0. The count is held as an Integer, returned as Double, then
    ''' narrowed to Integer by the public wrapper.
    ''' </summary>
    Private Function _TotalTareasEmbarque() As Double
        Dim dblTotal As Integer = 0
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objData As DataSet
        Dim objTable As DataTable
        Dim strSQL As String

        strSQL = "SELECT Count(*) as nRegistros"
        strSQL += " FROM DetalleTareaEmpaque"
        strSQL += " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
        strSQL += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        If _EsTransaccion Then
            objData = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque", Comando)
        Else
            objData = objDB.SeleccionaDB(strSQL, "DetalleTareaEmpaque")
        End If

        If Not objDB.err Then
            objTable = objData.Tables(0)
            If objTable.Rows.Count > 0 Then
                ' Count(*) without GROUP BY yields one row; the NULL branch would give Nothing,
                ' which converts to 0.
                dblTotal = IIf(objTable.Rows(0).IsNull("nRegistros"), Nothing, objTable.Rows(0)("nRegistros"))
            End If
        End If

        If Not objData Is Nothing Then
            objData.Dispose()
            objData = Nothing
        End If

        If Not objTable Is Nothing Then
            objTable.Dispose()
            objTable = Nothing
        End If

        Return dblTotal
    End Function


    Public Enum OpcionCuenta
        CuentaPorEmbarque
    End Enum

    ''' <summary>
    ''' For CuentaPorEmbarque, builds the same count as _TotalTareasEmbarque; the cadOuter argument
    ''' does not appear in the text built here.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String
        Dim CadConsulta As String

        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorEmbarque

                CadConsulta = "SELECT Count(*) AS nRegistros"
                CadConsulta += " FROM DetalleTareaEmpaque"
                CadConsulta += " WHERE IDEmbarque = '" & _TextoSQL(IDEmbarque) & "'"
                CadConsulta += " AND IDDetalleEmbarque = " & IDDetalleEmbarque.ToString

        End Select

        Return CadConsulta
    End Function

    ''' <summary>
    ''' Runs the count chosen by OpcionCuenta and returns it. On a database error it copies the
    ''' error fields and returns 0.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim cadOuter As String
        Dim dblTotal As Integer = 0
        Dim objDB As Object = TipoDB("strConnSQL")
        Dim objData As DataSet
        Dim objTable As DataTable
        Dim CadConsulta As String

        cadOuter = CadenaOuter()
        ' CadConsulta starts as Nothing, and VB string concatenation treats Nothing as empty, so
        ' this yields just the built query.
        CadConsulta += _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        If _EsTransaccion Then
            objData = objDB.SeleccionaDB(CadConsulta, "DetalleTareaEmpaque", Comando)
        Else
            objData = objDB.SeleccionaDB(CadConsulta, "DetalleTareaEmpaque")
        End If

        If Not objDB.err Then
            objTable = objData.Tables(0)

            If objTable.Rows.Count > 0 Then
                dblTotal = IIf(objTable.Rows(0).IsNull("nRegistros"), Nothing, objTable.Rows(0)("nRegistros"))
            End If
        Else
            _Err = objDB.Err
            _ErrorStr = objDB.ErrorStr
        End If

        If Not objData Is Nothing Then
            objData.Dispose()
            objData = Nothing
        End If

        If Not objTable Is Nothing Then
            objTable.Dispose()
            objTable = Nothing
        End If

        Return dblTotal
    End Function

    Public Enum TipoConsulta
        SeleccionaEmbarque
    End Enum

    Public Enum TipoElimina
        TodoEmbarque
    End Enum

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    Public Sub Elimina(ByVal TipoEliminacion As TipoElimina)
        _Elimina(TipoEliminacion)
    End Sub

    Public Sub Modifica()
        _Modifica()
    End Sub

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

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Passes "Nombre" and the caller's control to the inherited _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("Nombre", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub Reinicia()
        _Reinicia()
    End Sub

    ''' <summary>
    ''' Narrows the Double from _TotalTareasEmbarque back to Integer.
    ''' </summary>
    Public Function TotalTareasEmbarque() As Integer
        Return _TotalTareasEmbarque()
    End Function

    ''' <summary>
    ''' Returns the count as Double; the underlying value is a whole number held in an Integer.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
