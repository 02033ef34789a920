''' <summary>
''' Maps one row of the SubModulo table, keyed by IDSistema, IDModulo and IDSubModulo, to
''' properties, and builds the SQL that inserts, updates, deletes, lists and searches those rows.
''' Each data method gets a late-bound database object from TipoDB("strConnSQL"), builds its SQL
''' from the current property values, runs it, and copies that object's Err and ErrorStr into the
''' inherited _Err and _ErrorStr, so callers set the properties first and then check Err after the
''' call. SeleccionaProceso loads a single row by key back into the properties, and the read-only
''' name properties are filled only by that load. A row can point at a parent SubModulo through
''' three parent key fields, and the list queries can filter on top-level rows or on the children of
''' a given parent.
''' </summary>
Public Class SubModulo_Class
    Inherits LORSANIX.EntidadGenerica_Class

#Region "Atributos"
    ''' <summary>
    ''' With _IDModulo and _IDSubModulo this forms the key that every UPDATE, DELETE and key lookup
    ''' filters on; in the list queries a value of 0 in any of them means that column is not
    ''' filtered.
    ''' </summary>
    Private _IDSistema As Integer
    Private _IDModulo As Integer
    Private _IDSubModulo As Integer
    Private _Nombre As String
    ''' <summary>
    ''' The three parent fields hold another SubModulo row's full key; 0 is written to the database
    ''' as NULL, meaning the row has no parent, and a NULL read back becomes 0 again.
    ''' </summary>
    Private _IDSistemaPadre As Integer
    Private _IDModuloPadre As Integer
    Private _IDSubModuloPadre As Integer
    Private _IDEstadoSeguridad As Integer
    Private _Descripcion As String
    ''' <summary>
    ''' These four name fields have no setters and are filled only by _SeleccionaProceso from the
    ''' joined tables, so they stay Nothing until a key lookup succeeds.
    ''' </summary>
    Private _NombreSistema As String
    Private _NombreModulo As String
    Private _NombreEstadoSeguridad As String
    Private _NombreSubModuloPadre As String
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Search options for ComboSeleccion. Each value is the member's position, so IDEstadoSeguridad
    ''' is 6.
    ''' </summary>
    Private Enum TipoBusqueda
        IDSistema
        Sistema
        IDModulo
        Modulo
        IDSubModulo
        Nombre
        IDEstadoSeguridad
        EstadoSeguridad
        ''' <summary>
        ''' The four parent members (8 to 11) have no case in _ComboSeleccion, so ComboSeleccion
        ''' returns Nothing for them.
        ''' </summary>
        IDSistemaPadre
        IDModuloPadre
        IDSubModuloPadre
        SubModuloPadre
    End Enum

    Property IDSistema() As Integer
        Get
            Return _IDSistema
        End Get
        Set(ByVal Value As Integer)
            _IDSistema = Value
        End Set
    End Property

    Property IDModulo() As Integer
        Get
            Return _IDModulo
        End Get
        Set(ByVal Value As Integer)
            _IDModulo = Value
        End Set
    End Property

    Property IDSubModulo() As Integer
        Get
            Return _IDSubModulo
        End Get
        Set(ByVal Value As Integer)
            _IDSubModulo = Value
        End Set
    End Property

    Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    Property IDSistemaPadre() As Integer
        Get
            Return _IDSistemaPadre
        End Get
        Set(ByVal Value As Integer)
            _IDSistemaPadre = Value
        End Set
    End Property

    Property IDModuloPadre() As Integer
        Get
            Return _IDModuloPadre
        End Get
        Set(ByVal Value As Integer)
            _IDModuloPadre = Value
        End Set
    End Property

    Property IDSubModuloPadre() As Integer
        Get
            Return _IDSubModuloPadre
        End Get
        Set(ByVal Value As Integer)
            _IDSubModuloPadre = Value
        End Set
    End Property

    Property IDEstadoSeguridad() As Integer
        Get
            Return _IDEstadoSeguridad
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoSeguridad = Value
        End Set
    End Property

    Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal Value As String)
            _Descripcion = Value
        End Set
    End Property

    ReadOnly Property NombreSistema() As String
        Get
            Return _NombreSistema
        End Get
    End Property

    ReadOnly Property NombreModulo() As String
        Get
            Return _NombreModulo
        End Get
    End Property

    ReadOnly Property NombreEstadoSeguridad() As String
        Get
            Return _NombreEstadoSeguridad
        End Get
    End Property

    ReadOnly Property NombreSubModuloPadre() As String
        Get
            Return _NombreSubModuloPadre
        End Get
    End Property
