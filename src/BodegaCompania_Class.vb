''' <summary>
''' Reads and writes rows of the BodegaCompania table, each pairing an IDBodega with an IDCompania,
''' by building SQL text from the current property values and joining Bodega and Compania to get
''' their names. Each database method gets a component from TipoDB("strConnSQL"), runs its statement
''' with EjecutaDB or SeleccionaDB, and copies that component's Err and ErrorStr into _Err and
''' _ErrorStr for the caller to check. Callers set IDBodega and IDCompania, plus CampoOrdena,
''' TipoOrdena, CampoBusca and ValorBusca for listings, before calling the public wrappers, which
''' only forward to the private methods. SeleccionaProceso fills the read-only name properties from
''' the row that matches both keys. ComboBusqueda and ComboSeleccion share one order of search field
''' names, so an index chosen in a list maps back to the CampoBusca value that _SeleccionaBusca
''' expects.
''' </summary>
Public Class BodegaCompania_Class : Inherits EntidadGenerica_Class

#Region " Declaración de variables "

    ''' <summary>
    ''' The two IDs together are the key for deletes and key lookups, while in the filtered listings
    ''' a zero value means no filter.
    ''' </summary>
    Private _IDBodega As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' The two name fields are filled only by _SeleccionaProceso and have no setters.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String

#End Region

#Region " Construcción de la clase "

    Public Sub New()

    End Sub

#End Region

