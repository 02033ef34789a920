''' <summary>
''' Stores one row of the BodegaCompaniaEquipo link table, which ties a Bodega, a Compania and an
''' Equipo by their three IDs, and reads it back joined with the names of those three rows. Callers
''' set the ID properties, then call Agrega or Elimina to insert or delete that exact key, or
''' SeleccionaLlave or SeleccionaProceso to read it; only SeleccionaProceso also fills the read-only
''' Nombre properties. Selecciona and SeleccionaBusca return lists, narrowed by a nonzero IDCompania
''' and by the CampoBusca and ValorBusca pair, and sorted by _OrdenSql from CampoOrdena and
''' TipoOrdena. Each database method builds SQL from the current property values, runs it through
''' the object from General_Module.TipoDB, and copies that object's Err and ErrorStr into _Err and
''' _ErrorStr, so callers check those after each call.
''' </summary>
Public Class BodegaCompaniaEquipo_Class : Inherits EntidadGenerica_Class

#Region " Atributos "
    ' TABLA: BodegaCompaniaEquipo
    Private _IDBodega As Long
    Private _IDCompania As Long
    ''' <summary>
    ''' Integer, unlike the two Long keys, so it is converted with CInt when read back from a row.
    ''' </summary>
    Private _IDEquipo As Integer
    ' TABLA: Bodega
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Private _NombreBodega As String
    ' TABLA: Compania
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Private _NombreCompania As String
    ' TABLA: Equipo
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Private _NombreEquipo As String
#End Region

#Region " Propiedades "
    ' TABLA: BodegaCompaniaEquipo
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Valor As Long)
            _IDBodega = Valor
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Valor As Long)
            _IDCompania = Valor
        End Set
    End Property
    Public Property IDEquipo() As Integer
        Get
            Return _IDEquipo
        End Get
        Set(ByVal Valor As Integer)
            _IDEquipo = Valor
        End Set
    End Property
    ' TABLA: Bodega
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Public ReadOnly Property NombreBodega() As String
        Get
            ' The three names stay Nothing until _SeleccionaProceso finds a matching row.
            Return _NombreBodega
        End Get
    End Property
    ' TABLA: Compania
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    ' TABLA: Equipo
    ' CAMPOS CALCULADOS EN STORE PROCEDURE O VISTAS
    Public ReadOnly Property NombreEquipo() As String
        Get
            Return _NombreEquipo
        End Get
    End Property
#End Region

