' Reads and writes rows of the NoAccesoTipoEquipo table by building SQL text from this object's
' key properties and passing it to the database object returned by TipoDB("strConnSQL"), then
' copying that object's Err and ErrorStr into _Err and _ErrorStr. Callers set the ID and Pos
' properties first and then call a public method, which forwards to its private counterpart;
' results come back as a DataSet or as values written into the properties. Assigning Comando
' switches every later statement of the instance onto that command object, so this entity can join
' a transaction that other code controls. The joined queries add the Nombre columns of TipoEquipo,
' Bodega, Nave, Area, Sector and Pasillo, and SeleccionaProceso loads one such row back into the
' properties. Sort text for the listing queries is checked by _CadenaOrden before it is appended
' to the SQL.
Imports System.Text.RegularExpressions

Public Class NoAccesoTipoEquipo_Class
	Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed as the extra argument to EjecutaDB and SeleccionaDB whenever
    ''' _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' False from New and set True only by the Comando setter; nothing in this class sets it back,
    ''' so one assignment to Comando affects every later call on the instance.
    ''' </summary>
    Private _EsTransaccion As Boolean
    ''' <summary>
    ''' IDTipoEquipo through PosYF (excluding PosX and PosY) together form the eleven-column match
    ''' used by _Agrega, _Elimina and _SeleccionaLlave.
    ''' </summary>
    Private _IDTipoEquipo As Int32
    Private _IDBodega As Int32
    Private _IDNave As Int32
    Private _IDArea As Int32
    Private _IDSector As Int32
    ''' <summary>
    ''' Unlike the other IDs this is text, so every query wraps it in quotes and doubles its
    ''' apostrophes.
    ''' </summary>
    Private _IDPasillo As String
    Private _IDLado As Int32
    Private _PosXI As Int32
    Private _PosXF As Int32
    Private _PosYI As Int32
    Private _PosYF As Int32
    Private _PosX As Int32
    Private _PosY As Int32
    ''' <summary>
    ''' The Nombre fields have no setters; they stay empty until _SeleccionaProceso finds a row and
    ''' copies the joined names in.
    ''' </summary>
    Private _NombreTipoEquipo As String
    Private _NombreBodega As String
    Private _NombreNave As String
    Private _NombreArea As String
    Private _NombreSector As String
    Private _NombrePasillo As String

    Public Sub New()

        _EsTransaccion = False

    End Sub

    ''' <summary>
    ''' Assigning any value, even Nothing, turns on transaction mode for this instance.
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Valor As Object)
            _Comando = Valor
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDTipoEquipo() As Int32
        Get
            Return _IDTipoEquipo
        End Get
        Set(ByVal Valor As Int32)
            _IDTipoEquipo = Valor
        End Set
    End Property
    Public Property IDBodega() As Int32
        Get
            Return _IDBodega
        End Get
        Set(ByVal Valor As Int32)
            _IDBodega = Valor
        End Set
    End Property
    Public Property IDNave() As Int32
        Get
            Return _IDNave
        End Get
        Set(ByVal Valor As Int32)
            _IDNave = Valor
        End Set
    End Property
    Public Property IDArea() As Int32
        Get
            Return _IDArea
        End Get
        Set(ByVal Valor As Int32)
            _IDArea = Valor
        End Set
    End Property
    Public Property IDSector() As Int32
        Get
            Return _IDSector
        End Get
        Set(ByVal Valor As Int32)
            _IDSector = Valor
        End Set
    End Property
    Public Property IDPasillo() As String
        Get
            Return _IDPasillo
        End Get
        Set(ByVal Valor As String)
            _IDPasillo = Valor
        End Set
    End Property
    Public Property IDLado() As Int32
        Get
            Return _IDLado
        End Get
        Set(ByVal Valor As Int32)
            _IDLado = Valor
        End Set
    End Property
    Public Property PosXI() As Int32
        Get
            Return _PosXI
        End Get
        Set(ByVal Valor As Int32)
            _PosXI = Valor
        End Set
    End Property
    Public Property PosXF() As Int32
        Get
            Return _PosXF
        End Get
        Set(ByVal Valor As Int32)
            _PosXF = Valor
        End Set
    End Property
    Public Property PosYI() As Int32
        Get
            Return _PosYI
        End Get
        Set(ByVal Valor As Int32)
            _PosYI = Valor
        End Set
    End Property
    Public Property PosYF() As Int32
        Get
            Return _PosYF
        End Get
        Set(ByVal Valor As Int32)
            _PosYF = Valor
        End Set
    End Property
    Public ReadOnly Property NombreTipoEquipo() As String
        Get
            Return _NombreTipoEquipo
        End Get
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property
    Public ReadOnly Property NombreArea() As String
        Get
            Return _NombreArea
        End Get
    End Property
    Public ReadOnly Property NombreSector() As String
        Get
            Return _NombreSector
        End Get
    End Property
    Public ReadOnly Property NombrePasillo() As String
        Get
            Return _NombrePasillo
        End Get
    End Property
    Public Property PosX() As Int32
        Get
            Return _PosX
        End Get
        Set(ByVal Valor As Int32)
            _PosX = Valor
        End Set
    End Property
    Public Property PosY() As Int32
        Get
            Return _PosY
        End Get
        Set(ByVal Valor As Int32)
            _PosY = Valor
        End Set
    End Property
    ''' <summary>
    ''' Returns " ORDER BY " plus the checked field list and direction, or Nothing after setting
    ''' _Err and _ErrorStr; callers test for Nothing and stop before touching the database.
    ''' </summary>
    Private Function _CadenaOrden() As String

        ' Trim(CStr(...)) turns an unset value into an empty string, so a blank TipoOrdena simply
        ' adds no direction.
        Dim direccion As String = Trim(CStr(TipoOrdena))
        Dim campos As String = Trim(CStr(CampoOrdena))
        Dim valido As Boolean = True

        ' The direction must be empty, ASC or DESC in any letter case; anything else fails the
        ' whole string.
        If direccion <> "" AndAlso Not direccion.Equals("ASC", StringComparison.OrdinalIgnoreCase) AndAlso Not direccion.Equals("DESC", StringComparison.OrdinalIgnoreCase) Then
            valido = False
        End If

        If valido Then
            ' An empty CampoOrdena still splits into one empty piece, which the pattern below
            ' rejects, so an empty field list is reported as an error rather than producing a bare
            ' ORDER BY.
            For Each campo As String In campos.Split(","c)
                ' Each piece must be one or more dot-joined names, each either bracketed or
                ' starting with a letter or underscore followed by word characters, optionally
                ' followed by its own ASC or DESC; for example "NTE.IDBodega" and "[Nombre] desc"
                ' pass, while "IDBodega;DROP" fails.
                If Not Regex.IsMatch(campo, "^\s*(\[[^\]]+\]|[\p{L}_]\w*)(\.(\[[^\]]+\]|[\p{L}_]\w*))*(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
                    valido = False
                    Exit For
                End If
            Next
        End If

        ' A direction written on the last field cannot be followed by TipoOrdena as well.
        If valido AndAlso direccion <> "" AndAlso Regex.IsMatch(campos, "\s(ASC|DESC)\s*$", RegexOptions.IgnoreCase) Then
            valido = False
        End If

        ' Rejection stops here without calling the database, and _ErrorStr carries this fixed
        ' message rather than the rejected text.
        If Not valido Then
            _Err = True
            _ErrorStr = "Campo de ordenamiento no válido para la entidad NoAccesoTipoEquipo"
            Return Nothing
        End If

        ' Example: CampoOrdena "NTE.IDBodega, NTE.IDNave" with TipoOrdena "DESC" gives " ORDER BY
        ' NTE.IDBodega, NTE.IDNave DESC", so the direction applies only to the last field; with a
        ' blank TipoOrdena the text ends in a harmless trailing space.
        Return " ORDER BY " & campos & " " & direccion

    End Function
    ''' <summary>
    ''' Inserts one row holding all eleven key values; there is no return value, so callers check
    ''' _Err afterwards.
    ''' </summary>
    Private Sub _Agrega()

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "INSERT INTO NoAccesoTipoEquipo(IDTipoEquipo, IDBodega,"
        strSQL &= " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF)"
        strSQL &= " VALUES ("
        strSQL &= IDTipoEquipo.ToString & "," & IDBodega.ToString & ","
        strSQL &= IDNave.ToString & "," & IDArea.ToString & "," & IDSector.ToString & ",'"
        ' Doubling apostrophes keeps the quoted literal intact: an IDPasillo of O'1 is written as
        ' 'O''1'.
        strSQL &= Replace(IDPasillo, "'", "''") & "'," & IDLado.ToString & "," & PosXI.ToString & ","
        strSQL &= PosXF.ToString & "," & PosYI.ToString & "," & PosYF.ToString & ")"

        ' With Comando set, the insert runs on the caller's command so it commits or rolls back
        ' with the rest of that work.
        If _EsTransaccion Then
            bd.EjecutaDB(strSQL, Comando)
        Else
            bd.EjecutaDB(strSQL)
        End If

        ' Copied whether the call succeeded or not, which clears any earlier error left on this
        ' object.
        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub
    ''' <summary>
    ''' Deletes only rows whose eleven key columns all equal the current properties, so the Pos
    ''' range must match exactly, not just overlap; this method itself does not check how many rows
    ''' were removed.
    ''' </summary>
    Private Sub _Elimina()

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "DELETE FROM NoAccesoTipoEquipo"
        strSQL &= " WHERE IDTipoEquipo = " & IDTipoEquipo.ToString
        strSQL &= " AND IDBodega = " & IDBodega.ToString
        strSQL &= " AND IDNave = " & IDNave.ToString
        strSQL &= " AND IDArea = " & IDArea.ToString
        strSQL &= " AND IDSector = " & IDSector.ToString
        strSQL &= " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND IDLado = " & IDLado.ToString
        strSQL &= " AND PosXI = " & PosXI.ToString
        strSQL &= " AND PosXF = " & PosXF.ToString
        strSQL &= " AND PosYI = " & PosYI.ToString
        strSQL &= " AND PosYF = " & PosYF.ToString

        If _EsTransaccion Then
            bd.EjecutaDB(strSQL, Comando)
        Else
            bd.EjecutaDB(strSQL)
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Sub
    ''' <summary>
    ''' Lists every row joined to its parent names; all joins are INNER, so a row whose composite
    ''' parent key (for example IDBodega, IDNave, IDArea, IDSector and IDPasillo for Pasillo) has no
    ''' match is left out of the result.
    ''' </summary>
    Private Function _Selecciona() As DataSet

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT  NTE.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, NTE.IDBodega, B.Nombre AS NombreBodega, NTE.IDNave, N.Nombre AS NombreNave, NTE.IDArea, "
        strSQL &= " A.Nombre AS NombreArea, NTE.IDSector, S.Nombre AS NombreSector, NTE.IDPasillo, P.Nombre AS NombrePasillo, NTE.IDLado, NTE.PosXI, NTE.PosXF, NTE.PosYI, "
        strSQL &= " NTE.PosYF"
        strSQL &= " FROM NoAccesoTipoEquipo AS NTE INNER JOIN"
        strSQL &= " TipoEquipo AS TE ON NTE.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSQL &= " Bodega AS B ON NTE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Nave AS N ON NTE.IDBodega = N.IDBodega AND NTE.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON NTE.IDBodega = A.IDBodega AND NTE.IDNave = A.IDNave AND NTE.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON NTE.IDBodega = S.IDBodega AND NTE.IDNave = S.IDNave AND NTE.IDArea = S.IDArea AND NTE.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON NTE.IDBodega = P.IDBodega AND NTE.IDNave = P.IDNave AND NTE.IDArea = P.IDArea AND NTE.IDSector = P.IDSector AND "
        strSQL &= " NTE.IDPasillo = P.IDPasillo"

        ' Ordering is mandatory here: when CampoOrdena fails validation, the method returns
        ' Nothing and the query is never sent.
        Dim strOrden As String = _CadenaOrden()
        If strOrden Is Nothing Then
            Return Nothing
        End If
        strSQL &= strOrden

        If _EsTransaccion Then
            _Selecciona = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            _Selecciona = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Function
    ''' <summary>
    ''' Matches the location down to IDLado but ignores the four Pos columns, so it returns every
    ''' range stored for that side; it selects the bare table with no joins and no ordering.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorCoordenadas() As String

        Dim strSQL As String = ""

        strSQL = "SELECT IDTipoEquipo,IDBodega,IDNave,IDArea,IDSector,IDPasillo," &
               " IDLado, PosXI, PosXF, PosYI, PosYF" &
               " FROM NoAccesoTipoEquipo" &
               " WHERE IDTipoEquipo = " & IDTipoEquipo.ToString &
               " AND IDBodega = " & IDBodega.ToString &
               " AND IDNave = " & IDNave.ToString &
               " AND IDArea = " & IDArea.ToString &
               " AND IDSector = " & IDSector.ToString &
               " AND IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'" &
               " AND IDLado = " & IDLado.ToString

        Return strSQL

    End Function
    ''' <summary>
    ''' Maps the option to its SQL builder; SeleccionaPorCoordenadas is the only case, and any other
    ''' value falls through to return Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta) As String

        Select Case OpcionConsulta
            Case LORSANIX.NoAccesoTipoEquipo_Class.OpcionConsulta.SeleccionaPorCoordenadas
                Return _CreaCadenaSeleccionaPorCoordenadas()
        End Select

    End Function
    ''' <summary>
    ''' The public overload passes an OpcionConsulta, which converts to this Integer parameter; the
    ''' SQL comes entirely from _CreaCondicion.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        'cargando la cadena Outer, para agilizar ciclos, esta funcion debe ser cargada desde lo mas externo, en el caso de consultas de listados
        CadenaOuter()

        Dim strSQL As String

        strSQL = _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            _Selecciona = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            _Selecciona = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Function
    ''' <summary>
    ''' Same joined select as _Selecciona, narrowed by all eleven key columns and without ordering;
    ''' _SeleccionaProceso relies on it to read back one stored row with its names.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT NTE.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, NTE.IDBodega, B.Nombre AS NombreBodega, NTE.IDNave, N.Nombre AS NombreNave, NTE.IDArea, "
        strSQL &= " A.Nombre AS NombreArea, NTE.IDSector, S.Nombre AS NombreSector, NTE.IDPasillo, P.Nombre AS NombrePasillo, NTE.IDLado, NTE.PosXI, NTE.PosXF, NTE.PosYI, "
        strSQL &= " NTE.PosYF"
        strSQL &= " FROM NoAccesoTipoEquipo AS NTE INNER JOIN"
        strSQL &= " TipoEquipo AS TE ON NTE.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSQL &= " Bodega AS B ON NTE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Nave AS N ON NTE.IDBodega = N.IDBodega AND NTE.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON NTE.IDBodega = A.IDBodega AND NTE.IDNave = A.IDNave AND NTE.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON NTE.IDBodega = S.IDBodega AND NTE.IDNave = S.IDNave AND NTE.IDArea = S.IDArea AND NTE.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON NTE.IDBodega = P.IDBodega AND NTE.IDNave = P.IDNave AND NTE.IDArea = P.IDArea AND NTE.IDSector = P.IDSector AND "
        strSQL &= " NTE.IDPasillo = P.IDPasillo"
        strSQL &= " WHERE NTE.IDTipoEquipo = " & IDTipoEquipo.ToString
        strSQL &= " AND NTE.IDBodega = " & IDBodega.ToString
        strSQL &= " AND NTE.IDNave = " & IDNave.ToString
        strSQL &= " AND NTE.IDArea = " & IDArea.ToString
        strSQL &= " AND NTE.IDSector = " & IDSector.ToString
        strSQL &= " AND NTE.IDPasillo = '" & Replace(IDPasillo, "'", "''") & "'"
        strSQL &= " AND NTE.IDLado = " & IDLado.ToString
        strSQL &= " AND NTE.PosXI = " & PosXI.ToString
        strSQL &= " AND NTE.PosXF = " & PosXF.ToString
        strSQL &= " AND NTE.PosYI = " & PosYI.ToString
        strSQL &= " AND NTE.PosYF = " & PosYF.ToString
        If _EsTransaccion Then
            _SeleccionaLlave = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            _SeleccionaLlave = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Function
    ''' <summary>
    ''' The member order matches the 0 to 3 indexes that _ComboSeleccion turns into the CampoBusca
    ''' strings.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoEquipo
        TipoEquipo
        IDBodega
        Bodega
    End Enum

    ''' <summary>
    ''' Filters the joined listing by CampoBusca and ValorBusca, then applies the mandatory ordering
    ''' from _CadenaOrden.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT NTE.IDTipoEquipo, TE.Nombre AS NombreTipoEquipo, NTE.IDBodega, B.Nombre AS NombreBodega, NTE.IDNave, N.Nombre AS NombreNave, NTE.IDArea, "
        strSQL &= " A.Nombre AS NombreArea, NTE.IDSector, S.Nombre AS NombreSector, NTE.IDPasillo, P.Nombre AS NombrePasillo, NTE.IDLado, NTE.PosXI, NTE.PosXF, NTE.PosYI, "
        strSQL &= " NTE.PosYF"
        strSQL &= " FROM NoAccesoTipoEquipo AS NTE INNER JOIN"
        strSQL &= " TipoEquipo AS TE ON NTE.IDTipoEquipo = TE.IDTipoEquipo INNER JOIN"
        strSQL &= " Bodega AS B ON NTE.IDBodega = B.IDBodega INNER JOIN"
        strSQL &= " Nave AS N ON NTE.IDBodega = N.IDBodega AND NTE.IDNave = N.IDNave INNER JOIN"
        strSQL &= " Area AS A ON NTE.IDBodega = A.IDBodega AND NTE.IDNave = A.IDNave AND NTE.IDArea = A.IDArea INNER JOIN"
        strSQL &= " Sector AS S ON NTE.IDBodega = S.IDBodega AND NTE.IDNave = S.IDNave AND NTE.IDArea = S.IDArea AND NTE.IDSector = S.IDSector INNER JOIN"
        strSQL &= " Pasillo AS P ON NTE.IDBodega = P.IDBodega AND NTE.IDNave = P.IDNave AND NTE.IDArea = P.IDArea AND NTE.IDSector = P.IDSector AND "
        strSQL &= " NTE.IDPasillo = P.IDPasillo"
        ' The always-true condition lets each optional filter below begin with AND; an
        ' unrecognised CampoBusca adds nothing and the query returns all joined rows.
        strSQL &= " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDTipoEquipo"
                ' Val reads the leading number and ignores the rest, so "12abc" filters on 12 and
                ' "abc" on 0; formatting with the invariant culture keeps a decimal point, so
                ' "3.5" stays 3.5 in the SQL.
                strSQL &= " AND NTE.IDTipoEquipo = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "TipoEquipo"
                ' A prefix match: a ValorBusca of Cen matches any TipoEquipo name starting with
                ' Cen.
                strSQL &= " AND TE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDBodega"
                strSQL &= " AND NTE.IDBodega = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Bodega"
                strSQL &= " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        Dim strOrden As String = _CadenaOrden()
        If strOrden Is Nothing Then
            Return Nothing
        End If
        strSQL &= strOrden

        If _EsTransaccion Then
            _SeleccionaBusca = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            _SeleccionaBusca = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Function
    ''' <summary>
    ''' Loads the row matching all eleven keys into this object, filling the read-only Nombre
    ''' fields; if the query fails, the properties are left as they were and the database error
    ''' stays in _Err.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable

        dtsDatos = _SeleccionaLlave()

        If Not _Err Then

            dtbDatos = dtsDatos.Tables(0)
            ' Only the first row is read; an empty result is reported as an error whose text lists
            ' every key value that was searched.
            If dtbDatos.Rows.Count > 0 Then
                IDTipoEquipo = dtbDatos.Rows(0).Item("IDTipoEquipo")
                _NombreTipoEquipo = dtbDatos.Rows(0).Item("NombreTipoEquipo")
                IDBodega = dtbDatos.Rows(0).Item("IDBodega")
                _NombreBodega = dtbDatos.Rows(0).Item("NombreBodega")
                IDNave = dtbDatos.Rows(0).Item("IDNave")
                _NombreNave = dtbDatos.Rows(0).Item("NombreNave")
                IDArea = dtbDatos.Rows(0).Item("IDArea")
                _NombreArea = dtbDatos.Rows(0).Item("NombreArea")
                IDSector = dtbDatos.Rows(0).Item("IDSector")
                _NombreSector = dtbDatos.Rows(0).Item("NombreSector")
                IDPasillo = dtbDatos.Rows(0).Item("IDPasillo")
                _NombrePasillo = dtbDatos.Rows(0).Item("NombrePasillo")
                IDLado = dtbDatos.Rows(0).Item("IDLado")
                PosXI = dtbDatos.Rows(0).Item("PosXI")
                PosXF = dtbDatos.Rows(0).Item("PosXF")
                PosYI = dtbDatos.Rows(0).Item("PosYI")
                PosYF = dtbDatos.Rows(0).Item("PosYF")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad NoAccesoTipoEquipo para el IDTipoEquipo " & IDTipoEquipo.ToString & " IDBodega " & IDBodega.ToString & " IDNave " & IDNave.ToString & " IDArea " & IDArea.ToString & " IDSector " & IDSector.ToString & " IDPasillo " & IDPasillo & " IDLado " & IDLado.ToString & " PosXI " & PosXI.ToString & " PosXF " & PosXF.ToString & " PosYI " & PosYI.ToString & " PosYF " & PosYF.ToString
            End If

        End If

        ' Values have already been copied into the properties, so the DataSet and table are
        ' released before returning.
        If (Not dtsDatos Is Nothing) Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        If (Not dtbDatos Is Nothing) Then
            dtbDatos.Dispose()
            dtbDatos = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Lists bare table rows, treating a zero IDBodega or IDTipoEquipo as no filter: IDBodega 3
    ''' with IDTipoEquipo 0 returns every row of that IDBodega.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim bd As Object
        bd = TipoDB("strConnSQL")

        Dim strSQL As String

        strSQL = "SELECT IDTipoEquipo, IDBodega, IDEstadoCalidad,"
        strSQL &= " IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF"
        strSQL &= " FROM NoAccesoTipoEquipo"
        strSQL &= " WHERE 1 = 1"

        If IDBodega <> 0 Then
            strSQL &= " AND IDBodega = " & IDBodega.ToString
        End If
        If IDTipoEquipo <> 0 Then
            strSQL &= " AND IDTipoEquipo = " & IDTipoEquipo.ToString
        End If

        ' If either CampoOrdena or TipoOrdena is unset, the fixed full-key order is used and any
        ' CampoOrdena given is ignored; only with both set does _CadenaOrden validate them.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDTipoEquipo, IDBodega, IDNave, IDArea, IDSector, IDPasillo, IDLado, PosXI, PosXF, PosYI, PosYF"
        Else
            Dim strOrden As String = _CadenaOrden()
            If strOrden Is Nothing Then
                Return Nothing
            End If
            strSQL &= strOrden
        End If

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            _SeleccionaBuscaGeneral = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr

    End Function
    ''' <summary>
    ''' Turns a dropdown index into the CampoBusca name _SeleccionaBusca recognises, in the same
    ''' order as the list passed by ComboBusqueda; an index outside 0 to 3 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case 0
                Return "IDTipoEquipo"
            Case 1
                Return "TipoEquipo"
            Case 2
                Return "IDBodega"
            Case 3
                Return "Bodega"
        End Select

    End Function
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta, ByVal cadOuter As String) As String

        Dim strSQL As String = Nothing

        Select Case OpcionCuenta


        End Select

        Return strSQL

    End Function
    ''' <summary>
    ''' Runs the count SQL and reads nRegistros from the first row; an empty result or a null
    ''' nRegistros leaves 0, and the Integer count is returned widened to Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double

        Dim nReg As Integer = 0
        Dim bd As Object = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()

        Dim strSQL As String = _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        Dim dtsDatos As DataSet
        Dim dtbDatos As DataTable

        If _EsTransaccion Then
            dtsDatos = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo", Comando)
        Else
            dtsDatos = bd.SeleccionaDB(strSQL, "NoAccesoTipoEquipo")
        End If

        _Err = bd.Err
        _ErrorStr = bd.ErrorStr
        ' The DataSet is only opened when the query reported no error, so a failed query returns 0
        ' with the error left in _Err and _ErrorStr.
        If Not bd.err Then
            dtbDatos = dtsDatos.Tables(0)
            If dtbDatos.Rows.Count > 0 Then
                nReg = IIf(dtbDatos.Rows(0).IsNull("nRegistros"), Nothing, dtbDatos.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = bd.Err
            _ErrorStr = bd.ErrorStr
        End If

        If (Not dtsDatos Is Nothing) Then
            dtsDatos.Dispose()
            dtsDatos = Nothing
        End If
        If (Not dtbDatos Is Nothing) Then
            dtbDatos.Dispose()
            dtbDatos = Nothing
        End If

        Return nReg

    End Function


    ''' <summary>
    ''' Selects which SQL builder _CreaCondicion uses for the Selecciona overload that takes an
    ''' option.
    ''' </summary>
    Public Enum OpcionConsulta
        SeleccionaPorCoordenadas
    End Enum
    Public Enum OpcionCuenta
        X
    End Enum
    ''' <summary>
    ''' The public methods only forward to the private implementations above; set the key
    ''' properties, and Comando for shared work, before calling, then check _Err.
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
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function
    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function
    ''' <summary>
    ''' Results land in the properties rather than a return value, so _Err must be checked before
    ''' reading them.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    ''' <summary>
    ''' The names are listed in the same order as _ComboSeleccion's indexes, so a selected position
    ''' maps back to the right CampoBusca value.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDTipoEquipo, TipoEquipo, IDBodega, Bodega", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