#Region " Definición de propiedades "

    Public Property IDBodega() As Long
        Get
            Return Me._IDBodega
        End Get
        Set(ByVal val As Long)
            Me._IDBodega = val
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return Me._IDCompania
        End Get
        Set(ByVal val As Long)
            Me._IDCompania = val
        End Set
    End Property

    ''' <summary>
    ''' Stays empty until SeleccionaProceso finds a matching row.
    ''' </summary>
    Public ReadOnly Property NombreBodega() As String
        Get
            Return Me._NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            Return Me._NombreCompania
        End Get
    End Property

#End Region

#Region " Métodos Generador "

    Private Sub _Agrega()
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de inserción

        oDB = TipoDB("strConnSQL")

        ' Both keys are Long values written straight into the text, so IDBodega 3 and IDCompania 7
        ' give "VALUES (3,7)" with no quoting.
        strSQL = "INSERT INTO BodegaCompania (IDBodega,IDCompania)"
        strSQL &= " VALUES ("
        strSQL &= IDBodega.ToString & ","
        strSQL &= IDCompania.ToString & ")"
        oDB.EjecutaDB(strSQL)
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de eliminación

        oDB = TipoDB("strConnSQL")

        ' Both keys must match, so only that one pairing is removed.
        strSQL = "DELETE FROM BodegaCompania"
        strSQL &= " WHERE IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDCompania = " & IDCompania.ToString
        oDB.EjecutaDB(strSQL)
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de selección
        Dim dsDatos As DataSet  'DataSet con resultados

        oDB = TipoDB("strConnSQL")

        ' When bAlias is True, the IDCompania column comes back named Identificador instead.
        strSQL = "SELECT BC.IDBodega,B.Nombre AS Nombre,BC.IDCompania"
        If bAlias = True Then
            strSQL &= " AS Identificador"
        End If
        strSQL &= " ,C.Nombre AS NombreCompania"
        strSQL &= " FROM BodegaCompania AS BC INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania"
        ' WHERE 1 = 1 lets each optional filter below begin with AND, whichever filters apply.
        strSQL &= " WHERE 1 = 1"
        'Agrega parametros de consulta
        If IDBodega <> 0 Then
            strSQL &= " AND BC.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL &= " AND BC.IDCompania = " & IDCompania.ToString
        End If

        ' The caller's sort is used only if _OrdenValido accepts it. Otherwise rows come back in
        ' key order.
        If Not _OrdenValido() Then
            strSQL &= " ORDER BY BC.IDBodega, BC.IDCompania"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        dsDatos = oDB.SeleccionaDB(strSQL, "BodegaCompania")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDatos
    End Function

    Private Function _OrdenValido() As Boolean
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then Return False
        Dim strTipo As String = CStr(TipoOrdena).Trim().ToUpperInvariant()
        ' The direction is trimmed and upper-cased first, so " desc " passes.
        If strTipo <> "ASC" And strTipo <> "DESC" Then Return False
        ' Each comma-separated part must be a word, optionally bracketed and dotted. "B.Nombre"
        ' and "[BC].[IDBodega]" pass, but "Nombre DESC" fails on the space, and the whole sort
        ' then falls back to the default.
        For Each strParte As String In CStr(CampoOrdena).Split(","c)
            If Not System.Text.RegularExpressions.Regex.IsMatch(strParte.Trim(), "^\[?\w+\]?(\.\[?\w+\]?)*$") Then Return False
        Next
        Return True
    End Function

    Public Enum TipoConsulta
        CiasDeUnaBodega = 0
    End Enum

    ''' <summary>
    ''' The only option filters on IDBodega alone, with no zero check, and sorts by company.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String    'Cadena de selección

        Select Case OpcionConsulta
            Case TipoConsulta.CiasDeUnaBodega
                ' Both name columns are selected without aliases, unlike the other queries, which
                ' name the second one NombreCompania.
                strSQL = "SELECT BC.IDBodega,B.Nombre,BC.IDCompania, C.Nombre"
                strSQL = strSQL & " FROM BodegaCompania AS BC INNER JOIN"
                strSQL = strSQL & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
                strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania"
                strSQL = strSQL & " WHERE BC.IDBodega = " & Me.IDBodega
                strSQL = strSQL & " ORDER BY BC.IDCompania"
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Picked over the Boolean overload when a TipoConsulta value is passed, for example
    ''' Selecciona(TipoConsulta.CiasDeUnaBodega).
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de selección
        Dim dsDatos As DataSet  'DataSet con resultados

        oDB = TipoDB("strConnSQL")

        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        dsDatos = oDB.SeleccionaDB(strSQL, "BodegaCompania")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDatos
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de selección
        Dim dsDatos As DataSet  'DataSet con resultados

        oDB = TipoDB("strConnSQL")

        strSQL = "SELECT BC.IDBodega,B.Nombre AS Nombre,BC.IDCompania,C.Nombre AS NombreCompania"
        strSQL &= " FROM BodegaCompania AS BC INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania"
        ' Unlike _Selecciona, zero keys are not skipped here, so both values always become part of
        ' the condition.
        strSQL &= " WHERE BC.IDBodega = " & IDBodega.ToString
        strSQL &= " AND BC.IDCompania = " & IDCompania.ToString

        dsDatos = oDB.SeleccionaDB(strSQL, "BodegaCompania")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDatos
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim oDB As Object       'Referencia al componente.
        Dim strSQL As String    'Cadena de selección
        Dim dsDatos As DataSet  'DataSet con resultados

        oDB = TipoDB("strConnSQL")

        strSQL = "SELECT BC.IDBodega,B.Nombre AS Nombre,BC.IDCompania"
        If bAlias = True Then
            strSQL &= " AS Identificador"
        End If
        strSQL &= " ,C.Nombre AS NombreCompania"
        strSQL &= " FROM BodegaCompania AS BC INNER JOIN"
        strSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania"
        strSQL &= " WHERE 1 = 1"

        'Parámetros de búsqueda
        If IDCompania <> 0 Then
            strSQL &= " AND BC.IDCompania = " & IDCompania.ToString
        End If

        ' The cases use the names returned by _ComboSeleccion. Any other CampoBusca adds no
        ' condition.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads a leading number, so "12abc" searches for 12 and "abc" searches for 0.
                strSQL &= " AND BC.IDBodega= " & CLng(Val(ValorBusca)).ToString
            Case "Bodega"
                ' Quotes are doubled to stay inside the literal, and the trailing % makes this a
                ' prefix match: "O'Ne" becomes LIKE 'O''Ne%'.
                strSQL &= " AND B.Nombre LIKE '" & Replace(CStr(ValorBusca), "'", "''") & "%'"
            Case "IDCompania"
                strSQL &= " AND BC.IDCompania= " & CLng(Val(ValorBusca)).ToString
            Case "Compania"
                strSQL &= " AND C.Nombre LIKE '" & Replace(CStr(ValorBusca), "'", "''") & "%'"
        End Select

        If Not _OrdenValido() Then
            strSQL &= " ORDER BY BC.IDBodega, BC.IDCompania"
        Else
            strSQL &= " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If

        dsDatos = oDB.SeleccionaDB(strSQL, "BodegaCompania")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr

        Return dsDatos
    End Function

    Private Sub _SeleccionaProceso()
        Dim dsDatos As DataSet      'DataSet temporal
        Dim dtPryCivProceso As DataTable    'Referencia a la tabla

        dsDatos = _SeleccionaLlave()

        ' After a database error, the properties are left unchanged.
        If Not _Err Then
            dtPryCivProceso = dsDatos.Tables(0)
            If dtPryCivProceso.Rows.Count > 0 Then
                ' The IDs are overwritten with the stored values. The names go into the fields
                ' directly because their properties are read-only.
                IDBodega = dtPryCivProceso.Rows(0).Item("IDBodega")
                _NombreBodega = dtPryCivProceso.Rows(0).Item("Nombre")
                IDCompania = dtPryCivProceso.Rows(0).Item("IDCompania")
                _NombreCompania = dtPryCivProceso.Rows(0).Item("NombreCompania")
            Else
                ' A missing pairing is reported through the same _Err and _ErrorStr as a database
                ' failure, so callers check one place.
                _Err = True
                _ErrorStr = "Falta información en la entidad BodegaCompania para el IBodega " & IDBodega.ToString & " y IDCompania " & IDCompania
            End If
        End If

        'Libera los objetos
        If Not (dsDatos Is Nothing) Then
            dsDatos.Dispose()
            dsDatos = Nothing
        End If

        If Not (dtPryCivProceso Is Nothing) Then
            dtPryCivProceso.Dispose()
            dtPryCivProceso = Nothing
        End If
    End Sub