#Region " Metodos Privados  "
    ''' <summary>
    ''' The member names double as the CampoBusca strings tested in _SeleccionaBusca and returned by
    ''' _ComboSeleccion, so renaming a member changes which search a caller's string selects.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDEquipo = 2
        Equipo = 3
    End Enum
    ''' <summary>
    ''' The three IDs are inlined as numbers, so IDBodega 3, IDCompania 5 and IDEquipo 7 give
    ''' "INSERT INTO BodegaCompaniaEquipo (IDBodega,IDCompania,IDEquipo) VALUES (3,5,7)".
    ''' </summary>
    Private Sub _Agrega()
        'LLamado a la definicion del metodo
        Dim Comando As Object
        Dim Sql As String
        ' The object is late bound, so EjecutaDB, SeleccionaDB, Err and ErrorStr are resolved at
        ' run time.
        Comando = General_Module.TipoDB("strConnSQL")
        Sql = "INSERT INTO BodegaCompaniaEquipo (IDBodega,IDCompania,IDEquipo)"
        Sql = Sql & " VALUES ("
        Sql = Sql & Me.IDBodega.ToString() & ","
        Sql = Sql & Me.IDCompania.ToString() & ","
        Sql = Sql & Me.IDEquipo.ToString() & ")"
        Comando.EjecutaDB(Sql)
        ' Errors are not raised; they are only recorded in _Err and _ErrorStr, replacing the
        ' result of any earlier call.
        _Err = Comando.Err
        _ErrorStr = Comando.ErrorStr
    End Sub
    ''' <summary>
    ''' Deletes by all three IDs, so only the row with exactly this key combination is removed.
    ''' </summary>
    Private Sub _Elimina()
        'LLamado a la definicion del metodo
        Dim Comando As Object
        Dim Sql As String
        Comando = General_Module.TipoDB("strConnSQL")
        Sql = "DELETE FROM BodegaCompaniaEquipo"
        Sql = Sql & " WHERE IDBodega = " & Me.IDBodega.ToString
        Sql = Sql & " AND IDCompania = " & Me.IDCompania.ToString
        Sql = Sql & " AND IDEquipo = " & Me.IDEquipo.ToString
        Comando.EjecutaDB(Sql)
        _Err = Comando.Err
        _ErrorStr = Comando.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        'LLamado a la definicion del metodo
        Dim Comando As Object
        Dim Sql As String
        Dim ds As DataSet
        Comando = General_Module.TipoDB("strConnSQL")
        Sql = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        Sql = Sql & " BC.IDEquipo, E.Nombre AS NombreEquipo"
        ' Inner joins drop any link row whose Bodega, Compania or Equipo row does not exist.
        Sql = Sql & " FROM BodegaCompaniaEquipo AS BC INNER JOIN"
        Sql = Sql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " Equipo AS E ON BC.IDEquipo = E.IDEquipo"
        ' The always-true condition lets each optional filter be appended with AND whether or not
        ' an earlier one was added.
        Sql = Sql & " WHERE 1 = 1"
        ' With IDCompania 0 no company filter is added and every link row is returned.
        If Me.IDCompania <> 0 Then
            Sql = Sql & " AND BC.IDCompania = " & Me.IDCompania.ToString
        End If
        Sql = Sql & _OrdenSql()
        ds = Comando.SeleccionaDB(Sql, "BodegaCompaniaEquipo")
        _Err = Comando.Err
        _ErrorStr = Comando.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' Unlike the list queries, all three keys are always applied, including a key left at 0.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        'LLamado a la definicion del metodo
        Dim Comando As Object
        Dim Sql As String
        Dim ds As DataSet
        Comando = General_Module.TipoDB("strConnSQL")
        Sql = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        Sql = Sql & " BC.IDEquipo, E.Nombre AS NombreEquipo"
        Sql = Sql & " FROM BodegaCompaniaEquipo AS BC INNER JOIN"
        Sql = Sql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " Equipo AS E ON BC.IDEquipo = E.IDEquipo"
        Sql = Sql & " WHERE BC.IDBodega = " & Me.IDBodega.ToString
        Sql = Sql & " AND BC.IDCompania = " & Me.IDCompania.ToString
        Sql = Sql & " AND BC.IDEquipo = " & Me.IDEquipo.ToString
        ds = Comando.SeleccionaDB(Sql, "BodegaCompaniaEquipo")
        _Err = Comando.Err
        _ErrorStr = Comando.ErrorStr
        Return ds
    End Function
    Private Function _SeleccionaBusca() As DataSet
        'LLamado a la definicion del metodo
        Dim Comando As Object
        Dim Sql As String
        Dim ds As DataSet
        Comando = General_Module.TipoDB("strConnSQL")
        Sql = "SELECT BC.IDBodega, B.Nombre AS NombreBodega, BC.IDCompania, C.Nombre AS NombreCompania,"
        Sql = Sql & " BC.IDEquipo, E.Nombre AS NombreEquipo"
        Sql = Sql & " FROM BodegaCompaniaEquipo AS BC INNER JOIN"
        Sql = Sql & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " Equipo AS E ON BC.IDEquipo = E.IDEquipo"
        Sql = Sql & " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            Sql = Sql & " AND BC.IDCompania = " & Me.IDCompania.ToString
        End If
        ' A CampoBusca that matches no case adds no filter, leaving only the optional company
        ' filter.
        Select Case Me.CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                'Consulta para numeros
                Sql = Sql & " AND BC.IDBodega= " & CLng(Val(Me.ValorBusca)).ToString
            Case TipoBusqueda.Bodega.ToString
                'consulta para letras
                Sql = Sql & " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            ' These two company cases are literal strings outside TipoBusqueda and outside the
            ' list ComboBusqueda passes.
            Case "IDCompania"
                Sql = Sql & " AND BC.IDCompania= " & CLng(Val(Me.ValorBusca)).ToString
            Case "Compania"
                Sql = Sql & " AND C.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDEquipo.ToString
                Sql = Sql & " AND BC.IDEquipo= " & CLng(Val(Me.ValorBusca)).ToString
            Case TipoBusqueda.Equipo.ToString
                Sql = Sql & " AND E.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select
        Sql = Sql & _OrdenSql()
        ds = Comando.SeleccionaDB(Sql, "BodegaCompaniaEquipo")
        _Err = Comando.Err
        _ErrorStr = Comando.ErrorStr
        Return ds
    End Function
    ''' <summary>
    ''' Loads this object from the row that matches its current key, overwriting the IDs with the
    ''' stored values and setting the three names.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        'LLamado a la definicion del metodo
        Dim Ds As DataSet = _SeleccionaLlave()
        Dim Dt As DataTable = Nothing
        ' On a query error Dt stays Nothing and the properties are left unchanged.
        If Not _Err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                Me.IDBodega = CLng(Dt.Rows(0)("IDBodega"))
                _NombreBodega = CStr(Dt.Rows(0)("NombreBodega"))
                Me.IDCompania = CLng(Dt.Rows(0)("IDCompania"))
                _NombreCompania = CStr(Dt.Rows(0)("NombreCompania"))
                Me.IDEquipo = CInt(Dt.Rows(0)("IDEquipo"))
                _NombreEquipo = CStr(Dt.Rows(0)("NombreEquipo"))
            Else
                ' An empty result is also reported through _Err, so callers cannot tell "no such
                ' key" from a database failure by _Err alone.
                _Err = True
                _ErrorStr = "Falta información en la entidad BodegaCompaniaEquipo para el IBodega " & Me.IDBodega.ToString & " y IDCompania " & Me.IDCompania.ToString & " y IDEquipo " & Me.IDEquipo.ToString
            End If
        End If
        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Dt IsNot Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the ORDER BY clause, falling back to ordering by the full key whenever the requested
    ''' field or direction cannot be used.
    ''' </summary>
    Private Function _OrdenSql() As String
        Const OrdenDefecto As String = " ORDER BY BC.IDBodega, BC.IDCompania, BC.IDEquipo"
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Return OrdenDefecto
        End If
        ' Direction is trimmed and uppercased, so " desc " is accepted as DESC, while any other
        ' word such as "DOWN" gives the default order.
        Dim Direccion As String = CStr(Me.TipoOrdena).Trim().ToUpperInvariant()
        If Direccion <> "ASC" AndAlso Direccion <> "DESC" Then
            Return OrdenDefecto
        End If
        ' Each field of the comma-separated list, and each dotted part of it, is stripped of its
        ' brackets and then rewrapped, with any ] doubled, so "BC.IDBodega, BC.IDEquipo" becomes
        ' "[BC].[IDBodega], [BC].[IDEquipo]". An empty part, as in "BC.", falls back to the
        ' default order.
        Dim Campos() As String = CStr(Me.CampoOrdena).Split(","c)
        For c As Integer = 0 To Campos.Length - 1
            Dim Partes() As String = Campos(c).Trim().Split("."c)
            For i As Integer = 0 To Partes.Length - 1
                Dim Parte As String = Partes(i).Trim().TrimStart("["c).TrimEnd("]"c)
                If Parte.Length = 0 Then
                    Return OrdenDefecto
                End If
                Partes(i) = "[" & Parte.Replace("]", "]]") & "]"
            Next
            Campos(c) = String.Join(".", Partes)
        Next
        ' The direction is written once after the last field, so under SQL rules "BC.IDBodega,
        ' BC.IDEquipo" with DESC sorts IDBodega ascending and only IDEquipo descending.
        Return " ORDER BY " & String.Join(", ", Campos) & " " & Direccion
    End Function
    ''' <summary>
    ''' Maps a TipoBusqueda value to its name, for example 2 to "IDEquipo", the string
    ''' _SeleccionaBusca expects in CampoBusca.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Return TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                Return TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDEquipo
                Return TipoBusqueda.IDEquipo.ToString
            Case TipoBusqueda.Equipo
                Return TipoBusqueda.Equipo.ToString
        End Select
        ' Any value outside 0 to 3 gives Nothing, which matches no search case.
        Return Nothing
    End Function
#End Region

#Region " Metodos Publicos  "
    ''' <summary>
    ''' The public methods only forward to the private ones of the same name, so callers must set
    ''' the IDs first.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub
    Public Sub Elimina()
        _Elimina()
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
    ''' <summary>
    ''' Call this, not SeleccionaLlave, when the Nombre properties are needed, since only this
    ''' method stores the row into the object.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The four fields are listed in the same order as the TipoBusqueda values 0 to 3.
        _ComboBusqueda("IDBodega,Bodega,IDEquipo,Equipo", ddlBusqueda)
    End Sub
    ''' <summary>
    ''' Combined with ComboBusqueda, a list position such as 1 returns "Bodega", the name to place
    ''' in CampoBusca.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