#End Region

#Region "Metodos Privados"
    ''' <summary>
    ''' Inserts the current properties as a new row; the caller must supply IDSubModulo, for example
    ''' from Maximo, because it is part of the inserted key. The outcome is reported through Err and
    ''' ErrorStr.
    ''' </summary>
    Private Function _Agrega() As Boolean
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        strSQL = "INSERT INTO SubModulo(IDSistema, IDModulo, IDSubModulo, IDSistemaPadre,"
        strSQL &= " IDModuloPadre, IDSubModuloPadre,IDEstadoSeguridad, Nombre, Descripcion)"
        strSQL &= " VALUES (" & IDSistema.ToString() & ","
        strSQL &= IDModulo.ToString() & ","
        strSQL &= IDSubModulo.ToString() & ","
        ' Integer properties cannot be null, so comparing with Nothing is comparing with 0; a
        ' parent part of 0 is written as NULL, any other value as its number.
        strSQL &= IIf(IDSistemaPadre = Nothing, "NULL", IDSistemaPadre.ToString()) & ","
        strSQL &= IIf(IDModuloPadre = Nothing, "NULL", IDModuloPadre.ToString()) & ","
        strSQL &= IIf(IDSubModuloPadre = Nothing, "NULL", IDSubModuloPadre.ToString()) & ","
        strSQL &= IDEstadoSeguridad.ToString() & ",'"
        ' Doubling single quotes keeps the name inside the SQL literal, e.g. O'Brien becomes
        ' 'O''Brien'.
        strSQL &= Replace(Nombre, "'", "''") & "',"
        ' Comparing a String with Nothing in VB is also true for "", so both an unset and an empty
        ' description are stored as NULL.
        strSQL += IIf(Descripcion = Nothing, "NULL", "'" & Replace(Descripcion, "'", "''") & "'") + ")"

        ' objDB is declared As Object, so EjecutaDB, Err and ErrorStr are resolved at run time and
        ' a misspelled member fails only when this line runs.
        objDB.EjecutaDB(strSQL)

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Deletes the single row matching the full three-part key; 0 in a key property is used as the
    ''' literal value 0, not as a wildcard.
    ''' </summary>
    Private Function _Elimina() As Boolean
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        strSQL = "DELETE FROM SubModulo"
        strSQL &= " WHERE IDSistema = " & IDSistema.ToString()
        strSQL &= " AND IDModulo = " & IDModulo.ToString()
        strSQL &= " AND IDSubModulo = " & IDSubModulo.ToString()

        objDB.EjecutaDB(strSQL)

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of the row found by the full key, with the same 0-to-NULL and
    ''' quote rules as _Agrega; the key columns themselves are never changed here.
    ''' </summary>
    Private Function _Modifica() As Boolean
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        strSQL = "UPDATE SubModulo"
        strSQL &= " SET IDSistemaPadre = " & IIf(IDSistemaPadre = Nothing, "NULL", IDSistemaPadre.ToString()) & ","
        strSQL &= " IDModuloPadre = " & IIf(IDModuloPadre = Nothing, "NULL", IDModuloPadre.ToString()) & ","
        strSQL &= " IDSubModuloPadre = " & IIf(IDSubModuloPadre = Nothing, "NULL", IDSubModuloPadre.ToString()) & ","
        strSQL &= " IDEstadoSeguridad = " & IDEstadoSeguridad.ToString() & ","
        strSQL &= " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        strSQL += " Descripcion = " + IIf(Descripcion = Nothing, "NULL", "'" & Replace(Descripcion, "'", "''") & "'")
        strSQL &= " WHERE IDSistema = " & IDSistema.ToString()
        strSQL &= " AND IDModulo = " & IDModulo.ToString()
        strSQL &= " AND IDSubModulo = " & IDSubModulo.ToString()

        objDB.EjecutaDB(strSQL)

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    Private Function _Selecciona(ByVal Padre As Boolean, ByVal Hijo As Boolean) As DataSet
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        ' Genera la consulta
        strSQL = "SELECT '-->' AS Hijo, '-->' AS Proceso, SM.IDSistema, S.Nombre AS NombreSistema, SM.IDModulo, M.Nombre AS NombreModulo, SM.IDSubModulo, SM.Nombre, "
        ' The two constant '-->' columns come first in each row, ahead of the table data, and are
        ' not read by _SeleccionaProceso.
        strSQL &= " SM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad, SM.IDSistemaPadre, SM.IDModuloPadre, SM.IDSubModuloPadre, "
        strSQL &= " SMP.Nombre AS NombreSubModulo, SM.Descripcion"
        ' The inner joins drop any SubModulo row whose system, module or security state has no
        ' matching row in those tables.
        strSQL &= " FROM SubModulo AS SM INNER JOIN"
        strSQL &= " Sistema AS S ON SM.IDSistema = S.IDSistema INNER JOIN"
        strSQL &= " Modulo AS M ON SM.IDSistema = M.IDSistema AND SM.IDModulo = M.IDModulo INNER JOIN"
        strSQL &= " EstadoSeguridad AS ES ON SM.IDEstadoSeguridad = ES.IDEstadoSeguridad LEFT OUTER JOIN"
        ' The self-join is an outer join so rows without a parent still appear, with
        ' NombreSubModulo returned as NULL.
        strSQL &= " SubModulo AS SMP ON SM.IDSistemaPadre = SMP.IDSistema AND SM.IDModuloPadre = SMP.IDModulo AND SM.IDSubModuloPadre = SMP.IDSubModulo"
        ' The always-true condition lets every optional filter below start with AND, whichever of
        ' them are added.
        strSQL &= " WHERE 1 = 1"
        ' Each key part narrows the list only when it is nonzero, so with all three at 0 every row
        ' is returned.
        If Me.IDSistema <> Nothing Then
            strSQL &= " AND SM.IDSistema = " & Me.IDSistema.ToString()
        End If
        If Me.IDModulo <> Nothing Then
            strSQL &= " AND SM.IDModulo = " & Me.IDModulo.ToString()
        End If
        If Me.IDSubModulo <> Nothing Then
            strSQL &= " AND SM.IDSubModulo = " & Me.IDSubModulo.ToString()
        End If
        ' Padre keeps only top-level rows, whose three parent columns are all NULL.
        If Padre Then
            strSQL &= " AND SM.IDSistemaPadre IS NULL"
            strSQL &= " AND SM.IDModuloPadre IS NULL"
            strSQL &= " AND SM.IDSubModuloPadre IS NULL"
        End If
        ' Hijo keeps only children of the parent key held in the Padre properties; with both flags
        ' true the conditions contradict each other and no rows come back.
        If Hijo Then
            strSQL &= " AND SM.IDSistemaPadre = " & Me.IDSistemaPadre.ToString()
            strSQL &= " AND SM.IDModuloPadre = " & Me.IDModuloPadre.ToString()
            strSQL &= " AND SM.IDSubModuloPadre = " & Me.IDSubModuloPadre.ToString()
        End If

        ' A caller-supplied sort is used only if both CampoOrdena and TipoOrdena are set and pass
        ' _OrdenValido; OrElse skips that check when either is unset, and otherwise the rows are
        ' ordered by the key.
        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY SM.IDSistema,SM.IDModulo,SM.IDSubModulo"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' Retorna el DataSet
        _Selecciona = objDB.SeleccionaDB(strSQL, "SubModulo")

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Returns the joined row for the exact three-part key, without the constant columns;
    ''' _SeleccionaProceso reads this result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        ' Genera la consulta
        strSQL = "SELECT SM.IDSistema, S.Nombre AS NombreSistema, SM.IDModulo, M.Nombre AS NombreModulo, SM.IDSubModulo, SM.Nombre, SM.IDEstadoSeguridad, "
        strSQL &= " ES.Nombre AS NombreEstadoSeguridad, SM.IDSistemaPadre, SM.IDModuloPadre, SM.IDSubModuloPadre, SMP.Nombre AS NombreSubModulo, SM.Descripcion"
        strSQL &= " FROM SubModulo AS SM INNER JOIN"
        strSQL &= " Sistema AS S ON SM.IDSistema = S.IDSistema INNER JOIN"
        strSQL &= " Modulo AS M ON SM.IDSistema = M.IDSistema AND SM.IDModulo = M.IDModulo INNER JOIN"
        strSQL &= " EstadoSeguridad AS ES ON SM.IDEstadoSeguridad = ES.IDEstadoSeguridad LEFT OUTER JOIN"
        strSQL &= " SubModulo AS SMP ON SM.IDSistemaPadre = SMP.IDSistema AND SM.IDModuloPadre = SMP.IDModulo AND SM.IDSubModuloPadre = SMP.IDSubModulo"
        strSQL &= " WHERE SM.IDSistema = " & Me.IDSistema.ToString()
        strSQL &= " AND SM.IDModulo = " & Me.IDModulo.ToString()
        strSQL &= " AND SM.IDSubModulo = " & Me.IDSubModulo.ToString()

        ' Retorna el DataSet
        _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "SubModulo")

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Same list as _Selecciona, with the same key, Padre and Hijo filters and ordering, plus one
    ''' condition chosen by CampoBusca with ValorBusca as its value.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal Padre As Boolean, ByVal Hijo As Boolean) As DataSet
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        ' Genera la consulta
        strSQL = "SELECT  '-->' AS Hijo, '-->' AS Proceso, SM.IDSistema, S.Nombre AS NombreSistema, SM.IDModulo, M.Nombre AS NombreModulo, SM.IDSubModulo, SM.Nombre, "
        strSQL &= " SM.IDEstadoSeguridad, ES.Nombre AS NombreEstadoSeguridad, SM.IDSistemaPadre, SM.IDModuloPadre, SM.IDSubModuloPadre, "
        strSQL &= " SMP.Nombre AS NombreSubModulo, SM.Descripcion"
        strSQL &= " FROM SubModulo AS SM INNER JOIN"
        strSQL &= " Sistema AS S ON SM.IDSistema = S.IDSistema INNER JOIN"
        strSQL &= " Modulo AS M ON SM.IDSistema = M.IDSistema AND SM.IDModulo = M.IDModulo INNER JOIN"
        strSQL &= " EstadoSeguridad AS ES ON SM.IDEstadoSeguridad = ES.IDEstadoSeguridad LEFT OUTER JOIN"
        strSQL &= " SubModulo AS SMP ON SM.IDSistemaPadre = SMP.IDSistema AND SM.IDModuloPadre = SMP.IDModulo AND SM.IDSubModuloPadre = SMP.IDSubModulo"
        strSQL &= " WHERE 1 = 1"
        If Me.IDSistema <> Nothing Then
            strSQL &= " AND SM.IDSistema = " & Me.IDSistema.ToString()
        End If
        If Me.IDModulo <> Nothing Then
            strSQL &= " AND SM.IDModulo = " & Me.IDModulo.ToString()
        End If
        If Me.IDSubModulo <> Nothing Then
            strSQL &= " AND SM.IDSubModulo = " & Me.IDSubModulo.ToString()
        End If
        If Padre Then
            strSQL &= " AND SM.IDSistemaPadre IS NULL"
            strSQL &= " AND SM.IDModuloPadre IS NULL"
            strSQL &= " AND SM.IDSubModuloPadre IS NULL"
        End If
        If Hijo Then
            strSQL &= " AND SM.IDSistemaPadre = " & Me.IDSistemaPadre.ToString()
            strSQL &= " AND SM.IDModuloPadre = " & Me.IDModuloPadre.ToString()
            strSQL &= " AND SM.IDSubModuloPadre = " & Me.IDSubModuloPadre.ToString()
        End If
        ' A CampoBusca not listed here adds no condition, so the result is the plain filtered
        ' list.
        Select Case Me.CampoBusca
            Case "IDSistema"
                ' Val reads the leading number and Str turns it back into text, so "12abc" becomes
                ' " 12" and text with no leading number gives 0.
                strSQL &= " AND SM.IDSistema = " & Str(Val(Me.ValorBusca))
            Case "Sistema"
                strSQL &= " AND S.Nombre = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "IDModulo"
                strSQL &= " AND SM.IDModulo = " & Str(Val(Me.ValorBusca))
            Case "Modulo"
                strSQL &= " AND M.Nombre = '" & Replace(Me.ValorBusca, "'", "''") & "'"
            Case "IDSubModulo"
                strSQL &= " AND SM.IDSubModulo = " & Str(Val(Me.ValorBusca))
            Case "Nombre"
                ' The name and security-state searches are prefix matches: "Adm" matches any name
                ' starting with Adm. % or _ typed in ValorBusca still act as LIKE wildcards.
                strSQL &= " AND SM.Nombre  LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case "IDEstadoSeguridad"
                strSQL &= " AND SM.IDEstadoSeguridad = " & Str(Val(Me.ValorBusca))
            Case "EstadoSeguridad"
                strSQL &= " AND ES.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        If (Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing) OrElse Not _OrdenValido() Then
            strSQL &= " ORDER BY SM.IDSistema,SM.IDModulo,SM.IDSubModulo"
        Else
            strSQL &= " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        End If

        ' Retorna el DataSet
        _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "SubModulo")

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the row for the current key into all properties, including the read-only names, or
    ''' sets Err with a message that names the key when no row matches.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim objDS As DataSet = _SeleccionaLlave()
        Dim objDT As DataTable
        ' If the query itself failed, the properties keep their previous values and the database
        ' error is left in Err.
        If Not Me._Err Then
            objDT = objDS.Tables(0)
            If objDT.Rows.Count > 0 Then
                Me.IDSistema = objDT.Rows(0)("IDSistema")
                Me._NombreSistema = objDT.Rows(0)("NombreSistema")
                Me.IDModulo = objDT.Rows(0)("IDModulo")
                Me._NombreModulo = objDT.Rows(0)("NombreModulo")
                Me.IDSubModulo = objDT.Rows(0)("IDSubModulo")
                Me.Nombre = objDT.Rows(0)("Nombre")
                Me.IDEstadoSeguridad = objDT.Rows(0)("IDEstadoSeguridad")
                Me._NombreEstadoSeguridad = objDT.Rows(0)("NombreEstadoSeguridad")
                ' A NULL parent column becomes Nothing, which sets the Integer property to 0, the
                ' same "no parent" value that _Agrega and _Modifica write back as NULL.
                Me.IDSistemaPadre = IIf(objDT.Rows(0).IsNull("IDSistemaPadre"), Nothing, objDT.Rows(0)("IDSistemaPadre"))
                Me.IDModuloPadre = IIf(objDT.Rows(0).IsNull("IDModuloPadre"), Nothing, objDT.Rows(0)("IDModuloPadre"))
                Me.IDSubModuloPadre = IIf(objDT.Rows(0).IsNull("IDSubModuloPadre"), Nothing, objDT.Rows(0)("IDSubModuloPadre"))
                Me.Descripcion = IIf(objDT.Rows(0).IsNull("Descripcion"), Nothing, objDT.Rows(0)("Descripcion"))
                Me._NombreSubModuloPadre = IIf(objDT.Rows(0).IsNull("NombreSubModulo"), Nothing, objDT.Rows(0)("NombreSubModulo"))
            Else
                ' An empty result is reported as an error, so callers such as readIndex only need
                ' to check Err.
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad SubModulo para el IDSistema " & Me.IDSistema.ToString() & " y para el IDModulo " & Me.IDModulo.ToString() & " y para el IDSubModulo " & Me.IDSubModulo.ToString()
            End If
        End If
        ' Locals are Nothing by default, so these checks also work when the query failed and objDT
        ' was never assigned.
        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If
        If Not objDT Is Nothing Then
            objDT.Dispose()
            objDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest IDSubModulo within the current system and module, e.g. 5 when the
    ''' existing IDs are 1, 2 and 5.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim strSQL As String
        Dim objDB As Object = TipoDB("strConnSQL")

        strSQL = "SELECT Max(IDSubModulo) FROM SubModulo"
        strSQL &= " WHERE IDSistema = " & Me.IDSistema.ToString()
        strSQL &= " AND IDModulo = " & Me.IDModulo.ToString()

        Dim objNumero As String = objDB.CampoDB(strSQL)

        ' When the module has no submodules, MAX returns NULL and Val of the resulting text gives
        ' 0.
        _Maximo = Val(objNumero)

        Me._Err = objDB.Err
        Me._ErrorStr = objDB.ErrorStr
    End Function

    ''' <summary>
    ''' Accepts only a plain list of column names and a sort direction before they are added to
    ''' ORDER BY as text.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strCampo As String = CStr(Me.CampoOrdena)
        ' Each comma-separated item may hold only letters, digits, underscore, dots and brackets,
        ' so "SM.Nombre, S.Nombre" passes while a space inside an item, a quote, a parenthesis or
        ' a semicolon fails.
        If Not System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^\s*[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*\s*$") Then
            Return False
        End If
        ' The direction is trimmed and upper-cased, so " desc " is accepted, but it must end up
        ' exactly ASC or DESC.
        Dim strTipo As String = CStr(Me.TipoOrdena).Trim().ToUpperInvariant()
        Return strTipo = "ASC" OrElse strTipo = "DESC"
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda position into the CampoBusca text that _SeleccionaBusca recognises;
    ''' positions 0 to 7 have a case and any other value returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDSistema
                Return "IDSistema"
            Case TipoBusqueda.Sistema
                Return "Sistema"
            Case TipoBusqueda.IDModulo
                Return "IDModulo"
            Case TipoBusqueda.Modulo
                Return "Modulo"
            Case TipoBusqueda.IDSubModulo
                Return "IDSubModulo"
            Case TipoBusqueda.Nombre
                Return "Nombre"
            Case TipoBusqueda.IDEstadoSeguridad
                Return "IDEstadoSeguridad"
            Case TipoBusqueda.EstadoSeguridad
                Return "EstadoSeguridad"
        End Select
    End Function
#End Region

#Region "Metodos Publicos"
    Function Agrega() As Boolean
        Return _Agrega()
    End Function

    Function Elimina() As Boolean
        Return _Elimina()
    End Function

    Function Modifica() As Boolean
        Return _Modifica()
    End Function

    ''' <summary>
    ''' An Optional Boolean defaulting to Nothing is False, so calling with no arguments applies
    ''' neither the Padre nor the Hijo filter.
    ''' </summary>
    Function Selecciona(Optional ByVal Padre As Boolean = Nothing, Optional ByVal Hijo As Boolean = Nothing) As DataSet
        Return _Selecciona(Padre, Hijo)
    End Function

    Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Function SeleccionaBusca(Optional ByVal Padre As Boolean = Nothing, Optional ByVal Hijo As Boolean = Nothing) As DataSet
        Return _SeleccionaBusca(Padre, Hijo)
    End Function

    Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' The names are listed in the same order as TipoBusqueda members 0 to 7, so a position in this
    ''' list maps to the field name ComboSeleccion returns.
    ''' </summary>
    Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDSistema, Sistema, IDModulo, Modulo, IDSubModulo, Nombre, IDEstadoSeguridad, EstadoSeguridad", ddlBusqueda)
    End Sub

    Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region

#Region "Metodos Privados Compartidos"
    ''' <summary>
    ''' Looks up a submodule's name from its three key parts given as text, using a new instance so
    ''' the caller's objects are not changed.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDSistema As String, ByVal _IDModulo As String, ByVal _IDSubmodulo As String) As String
        Dim objSubmodulo As New LORSANIX.SubModulo_Class
        ' The text arguments are converted implicitly to Integer, so a non-numeric string raises a
        ' conversion error here, before any query runs.
        objSubmodulo.IDSistema = _IDSistema
        objSubmodulo.IDModulo = _IDModulo
        objSubmodulo.IDSubModulo = _IDSubmodulo
        objSubmodulo.SeleccionaProceso()
        ' Returns Nothing both when the query fails and when no row has that key, because
        ' _SeleccionaProceso reports both through Err.
        If Not objSubmodulo.Err Then
            Return objSubmodulo.Nombre
        Else
            Return (Nothing)
        End If
    End Function
#End Region

End Class