#End Region

#Region " Métodos para manipular combos "

    ''' <summary>
    ''' The values 0 to 3 follow the order of the list that ComboBusqueda builds: IDBodega, Bodega,
    ''' IDCompania, Compania.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDCompania = 2
        Compania = 3
    End Enum

    ''' <summary>
    ''' The alias list holds only the company fields, so index 0 is IDCompania and index 1 is
    ''' Compania.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDCompania = 0
        Compania = 1
    End Enum

    ''' <summary>
    ''' Seleccion 1 gives "Bodega" when bAlias is False and "Compania" when it is True. An index
    ''' outside the enum leaves strCampo unset and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim strCampo As String    'Campo para el combo
        Dim iSeleccion As Integer 'Índice seleccionado

        If bAlias = False Then
            iSeleccion = Seleccion
            Select Case iSeleccion
                Case TipoBusqueda.IDBodega
                    strCampo = "IDBodega"
                Case TipoBusqueda.Bodega
                    strCampo = "Bodega"
                Case TipoBusqueda.IDCompania
                    strCampo = "IDCompania"
                Case TipoBusqueda.Compania
                    strCampo = "Compania"
            End Select
        Else
            iSeleccion = Seleccion
            Select Case iSeleccion
                Case TipoBusquedaAlias.IDCompania
                    strCampo = "IDCompania"
                Case TipoBusquedaAlias.Compania
                    strCampo = "Compania"
            End Select
        End If

        Return strCampo
    End Function

#End Region

#Region " Enviadores "

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' With no argument, this Boolean overload runs the filtered listing without the alias.
    ''' </summary>
    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Selecciona = _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    ''' <summary>
    ''' IDBodega and IDCompania must be set first, since they are the lookup key.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The bAlias value given here must match the one later passed to ComboSeleccion, or the
    ''' indexes will point to different fields.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDBodega,Bodega,IDCompania,Compania", ddlBusqueda)
        Else
            _ComboBusqueda("IDCompania,Compania", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

#End Region

End Class
