' Maps one row of the TipoEquipo table onto properties and builds, as plain strings from the
' current property values, the SQL that inserts, updates, deletes and reads it. Each data method
' gets a connection from TipoDB, runs its statement, and copies the connection's Err and ErrorStr
' into the inherited _Err and _ErrorStr, which callers must check after every call. All of them
' except Maximo run on the object in Comando once one has been assigned. Reads join
' TipoCapacidadEquipo to return its name, and SeleccionaProceso loads the row for IDTipoEquipo
' back into the properties. Sorting uses the inherited CampoOrdena and TipoOrdena, search uses
' CampoBusca and ValorBusca, and the public methods only forward to their private counterparts.
Option Strict Off
Option Explicit On

Public Class TipoEquipo_Class
	Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Kept as Object and handed unchanged to EjecutaDB or SeleccionaDB as their extra last
    ''' argument, so its type is whatever those late-bound calls accept.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Stays False until Comando is assigned, which selects the single-argument EjecutaDB and
    ''' SeleccionaDB calls.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
	'Propiedades
	Public Property Comando() As Object
		Get
			Comando = _Comando
		End Get
		Set(ByVal Value As Object)
			_Comando = Value
			' Assigning any value, even Nothing, routes every later statement except Maximo
			' through Comando; no member of the class sets the flag back to False.
			_EsTransaccion = True
		End Set
    End Property

    Private _IDTipoEquipo As Integer
    Public Property IDTipoEquipo() As Integer
        Get
            IDTipoEquipo = _IDTipoEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDTipoEquipo = Value
        End Set
    End Property

    Private _IDTipoCapacidadEquipo As Integer
    Public Property IDTipoCapacidadEquipo() As Integer
        Get
            IDTipoCapacidadEquipo = _IDTipoCapacidadEquipo
        End Get
        Set(ByVal Value As Integer)
            _IDTipoCapacidadEquipo = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Private _MaximoTarimas As Integer
    Public Property MaximoTarimas() As Integer
        Get
            MaximoTarimas = _MaximoTarimas
        End Get
        Set(ByVal Value As Integer)
            _MaximoTarimas = Value
        End Set
    End Property

    Private _MaximoPeso As Double
    Public Property MaximoPeso() As Double
        Get
            ' The value is rounded to nDECIMALES places both when stored and when read, so the
            ' insert and update write the rounded figure; for instance, with nDECIMALES equal to
            ' 2, 1.2345 is kept as 1.23.
            MaximoPeso = Math.Round(_MaximoPeso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _MaximoPeso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Private _MaximoVolumen As Double
    Public Property MaximoVolumen() As Double
        Get
            MaximoVolumen = Math.Round(_MaximoVolumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _MaximoVolumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Private _SurtePaquetes As String
    Public Property SurtePaquetes() As String
        Get
            SurtePaquetes = _SurtePaquetes
        End Get
        Set(ByVal Value As String)
            _SurtePaquetes = Value
        End Set
    End Property

    Private _PaquetesPorViaje As Integer
    Public Property PaquetesPorViaje() As Integer
        Get
            PaquetesPorViaje = _PaquetesPorViaje
        End Get
        Set(ByVal Value As Integer)
            _PaquetesPorViaje = Value
        End Set
    End Property

    Private _NombreTipoCapacidadEquipo As String
    ''' <summary>
    ''' Has no setter; only SeleccionaProceso fills it, from the name column of the joined
    ''' TipoCapacidadEquipo row.
    ''' </summary>
    Public ReadOnly Property NombreTipoCapacidadEquipo() As String
        Get
            NombreTipoCapacidadEquipo = _NombreTipoCapacidadEquipo
        End Get
    End Property

    ''' <summary>
    ''' Member order matches the indexes 0 to 8 that _ComboSeleccion maps to field names.
    ''' </summary>
    Private Enum TipoBusqueda

        IDTipoEquipo
        IDTipoCapacidadEquipo
        TipoCapacidadEquipo
        Nombre
        MaximoTarimas
        MaximoPeso
        MaximoVolumen
        SurtePaquetes
        PaquetesPorViaje
    End Enum

    'Metodos
    Private Sub _Agrega()

        '******************************************************************************
        'Descripción: Agrega un nuevo registro a la entidad TipoEquipo
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        ' No key is generated here, so IDTipoEquipo must already hold the new value; the two ID
        ' columns are always written as numbers, while every other column may become NULL.
        strSQL = "INSERT INTO TipoEquipo (IDTipoEquipo,IDTipoCapacidadEquipo,"
        strSQL = strSQL & " Nombre,MaximoTarimas,MaximoPeso,MaximoVolumen,SurtePaquetes,PaquetesPorViaje)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & IDTipoEquipo.ToString & ","
        strSQL = strSQL & IDTipoCapacidadEquipo.ToString & ","
        ' In VB an empty string equals Nothing, so both give NULL; embedded quotes are doubled, so
        ' a'b is written as 'a''b'.
        strSQL = strSQL & IIf(Nombre = Nothing, "NULL", "'" & Replace(Nombre, "'", "''") & "'") & ","
        ' An Integer equal to Nothing is 0, so a zero count is stored as NULL rather than 0.
        strSQL = strSQL & IIf(MaximoTarimas = Nothing, "NULL", MaximoTarimas.ToString) & ","
        ' InvariantCulture keeps a period as the decimal separator, so 12.5 is written as 12.5 and
        ' not as 12,5, which would split it into two values in the list.
        strSQL = strSQL & IIf(MaximoPeso = Nothing, "NULL", MaximoPeso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL = strSQL & IIf(MaximoVolumen = Nothing, "NULL", MaximoVolumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL = strSQL & IIf(SurtePaquetes = Nothing, "NULL", "'" & Replace(SurtePaquetes, "'", "''") & "'") & ","
        strSQL = strSQL & IIf(PaquetesPorViaje = Nothing, "NULL", PaquetesPorViaje.ToString) & ")"

        ' The same statement runs either alone or with Comando, depending on whether Comando was
        ' ever assigned.
        If _EsTransaccion = True Then
            Conn.EjecutaDB(strSQL, Comando)
        Else
            Conn.EjecutaDB(strSQL)
        End If
        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        ' Both values are overwritten on every call, so they describe only the most recent
        ' statement.
        _ErrorStr = Conn.ErrorStr
    End Sub

    Private Sub _Elimina()

        '******************************************************************************
        'Descripción: Elimina Registros en la entidad TipoEquipo
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        strSQL = "DELETE FROM TipoEquipo"
        ' Only the key is used; the other properties have no effect on which row is removed.
        strSQL = strSQL & " WHERE IDTipoEquipo = " & IDTipoEquipo.ToString

        If _EsTransaccion = True Then
            Conn.EjecutaDB(strSQL, Comando)
        Else
            Conn.EjecutaDB(strSQL)
        End If
        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Sub

    Private Sub _Modifica()

        '******************************************************************************
        'Descripción: Modifica los datos de un registro en la entidad TipoEquipo
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        ' Every non-key column is rewritten from the current properties, so a caller changing one
        ' field should load the row first with SeleccionaProceso; otherwise unset numbers and
        ' empty strings overwrite the stored values with NULL.
        strSQL = "UPDATE TipoEquipo SET "
        strSQL = strSQL & " IDTipoCapacidadEquipo = " & IDTipoCapacidadEquipo.ToString & ","
        strSQL = strSQL & " Nombre = " & IIf(Nombre = Nothing, "NULL", "'" & Replace(Nombre, "'", "''") & "'") & ","
        strSQL = strSQL & " MaximoTarimas = " & IIf(MaximoTarimas = Nothing, "NULL", MaximoTarimas.ToString) & ","
        strSQL = strSQL & " MaximoPeso = " & IIf(MaximoPeso = Nothing, "NULL", MaximoPeso.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL = strSQL & " MaximoVolumen = " & IIf(MaximoVolumen = Nothing, "NULL", MaximoVolumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) & ","
        strSQL = strSQL & " SurtePaquetes = " & IIf(SurtePaquetes = Nothing, "NULL", "'" & Replace(SurtePaquetes, "'", "''") & "'") & ","
        strSQL = strSQL & " PaquetesPorViaje = " & IIf(PaquetesPorViaje = Nothing, "NULL", PaquetesPorViaje.ToString)
        ' A key that matches no row leaves the table unchanged.
        strSQL = strSQL & " WHERE IDTipoEquipo = " & IDTipoEquipo.ToString

        If _EsTransaccion = True Then
            Conn.EjecutaDB(strSQL, Comando)
        Else
            Conn.EjecutaDB(strSQL)
        End If
        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Sub

    Private Function _Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet

        '******************************************************************************
        'Descripción: Consulta un grupo de registros de la entidad TipoEquipo
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoEquipo"

        '--- Si se usa alias
        If bAlias = True Then
            ' With the alias, the key column comes back named Identificador instead of
            ' IDTipoEquipo.
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " , TE.Nombre, TE.IDTipoCapacidadEquipo, TCE.Nombre AS NombreTipoCapacidadEquipo, TE.MaximoTarimas, TE.MaximoPeso, TE.MaximoVolumen, "
        strSQL = strSQL & " TE.SurtePaquetes, TE.PaquetesPorViaje"
        ' The inner join leaves out any equipment type whose IDTipoCapacidadEquipo has no matching
        ' TipoCapacidadEquipo row.
        strSQL = strSQL & " FROM TipoEquipo AS TE INNER JOIN TipoCapacidadEquipo AS TCE ON TE.IDTipoCapacidadEquipo = TCE.IDTipoCapacidadEquipo"

        ' The custom order applies only when both the field and the direction are set; if either
        ' is missing, the rows are sorted by key.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDTipoEquipo"
        Else
            strSQL = strSQL & " ORDER BY " & _OrdenSQL()
        End If

        If _EsTransaccion = True Then
            _Selecciona = Conn.SeleccionaDB(strSQL, "TipoEquipo", Comando)
        Else
            _Selecciona = Conn.SeleccionaDB(strSQL, "TipoEquipo")
        End If

        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet

        '******************************************************************************
        'Descripción: : Consulta un registro de la entidad TipoEquipo por llave primaria
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        ' Same join as Selecciona written in WHERE form, narrowed to the single row with the
        ' current IDTipoEquipo.
        strSQL = "SELECT IDTipoEquipo,TE.Nombre,TE.IDTipoCapacidadEquipo,TCE.Nombre NombreTipoCapacidadEquipo," & _
        " MaximoTarimas,MaximoPeso,MaximoVolumen,SurtePaquetes,PaquetesPorViaje" & _
        " FROM TipoEquipo TE, TipoCapacidadEquipo TCE" & _
        " WHERE TE.IDTipoCapacidadEquipo = TCE.IDTipoCapacidadEquipo" & _
        " AND IDTipoEquipo = " & IDTipoEquipo.ToString

        If _EsTransaccion = True Then
            _SeleccionaLlave = Conn.SeleccionaDB(strSQL, "TipoEquipo", Comando)
        Else
            _SeleccionaLlave = Conn.SeleccionaDB(strSQL, "TipoEquipo")
        End If
        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet

        '******************************************************************************
        'Descripción: Consulta un registro(s) de la entidad TipoEquipo añadiendo criterios de búsqueda
        '******************************************************************************

        CadenaOuter()

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoEquipo,TE.Nombre,TE.IDTipoCapacidadEquipo,TCE.Nombre NombreTipoCapacidadEquipo," & _
        " MaximoTarimas,MaximoPeso,MaximoVolumen,SurtePaquetes,PaquetesPorViaje" & _
        " FROM TipoEquipo TE, TipoCapacidadEquipo TCE" & _
        " WHERE TE.IDTipoCapacidadEquipo = TCE.IDTipoCapacidadEquipo"
        ' A CampoBusca that matches none of these names adds no filter, so every joined row is
        ' returned.
        Select Case CampoBusca
            Case "IDTipoEquipo"
                ' Val reads the leading number of the text and Str turns it back into text with a
                ' leading space for non-negative values, so 12abc becomes 12 and plain text
                ' becomes 0, which only a key of 0 would match.
                strSQL = strSQL & " AND IDTipoEquipo= " & Str(Val(ValorBusca))
            Case "Nombre"
                ' The value is a prefix match with quotes doubled, so a'b searches for names
                ' starting with a'b.
                strSQL = strSQL & " AND TE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoCapacidadEquipo"
                strSQL = strSQL & " AND TE.IDTipoCapacidadEquipo= " & Str(Val(ValorBusca))
            ' Both names filter on the joined capacity name; TipoCapacidadEquipo is the one
            ' ComboBusqueda and _ComboSeleccion supply.
            Case "NombreTipoCapacidadEquipo", "TipoCapacidadEquipo"
                strSQL = strSQL & " AND TCE.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "MaximoTarimas"
                strSQL = strSQL & " AND MaximoTarimas= " & Str(Val(ValorBusca))
            Case "MaximoPeso"
                strSQL = strSQL & " AND MaximoPeso= " & Str(Val(ValorBusca))
            Case "MaximoVolumen"
                strSQL = strSQL & " AND MaximoVolumen= " & Str(Val(ValorBusca))
            Case "SurtePaquetes"
                strSQL = strSQL & " AND SurtePaquetes LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "PaquetesPorViaje"
                strSQL = strSQL & " AND PaquetesPorViaje= " & Str(Val(ValorBusca))
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDTipoEquipo"
        Else
            strSQL = strSQL & " ORDER BY " & _OrdenSQL()
        End If

        If _EsTransaccion = True Then
            _SeleccionaBusca = Conn.SeleccionaDB(strSQL, "TipoEquipo", Comando)
        Else
            _SeleccionaBusca = Conn.SeleccionaDB(strSQL, "TipoEquipo")
        End If

        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Function

    Private Function _SeleccionaBuscaGeneral() As DataSet

        '******************************************************************************
        'Descripción: Consulta un registro(s) de la entidad TipoEquipo añadiendo criterios de búsqueda
        '******************************************************************************

        CadenaOuter()

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoEquipo,TE.Nombre,TE.IDTipoCapacidadEquipo,TCE.Nombre NombreTipoCapacidadEquipo," & _
        " MaximoTarimas,MaximoPeso,MaximoVolumen,SurtePaquetes,PaquetesPorViaje" & _
        " FROM TipoEquipo TE, TipoCapacidadEquipo TCE" & _
        " WHERE TE.IDTipoCapacidadEquipo = TCE.IDTipoCapacidadEquipo"


        ' A zero ID means no filter on that column, so with both IDs at zero every joined row is
        ' returned; CampoBusca and ValorBusca are not consulted here.
        If IDTipoEquipo <> 0 Then
            strSQL = strSQL & " AND IDTipoEquipo = " & IDTipoEquipo.ToString
        End If
        If IDTipoCapacidadEquipo <> 0 Then
            strSQL = strSQL & " AND TE.IDTipoCapacidadEquipo = " & IDTipoCapacidadEquipo.ToString
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDTipoEquipo"
        Else
            strSQL = strSQL & " ORDER BY " & _OrdenSQL()
        End If

        If _EsTransaccion = True Then
            _SeleccionaBuscaGeneral = Conn.SeleccionaDB(strSQL, "TipoEquipo", Comando)
        Else
            _SeleccionaBuscaGeneral = Conn.SeleccionaDB(strSQL, "TipoEquipo")
        End If

        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()

        '******************************************************************************
        'Descripción: Consulta un registro de la entidad TipoEquipo por Identificadores
        '******************************************************************************

        Dim Rst As DataSet = _SeleccionaLlave()
        Dim Tbl As DataTable

        ' Properties are filled only when the key query succeeded; on failure _Err and _ErrorStr
        ' keep the connection's error.
        If _Err = False Then
            Tbl = Rst.Tables(0)
            ' An empty result is turned into an error with a message naming the requested
            ' IDTipoEquipo, and the properties are left as they were.
            If Tbl.Rows.Count > 0 Then
                IDTipoEquipo = Tbl.Rows(0)("IDTipoEquipo")
                IDTipoCapacidadEquipo = Tbl.Rows(0)("IDTipoCapacidadEquipo")
                ' A NULL column becomes Nothing, which leaves a string as Nothing and a number as
                ' 0; Agrega and Modifica write those back as NULL, so a load followed by a save
                ' keeps NULLs intact.
                Nombre = IIf(Tbl.Rows(0).IsNull("Nombre"), Nothing, Tbl.Rows(0)("Nombre"))
                MaximoTarimas = IIf(Tbl.Rows(0).IsNull("MaximoTarimas"), Nothing, Tbl.Rows(0)("MaximoTarimas"))
                ' Assigning through the property applies the nDECIMALES rounding to the loaded
                ' value.
                MaximoPeso = IIf(Tbl.Rows(0).IsNull("MaximoPeso"), Nothing, Tbl.Rows(0)("MaximoPeso"))
                MaximoVolumen = IIf(Tbl.Rows(0).IsNull("MaximoVolumen"), Nothing, Tbl.Rows(0)("MaximoVolumen"))
                SurtePaquetes = IIf(Tbl.Rows(0).IsNull("SurtePaquetes"), Nothing, Tbl.Rows(0)("SurtePaquetes"))
                PaquetesPorViaje = IIf(Tbl.Rows(0).IsNull("PaquetesPorViaje"), Nothing, Tbl.Rows(0)("PaquetesPorViaje"))
                ' The backing field is set directly because the property has no setter.
                _NombreTipoCapacidadEquipo = IIf(Tbl.Rows(0).IsNull("NombreTipoCapacidadEquipo"), Nothing, Tbl.Rows(0)("NombreTipoCapacidadEquipo"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoEquipo para el IDTipoEquipo " & IDTipoEquipo.ToString
            End If
        End If
        ' Tbl is still Nothing when the query failed, hence the separate check before each
        ' disposal.
        If Not Rst Is Nothing Then
            Rst.Dispose()
            Rst = Nothing
        End If
        If Not Tbl Is Nothing Then
            Tbl.Dispose()
            Tbl = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds the ORDER BY text from CampoOrdena and TipoOrdena; for instance, " TE.Nombre " with
    ''' desc gives [TE].[Nombre] DESC.
    ''' </summary>
    Private Function _OrdenSQL() As String

        '--- Arma la cláusula de ordenamiento con el campo como identificador delimitado
        Dim Partes() As String = Trim(CStr(CampoOrdena)).Split("."c)
        For i As Integer = 0 To Partes.Length - 1
            ' Each dot-separated part is trimmed, stripped of its outer brackets, and any
            ' remaining ] is doubled before it is bracketed again, so [Nombre] stays [Nombre] and
            ' a]b becomes [a]]b].
            Partes(i) = "[" & Replace(Trim(Partes(i)).TrimStart("["c).TrimEnd("]"c), "]", "]]") & "]"
        Next
        Dim Direccion As String = "ASC"
        ' Only DESC, in any letter case, reverses the order; any other text, such as abc, gives
        ' ASC.
        If UCase(Trim(CStr(TipoOrdena))) = "DESC" Then
            Direccion = "DESC"
        End If
        Return String.Join(".", Partes) & " " & Direccion

    End Function

    Private Function _Maximo() As Long

        '******************************************************************************
        'Descripción: Obtiene el máximo valor de la llave primaria
        '******************************************************************************

        '--- Abre objeto de conexión
        Dim Conn As Object = TipoDB("strConnSQL")
        '--- Crea sentencia SQL
        Dim strSQL As String
        strSQL = "SELECT Max(IDTipoEquipo)" & " FROM TipoEquipo"
        ' Val turns the returned value into a number, which is then narrowed to Long; this query
        ' never uses Comando, even after one has been assigned.
        _Maximo = Val(Conn.CampoDB(strSQL))
        '--- Verifica error en la ejecución del query
        _Err = Conn.Err
        _ErrorStr = Conn.ErrorStr

    End Function

    ''' <summary>
    ''' Maps a combo index to the field name that SeleccionaBusca accepts in CampoBusca; an index
    ''' outside 0 to 8 returns Nothing, which SeleccionaBusca treats as no filter.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        '******************************************************************************
        'Descripción: Genera el Select del Combo de Selección
        '******************************************************************************'

        Select Case Seleccion
            Case 0
                _ComboSeleccion = "IDTipoEquipo"
            Case 1
                _ComboSeleccion = "Nombre"
            Case 2
                _ComboSeleccion = "IDTipoCapacidadEquipo"
            Case 3
                ' Index 3 yields TipoCapacidadEquipo, which SeleccionaBusca turns into a prefix
                ' search on the joined capacity name.
                _ComboSeleccion = "TipoCapacidadEquipo"
            Case 4
                _ComboSeleccion = "MaximoTarimas"
            Case 5
                _ComboSeleccion = "MaximoPeso"
            Case 6
                _ComboSeleccion = "MaximoVolumen"
            Case 7
                _ComboSeleccion = "SurtePaquetes"
            Case 8
                _ComboSeleccion = "PaquetesPorViaje"
        End Select

    End Function

    '=========== Metodos Publicos

    Public Sub Agrega()

        ' This and the following public members only forward to the private method with the same
        ' name, so any behaviour change belongs in the private version.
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

    Public Function SeleccionaBusca() As DataSet

        SeleccionaBusca = _SeleccionaBusca()

    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet

        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()

    End Function

    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Function Maximo() As Long

        Maximo = _Maximo()

    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        ' The full list offers all nine searchable fields in the same order as _ComboSeleccion's
        ' indexes; with bAlias only IDTipoEquipo and Nombre are offered.
        If bAlias = False Then
            _ComboBusqueda("IDTipoEquipo,Nombre,IDTipoCapacidadEquipo,TipoCapacidadEquipo,MaximoTarimas,MaximoPeso,MaximoVolumen,SurtePaquetes,PaquetesPorViaje", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoEquipo,Nombre", ddlBusqueda)
        End If

    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        ' The returned name is meant to be placed in CampoBusca before calling SeleccionaBusca.
        ComboSeleccion = _ComboSeleccion(Seleccion)

    End Function

End Class
