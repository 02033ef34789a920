' Reads and writes rows of the PeriodoSecuencia table, joined to ClasePeriodoSecuencia for the
' class name, by building SQL text and running it through the late-bound object that
' TipoDB("strConnSQL") returns. Each public method forwards to a private counterpart, and most
' private ones copy that object's Err and ErrorStr into the inherited _Err and _ErrorStr, so
' callers check those after each call. Assigning Comando makes the later queries pass that command
' to the database object. The search helpers turn dropdown positions into column names, and
' _CargaComboDB fills a DropDownList with name/key pairs.
Imports System.Web.UI.WebControls

Public Class PeriodoSecuencia_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Held as Object and only ever handed on as the extra argument to EjecutaDB and SeleccionaDB.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Set to True by the Comando setter; nothing in the class sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' Values are positions in the list that ComboBusqueda builds, so index 3 maps through
    ''' ComboSeleccion to "ClasePeriodoSecuencia", which _SeleccionaBusca matches against the class
    ''' name C.Nombre.
    ''' </summary>
    Private Enum TipoBusqueda
        IDPeriodoSecuencia = 0
        Nombre = 1
        IDClasePeriodoSecuencia = 2
        ClasePeriodoSecuencia = 3
        DiasPeriodo = 4
    End Enum

    ''' <summary>
    ''' Alias mode offers only the first two search fields, matching the shorter list ComboBusqueda
    ''' passes when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDPeriodoSecuencia = 0
        Nombre = 1
    End Enum

    ' -- Propiedades -- '
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            ' Any assignment, even Nothing, switches the object to running its queries through
            ' Comando.
            _EsTransaccion = True
        End Set
    End Property

    Private _IDPeriodoSecuencia As Integer
    Public Property IDPeriodoSecuencia() As Integer
        Get
            Return _IDPeriodoSecuencia
        End Get
        Set(ByVal value As Integer)
            _IDPeriodoSecuencia = value
        End Set
    End Property

    Private _IDClasePeriodoSecuencia As Integer
    Public Property IDClasePeriodoSecuencia() As Integer
        Get
            Return _IDClasePeriodoSecuencia
        End Get
        Set(ByVal value As Integer)
            _IDClasePeriodoSecuencia = value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Private _DiasPeriodo As Long
    Public Property DiasPeriodo() As Long
        Get
            Return _DiasPeriodo
        End Get
        Set(ByVal value As Long)
            _DiasPeriodo = value
        End Set
    End Property

    ''' <summary>
    ''' No setter; only _SeleccionaProceso fills it, from the joined class name.
    ''' </summary>
    Private _NombreClase As String
    Public ReadOnly Property NombreClase() As String
        Get
            Return _NombreClase
        End Get
    End Property

    ' -- Funciones -- '
    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO PeriodoSecuencia (IDPeriodoSecuencia,IDClasePeriodoSecuencia,"
        strSQL = strSQL & " Nombre,DiasPeriodo)"
        strSQL = strSQL & " VALUES ("
        ' The key is written as given, not generated by the statement, so IDPeriodoSecuencia must
        ' be set before Agrega; Maximo returns the current highest key.
        strSQL = strSQL & IDPeriodoSecuencia.ToString & ","
        strSQL = strSQL & IDClasePeriodoSecuencia.ToString & ",'"
        ' Doubling single quotes keeps the name inside the literal, e.g. Mes's becomes 'Mes''s'.
        strSQL = strSQL & Replace(Nombre, "'", "''") & "',"
        strSQL = strSQL & DiasPeriodo.ToString & ")"

        If _EsTransaccion Then
            Call DB.EjecutaDB(strSQL, Comando)
        Else
            Call DB.EjecutaDB(strSQL)
        End If

        ' Copied after every statement so the caller sees the result of this call, not an earlier
        ' one.
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM PeriodoSecuencia"
        strSQL = strSQL & " WHERE IDPeriodoSecuencia = " & IDPeriodoSecuencia.ToString

        If _EsTransaccion Then
            Call DB.EjecutaDB(strSQL, Comando)
        Else
            Call DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Every non-key column is overwritten from the properties, so all of them must be loaded
        ' before Modifica, not only the changed one.
        strSQL = "UPDATE PeriodoSecuencia SET "
        strSQL = strSQL & " IDClasePeriodoSecuencia = " & IDClasePeriodoSecuencia.ToString & ","
        strSQL = strSQL & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        strSQL = strSQL & " DiasPeriodo = " & DiasPeriodo.ToString
        strSQL = strSQL & " WHERE IDPeriodoSecuencia = " & IDPeriodoSecuencia.ToString

        If _EsTransaccion Then
            Call DB.EjecutaDB(strSQL, Comando)
        Else
            Call DB.EjecutaDB(strSQL)
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDPeriodoSecuencia"
        ' With bAlias the key comes back as Identificador, so a caller can read it under a fixed
        ' column name.
        If bAlias Then strSQL = strSQL & " AS Identificador"
        strSQL = strSQL & " ,P.Nombre,P.IDClasePeriodoSecuencia,C.Nombre AS NombreClase, DiasPeriodo"
        strSQL = strSQL & " FROM PeriodoSecuencia AS P INNER JOIN"
        strSQL = strSQL & " ClasePeriodoSecuencia AS C ON P.IDClasePeriodoSecuencia = C.IDClasePeriodoSecuencia"
        ' CampoOrdena and TipoOrdena are pasted in as they are, so both must hold text the
        ' database accepts, e.g. "P.Nombre" and "DESC"; an empty CampoOrdena leaves ORDER BY with
        ' no column.
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia", Comando)
        Else
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "Select P.IDPeriodoSecuencia, P.Nombre, P.IDClasePeriodoSecuencia, C.Nombre AS NombreClase, P.DiasPeriodo"
        strSQL = strSQL & " FROM PeriodoSecuencia AS P INNER JOIN"
        strSQL = strSQL & " ClasePeriodoSecuencia AS C ON P.IDClasePeriodoSecuencia = C.IDClasePeriodoSecuencia"
        ' Returns zero or one row; _SeleccionaProceso treats zero rows as an error.
        strSQL = strSQL & " WHERE IDPeriodoSecuencia = " & IDPeriodoSecuencia.ToString

        If _EsTransaccion Then
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia", Comando)
        Else
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim DB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDPeriodoSecuencia"
        If bAlias Then strSQL = strSQL & " AS Identificador"
        strSQL = strSQL & " , P.Nombre, P.IDClasePeriodoSecuencia, C.Nombre AS NombreClase, P.DiasPeriodo"
        strSQL = strSQL & " FROM PeriodoSecuencia AS P INNER JOIN"
        strSQL = strSQL & " ClasePeriodoSecuencia AS C ON P.IDClasePeriodoSecuencia = C.IDClasePeriodoSecuencia"
        ' The always-true condition lets each case below simply append AND; a CampoBusca matching
        ' no case adds no filter and returns every row.
        strSQL = strSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDPeriodoSecuencia"
                ' Val reads the leading number of the text, so "12abc" searches for 12 and "abc"
                ' for 0.
                strSQL = strSQL & " AND IDPeriodoSecuencia = " & Val(ValorBusca)
            Case "Nombre"
                ' Prefix match: ValorBusca "Men" finds "Mensual".
                strSQL = strSQL & " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClasePeriodoSecuencia"
                strSQL = strSQL & " AND P.IDClasePeriodoSecuencia = " & Val(ValorBusca)
            Case "ClasePeriodoSecuencia"
                ' Searches by the class's name through the join rather than by its key.
                strSQL = strSQL & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "DiasPeriodo"
                strSQL = strSQL & " AND DiasPeriodo = " & Val(ValorBusca)
        End Select
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena

        If _EsTransaccion Then
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia", Comando)
        Else
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return ds
    End Function

    Private Sub _SeleccionaProceso()
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable

        ' Properties are left unchanged when the query itself failed.
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Values are assigned through implicit conversion, so the columns are expected to
                ' be non-null.
                IDPeriodoSecuencia = dt.Rows(0)("IDPeriodoSecuencia")
                Nombre = dt.Rows(0)("Nombre")
                IDClasePeriodoSecuencia = dt.Rows(0)("IDClasePeriodoSecuencia")
                _NombreClase = dt.Rows(0)("NombreClase")
                DiasPeriodo = dt.Rows(0)("DiasPeriodo")
            Else
                ' An absent key is reported the same way as a database error, with the key in the
                ' message.
                _Err = True
                _ErrorStr = "Falta información en la entidad PeriodoSecuencia para el IDPeriodoSecuencia " & IDPeriodoSecuencia.ToString
            End If
        End If

        ' Both objects are released whether or not the load succeeded.
        If IsNothing(ds) = False Then
            Call ds.Dispose()
            ds = Nothing
        End If
        If IsNothing(dt) = False Then
            Call dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim DB As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        Dim Maximo As Long

        strSQL = "SELECT Max(IDPeriodoSecuencia) FROM PeriodoSecuencia"
        ' CampoDB returns a single value; CStr then Val turn it into a number, e.g. "42" becomes
        ' 42.
        Maximo = Val(CStr(DB.CampoDB(strSQL)))

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        Return Maximo
    End Function

    ''' <summary>
    ''' A Seleccion outside the chosen enum matches no case, so the function returns Nothing, e.g. 4
    ''' with bAlias True.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDPeriodoSecuencia
                    _ComboSeleccion = "IDPeriodoSecuencia"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.IDClasePeriodoSecuencia
                    _ComboSeleccion = "IDClasePeriodoSecuencia"
                Case TipoBusqueda.ClasePeriodoSecuencia
                    _ComboSeleccion = "ClasePeriodoSecuencia"
                Case TipoBusqueda.DiasPeriodo
                    _ComboSeleccion = "DiasPeriodo"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDPeriodoSecuencia
                    _ComboSeleccion = "IDPeriodoSecuencia"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim DB As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strSQL As String

        ' Always ordered by key; CampoOrdena and TipoOrdena are not used here.
        strSQL = "SELECT IDPeriodoSecuencia, Nombre FROM PeriodoSecuencia"
        strSQL = strSQL & " ORDER BY IDPeriodoSecuencia"

        If _EsTransaccion Then
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia", Comando)
        Else
            ds = DB.SeleccionaDB(strSQL, "PeriodoSecuencia")
        End If

        _Err = DB.Err
        _ErrorStr = DB.ErrorStr

        If Not _Err Then
            dt = ds.Tables(0)
            ' The list is cleared only after a successful query, so on error it keeps its previous
            ' items.
            ComboBox.Items.Clear()
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    With dr
                        ComboBox.Items.Add(dr("Nombre"))
                        ' The item just added is the last one, so its Value is set to the row's
                        ' key while the text shows the name.
                        ComboBox.Items(ComboBox.Items.Count - 1).Value = dr("IDPeriodoSecuencia")
                    End With
                Next dr
            End If
        End If

        If IsNothing(ds) = False Then
            Call ds.Dispose()
            ds = Nothing
        End If
        If IsNothing(dt) = False Then
            Call dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each public member below forwards unchanged to its private counterpart.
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
        Call _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            ' The order of names in this list must match the values of TipoBusqueda, since
            ' ComboSeleccion maps a selected position back through that enum.
            Call _ComboBusqueda("IDPeriodoSecuencia,Nombre,IDClasePeriodoSecuencia,ClasePeriodoSecuencia,DiasPeriodo", ddlBusqueda)
        Else
            ' Kept in step with TipoBusquedaAlias.
            Call _ComboBusqueda("IDPeriodoSecuencia,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    ''' <summary>
    ''' The list is passed ByRef but only its Items collection is changed.
    ''' </summary>
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        Call _CargaComboDB(ComboBox)
    End Sub
End Class
