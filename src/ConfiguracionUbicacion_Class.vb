' Reads and writes rows of the ConfiguracionUbicacion table. Each row ties a bodega and compania
' pair, plus a tipo de ingreso, contenedor, estado de armado and estado de calidad, to a location
' use, a range type and a priority. Each public method forwards to a private one that builds SQL
' text from the current property values and runs it through the object that
' General_Module.TipoDB("strConnSQL") returns. The private method then copies that object's Err
' and ErrorStr into the inherited _Err and _ErrorStr. Callers set the key properties first and
' then call Agrega, Modifica, Elimina, a Selecciona variant, or SeleccionaProceso, which loads one
' row back into the properties. Once Comando has been assigned, every later statement is run
' through the overloads that take it.
Imports Microsoft.VisualBasic

Public Class ConfiguracionUbicacion_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Held as Object and passed unchanged as the extra argument to EjecutaDB and SeleccionaDB
    ''' whenever _EsTransaccion is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False, and only the Comando setter changes it, always to True. Nothing here sets it
    ''' back, so after any assignment to Comando, even of Nothing, every method uses the overloads
    ''' that take Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    Private _IDBodega As Integer
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property

    Private _IDCompania As Integer
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Integer)
            _IDCompania = value
        End Set
    End Property

    Private _IDTipoIngreso As Integer
    Public Property IDTipoIngreso() As Integer
        Get
            Return _IDTipoIngreso
        End Get
        Set(ByVal value As Integer)
            _IDTipoIngreso = value
        End Set
    End Property

    Private _IDTipoContenedor As Integer
    Public Property IDTipoContenedor() As Integer
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal value As Integer)
            _IDTipoContenedor = value
        End Set
    End Property

    Private _IDEstadoArmado As Integer
    Public Property IDEstadoArmado() As Integer
        Get
            Return _IDEstadoArmado
        End Get
        Set(ByVal value As Integer)
            _IDEstadoArmado = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other keys this one is a String, so every statement wraps it in quotes after
    ''' passing it through _Comillas. For example, O'X is written as 'O''X'.
    ''' </summary>
    Private _IDEstadoCalidad As String
    Public Property IDEstadoCalidad() As String
        Get
            Return _IDEstadoCalidad
        End Get
        Set(ByVal value As String)
            _IDEstadoCalidad = value
        End Set
    End Property

    Private _IDUsoUbicacion As Integer
    Public Property IDUsoUbicacion() As Integer
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDUsoUbicacion = value
        End Set
    End Property

    Private _IDTipoRangoUbicacion As Integer
    Public Property IDTipoRangoUbicacion() As Integer
        Get
            Return _IDTipoRangoUbicacion
        End Get
        Set(ByVal value As Integer)
            _IDTipoRangoUbicacion = value
        End Set
    End Property

    Private _Prioridad As Integer
    Public Property Prioridad() As Integer
        Get
            Return _Prioridad
        End Get
        Set(ByVal value As Integer)
            _Prioridad = value
        End Set
    End Property

    ''' <summary>
    ''' The Nombre* fields have no setters. Within this class only _SeleccionaProceso fills them,
    ''' from the joined catalog names, so they stay Nothing until it finds a row.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private _NombreCompania As String
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Private _NombreTipoIngreso As String
    Public ReadOnly Property NombreTipoIngreso() As String
        Get
            Return _NombreTipoIngreso
        End Get
    End Property

    Private _NombreTipoContenedor As String
    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

    Private _NombreEstadoArmado As String
    Public ReadOnly Property NombreEstadoArmado() As String
        Get
            Return _NombreEstadoArmado
        End Get
    End Property

    Private _NombreEstadoCalidad As String
    Public ReadOnly Property NombreEstadoCalidad() As String
        Get
            Return _NombreEstadoCalidad
        End Get
    End Property

    Private _NombreUsoUbicacion As String
    Public ReadOnly Property NombreUsoUbicacion() As String
        Get
            Return _NombreUsoUbicacion
        End Get
    End Property

    Private _NombreTipoRangoUbicacion As String
    Public ReadOnly Property NombreTipoRangoUbicacion() As String
        Get
            Return _NombreTipoRangoUbicacion
        End Get
    End Property

    'Duplica las comillas simples para usar el valor dentro de un literal SQL
    Private Function _Comillas(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    'Arma la clausula ORDER BY delimitando el campo como identificador y limitando la direccion a ASC o DESC
    Private Function _Ordenamiento() As String
        ' Each dotted part of each field of the comma list is bracketed and any ] inside it is
        ' doubled. For example, "CU.Prioridad, CU.IDBodega" becomes "[CU].[Prioridad], [CU].[IDBodega]",
        ' so the sort field can never close the identifier and add SQL.
        Dim Campos() As String = CStr(CampoOrdena).Split(","c)
        ' Split keeps empty entries, so a trailing comma matters. For example, "CU.Prioridad,"
        ' yields the two fields "[CU].[Prioridad]" and "[]".
        For c As Integer = 0 To Campos.Length - 1
            Dim Partes() As String = Campos(c).Split("."c)
            For i As Integer = 0 To Partes.Length - 1
                ' Trim runs before the brackets are added, so " CU . Prioridad " becomes
                ' "[CU].[Prioridad]". A ] inside a part is doubled, so "a]b" becomes "[a]]b]".
                Partes(i) = "[" & Replace(Trim(Partes(i)), "]", "]]") & "]"
            Next
            Campos(c) = String.Join(".", Partes)
        Next
        Dim Direccion As String = "ASC"
        ' The comparison trims and ignores case, so "desc " and "Desc" both give DESC. Any other
        ' value, including "DESCENDING", falls back to ASC.
        If String.Equals(Trim(CStr(TipoOrdena)), "DESC", StringComparison.OrdinalIgnoreCase) Then
            Direccion = "DESC"
        End If
        ' SQL applies a direction to each column separately, so the one direction lands only on
        ' the last field. For example, "[CU].[Prioridad], [CU].[IDBodega] DESC" still sorts
        ' Prioridad ascending.
        Return " ORDER BY " & String.Join(", ", Campos) & " " & Direccion
    End Function

    Private Sub _Agrega()
        ' A data-layer object is obtained on each call from TipoDB with the "strConnSQL" key. Its
        ' Err and ErrorStr after the statement are the only outcome this method reports.
        Dim Db = General_Module.TipoDB("strConnSQL")

        ' The column list and the VALUES list are built in the same order, so a new column has to
        ' go into both at the same position. IDEstadoCalidad is the only quoted value.
        Dim sSQL As String = "INSERT INTO ConfiguracionUbicacion (IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor,"
        sSQL &= " IDEstadoArmado, IDEstadoCalidad, IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad)"
        sSQL &= " VALUES (" & IDBodega.ToString & "," & IDCompania.ToString & ","
        sSQL &= IDTipoIngreso.ToString & "," & IDTipoContenedor.ToString & ","
        sSQL &= IDEstadoArmado.ToString & ",'" & _Comillas(IDEstadoCalidad) & "'," & IDUsoUbicacion.ToString & ","
        sSQL &= IDTipoRangoUbicacion.ToString & "," & Prioridad.ToString & ")"

        If _EsTransaccion Then
            Db.EjecutaDB(sSQL, Comando)
        Else
            Db.EjecutaDB(sSQL)
        End If
        ' Copying Db.Err and Db.ErrorStr replaces whatever the previous call on this object left
        ' in _Err and _ErrorStr, so callers have to read them right after each call.
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim Db = General_Module.TipoDB("strConnSQL")

        Dim sSQL As String
        ' Matches on the eight id columns, including IDTipoRangoUbicacion but not Prioridad. A row
        ' whose IDTipoRangoUbicacion differs from the property is left in place.
        sSQL = "DELETE FROM ConfiguracionUbicacion"
        sSQL &= " WHERE IDBodega         = " & IDBodega.ToString
        sSQL &= " AND   IDCompania       = " & IDCompania.ToString
        sSQL &= " AND   IDTipoIngreso    = " & IDTipoIngreso.ToString
        sSQL &= " AND   IDTipoContenedor = " & IDTipoContenedor.ToString
        sSQL &= " AND   IDEstadoArmado   = " & IDEstadoArmado.ToString
        sSQL &= " AND   IDEstadoCalidad  = '" & _Comillas(IDEstadoCalidad) & "'"
        sSQL &= " AND   IDUsoUbicacion   = " & IDUsoUbicacion.ToString
        sSQL &= " AND   IDTipoRangoUbicacion   = " & IDTipoRangoUbicacion.ToString

        If _EsTransaccion Then
            Db.EjecutaDB(sSQL, Comando)
        Else
            Db.EjecutaDB(sSQL)
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim Db = General_Module.TipoDB("strConnSQL")

        Dim sSQL As String
        ' SET changes only IDTipoRangoUbicacion and Prioridad. The WHERE uses the other seven
        ' columns, the same set _SeleccionaLlave uses, so every row that matches those seven gets
        ' the new values.
        sSQL = "UPDATE ConfiguracionUbicacion"
        sSQL &= " SET IDTipoRangoUbicacion = " & IDTipoRangoUbicacion.ToString & ","
        sSQL &= " Prioridad            = " & Prioridad.ToString
        sSQL &= " WHERE IDBodega         = " & IDBodega.ToString
        sSQL &= " AND   IDCompania       = " & IDCompania.ToString
        sSQL &= " AND   IDTipoIngreso    = " & IDTipoIngreso.ToString
        sSQL &= " AND   IDTipoContenedor = " & IDTipoContenedor.ToString
        sSQL &= " AND   IDEstadoArmado   = " & IDEstadoArmado.ToString
        sSQL &= " AND   IDEstadoCalidad  = '" & _Comillas(IDEstadoCalidad) & "'"
        sSQL &= " AND   IDUsoUbicacion   = " & IDUsoUbicacion.ToString

        If _EsTransaccion Then
            Db.EjecutaDB(sSQL, Comando)
        Else
            Db.EjecutaDB(sSQL)
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim Db = General_Module.TipoDB("strConnSQL")

        ' The INNER JOINs drop any configuration row whose bodega and compania pair is missing
        ' from BodegaCompania, or whose id has no row in one of the catalog tables.
        Dim sSQL As String = "SELECT CU.IDBodega, B.Nombre AS NombreBodega, CU.IDCompania, C.Nombre AS NombreCompania, CU.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        sSQL &= " CU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CU.IDEstadoArmado, EA.Nombre AS NombreEstadoArmado, CU.IDEstadoCalidad, "
        sSQL &= " EC.Nombre AS NombreEstadoCalidad, CU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CU.IDTipoRangoUbicacion, "
        sSQL &= " TRU.Nombre AS NombreTipoRangoUbicacion, CU.Prioridad"
        sSQL &= " FROM ConfiguracionUbicacion AS CU INNER JOIN"
        sSQL &= " BodegaCompania AS BC ON CU.IDBodega = BC.IDBodega AND CU.IDCompania = BC.IDCompania INNER JOIN"
        sSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " TipoIngreso AS TI ON CU.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        sSQL &= " TipoContenedor AS TC ON CU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        sSQL &= " EstadoArmado AS EA ON CU.IDEstadoArmado = EA.IDEstadoArmado INNER JOIN"
        sSQL &= " EstadoCalidad AS EC ON CU.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        sSQL &= " UsoUbicacion AS UU ON CU.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL &= " TipoRangoUbicacion AS TRU ON CU.IDTipoRangoUbicacion = TRU.IDTipoRangoUbicacion"
        ' WHERE 1 = 1 lets each optional filter begin with AND, whichever filters are added.
        sSQL &= " WHERE 1 = 1"
        ' An IDCompania of 0 adds no company filter, so every company is listed. IDCompania 3 adds
        ' "AND CU.IDCompania = 3".
        If IDCompania <> 0 Then
            sSQL &= " AND CU.IDCompania = " & IDCompania.ToString
        End If

        ' Unlike _SeleccionaBuscaGeneral, this query has no default order. Whatever CampoOrdena
        ' holds is bracketed and appended as is.
        sSQL &= _Ordenamiento()

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion", Comando)
        Else
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Public so that callers can pass CInt(OpcionConsulta.X) to Selecciona(Integer). The members
    ''' take the values 0 and 1, which are the values _CreaCondicion switches on.
    ''' </summary>
    Public Enum OpcionConsulta
        UsoUbicacion
        TipoRangoUbicacion
    End Enum

    Private Function _CreaCondicion(ByVal OpcionConsulta As Integer) As String
        Dim sSQL As String

        ' Option 0 matches the six columns up to IDEstadoCalidad and returns every use and range
        ' row for that combination. Option 1 also fixes IDUsoUbicacion. Both end in ORDER BY
        ' Prioridad, so the returned text has to be appended last. Any other number matches no
        ' Case and leaves sSQL Nothing, which concatenates as no text at all.
        Select Case OpcionConsulta
            Case 0 'UsoUbicacion
                sSQL = ""
                sSQL &= " AND IDBodega = " & IDBodega.ToString
                sSQL &= " AND IDCompania = " & IDCompania.ToString
                sSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
                sSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
                sSQL &= " AND IDEstadoArmado = " & IDEstadoArmado.ToString
                sSQL &= " AND IDEstadoCalidad = '" & _Comillas(IDEstadoCalidad) & "'"
                sSQL &= " ORDER BY Prioridad"
            Case 1 'TipoRangoUbicacion
                sSQL = ""
                sSQL &= " AND IDBodega = " & IDBodega.ToString
                sSQL &= " AND IDCompania = " & IDCompania.ToString
                sSQL &= " AND IDTipoIngreso = " & IDTipoIngreso.ToString
                sSQL &= " AND IDTipoContenedor = " & IDTipoContenedor.ToString
                sSQL &= " AND IDEstadoArmado = " & IDEstadoArmado.ToString
                sSQL &= " AND IDEstadoCalidad = '" & _Comillas(IDEstadoCalidad) & "'"
                sSQL &= " AND IDUsoUbicacion = " & IDUsoUbicacion.ToString
                sSQL &= " ORDER BY Prioridad"
        End Select

        Return sSQL
    End Function

    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Dim Db = General_Module.TipoDB("strConnSQL")

        ' There are no joins here, so only the ids and Prioridad come back, and rows are returned
        ' even when their catalog rows are missing.
        Dim sSQL As String = "SELECT IDBodega, IDCompania, IDTipoIngreso, IDTipoContenedor, IDEstadoArmado, IDEstadoCalidad,"
        sSQL &= " IDUsoUbicacion, IDTipoRangoUbicacion, Prioridad"
        sSQL &= " FROM ConfiguracionUbicacion"
        sSQL &= " WHERE 1 = 1"
        sSQL &= _CreaCondicion(OpcionConsulta)
        Dim ds As DataSet
        If _EsTransaccion Then
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion", Comando)
        Else
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Return ds
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim Db = General_Module.TipoDB("strConnSQL")

        Dim sSQL As String = "SELECT  CU.IDBodega, B.Nombre AS NombreBodega, CU.IDCompania, C.Nombre AS NombreCompania, CU.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        sSQL &= " CU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CU.IDEstadoArmado, EA.Nombre AS NombreEstadoArmado, CU.IDEstadoCalidad, "
        sSQL &= " EC.Nombre AS NombreEstadoCalidad, CU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CU.IDTipoRangoUbicacion, "
        sSQL &= " TRU.Nombre AS NombreTipoRangoUbicacion, CU.Prioridad"
        sSQL &= " FROM ConfiguracionUbicacion AS CU INNER JOIN"
        sSQL &= " BodegaCompania AS BC ON CU.IDBodega = BC.IDBodega AND CU.IDCompania = BC.IDCompania INNER JOIN"
        sSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " TipoIngreso AS TI ON CU.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        sSQL &= " TipoContenedor AS TC ON CU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        sSQL &= " EstadoArmado AS EA ON CU.IDEstadoArmado = EA.IDEstadoArmado INNER JOIN"
        sSQL &= " EstadoCalidad AS EC ON CU.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        sSQL &= " UsoUbicacion AS UU ON CU.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL &= " TipoRangoUbicacion AS TRU ON CU.IDTipoRangoUbicacion = TRU.IDTipoRangoUbicacion"
        ' The lookup key is seven columns. IDTipoRangoUbicacion and Prioridad are outputs, not
        ' filters, so if several rows share the seven values all of them come back, and
        ' _SeleccionaProceso reads only the first.
        sSQL &= " WHERE CU.IDBodega       = " & IDBodega.ToString
        sSQL &= " AND CU.IDCompania       = " & IDCompania.ToString
        sSQL &= " AND CU.IDTipoIngreso    = " & IDTipoIngreso.ToString
        sSQL &= " AND CU.IDTipoContenedor = " & IDTipoContenedor.ToString
        sSQL &= " AND CU.IDEstadoArmado   = " & IDEstadoArmado.ToString
        sSQL &= " AND CU.IDEstadoCalidad  = '" & _Comillas(IDEstadoCalidad) & "'"
        sSQL &= " AND CU.IDUsoUbicacion   = " & IDUsoUbicacion.ToString

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion", Comando)
        Else
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' The member order mirrors indexes 0 to 5 in _ComboSeleccion and the list that ComboBusqueda
    ''' passes on.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoIngreso
        TipoIngreso
        IDTipoContenedor
        TipoContenedor
    End Enum

    Private Function _SeleccionaBusca() As DataSet
        Dim Db = General_Module.TipoDB("strConnSQL")

        Dim sSQL As String = "SELECT  CU.IDBodega, B.Nombre AS NombreBodega, CU.IDCompania, C.Nombre AS NombreCompania, CU.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        sSQL &= " CU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CU.IDEstadoArmado, EA.Nombre AS NombreEstadoArmado, CU.IDEstadoCalidad, "
        sSQL &= " EC.Nombre AS NombreEstadoCalidad, CU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CU.IDTipoRangoUbicacion, "
        sSQL &= " TRU.Nombre AS NombreTipoRangoUbicacion, CU.Prioridad"
        sSQL &= " FROM ConfiguracionUbicacion AS CU INNER JOIN"
        sSQL &= " BodegaCompania AS BC ON CU.IDBodega = BC.IDBodega AND CU.IDCompania = BC.IDCompania INNER JOIN"
        sSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " TipoIngreso AS TI ON CU.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        sSQL &= " TipoContenedor AS TC ON CU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        sSQL &= " EstadoArmado AS EA ON CU.IDEstadoArmado = EA.IDEstadoArmado INNER JOIN"
        sSQL &= " EstadoCalidad AS EC ON CU.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        sSQL &= " UsoUbicacion AS UU ON CU.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL &= " TipoRangoUbicacion AS TRU ON CU.IDTipoRangoUbicacion = TRU.IDTipoRangoUbicacion"
        sSQL &= " WHERE 1 = 1"
        ' The company filter from the property applies in addition to the search field. With
        ' IDCompania 3 and a search on IDCompania for "5", the two conditions conflict and no rows
        ' come back.
        If IDCompania <> 0 Then
            sSQL &= " AND CU.IDCompania = " & IDCompania.ToString
        End If
        'Definimos las busquedas especiales
        Select Case CampoBusca
            ' The ID cases go through Val, which reads the leading number and gives 0 when there
            ' is none, so "12x" gives 12 and "abc" gives 0. The name cases do a prefix LIKE, so
            ' "Cen" matches names that start with Cen. A CampoBusca that matches no Case adds no
            ' condition.
            Case "IDBodega"
                sSQL &= " AND CU.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                sSQL &= " AND B.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            ' IDCompania and Compania are handled here, although the list that ComboBusqueda
            ' passes does not include them.
            Case "IDCompania"
                sSQL &= " AND CU.IDCompania = " & Val(ValorBusca).ToString
            Case "Compania"
                sSQL &= " AND C.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDTipoIngreso"
                sSQL &= " AND CU.IDTipoIngreso = " & Val(ValorBusca).ToString
            Case "TipoIngreso"
                sSQL &= " AND TI.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

            Case "IDTipoContenedor"
                sSQL &= " AND CU.IDTipoContenedor = " & Val(ValorBusca).ToString
            Case "TipoContenedor"
                sSQL &= " AND TC.Nombre LIKE '" & _Comillas(ValorBusca) & "%'"

        End Select

        sSQL &= _Ordenamiento()

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion", Comando)
        Else
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Return ds
    End Function

    Private Sub _SeleccionaProceso()
        ' _SeleccionaLlave reads the current key properties, so all seven of them have to be set
        ' before this runs.
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable = Nothing
        ' When the query reports an error, the properties keep their earlier values, and _Err and
        ' _ErrorStr hold what the data layer returned.
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' Row values arrive as Object and are converted on assignment. Writing through the
                ' properties replaces the key with the database values and also fills
                ' IDTipoRangoUbicacion and Prioridad.
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                IDTipoIngreso = dt.Rows(0).Item("IDTipoIngreso")
                _NombreTipoIngreso = dt.Rows(0).Item("NombreTipoIngreso")
                IDTipoContenedor = dt.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = dt.Rows(0).Item("NombreTipoContenedor")
                IDEstadoArmado = dt.Rows(0).Item("IDEstadoArmado")
                _NombreEstadoArmado = dt.Rows(0).Item("NombreEstadoArmado")
                IDEstadoCalidad = dt.Rows(0).Item("IDEstadoCalidad")
                _NombreEstadoCalidad = dt.Rows(0).Item("NombreEstadoCalidad")
                IDUsoUbicacion = dt.Rows(0).Item("IDUsoUbicacion")
                _NombreUsoUbicacion = dt.Rows(0).Item("NombreUsoUbicacion")
                IDTipoRangoUbicacion = dt.Rows(0).Item("IDTipoRangoUbicacion")
                _NombreTipoRangoUbicacion = dt.Rows(0).Item("NombreTipoRangoUbicacion")
                Prioridad = dt.Rows(0).Item("Prioridad")
            Else
                ' A missing row is reported the same way as a database error, through _Err, with a
                ' message that lists the seven key values used.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionUbicacion para el " & _
                    "IDBodega " & IDBodega.ToString & " " & _
                    "IDCompania " & IDCompania.ToString & " " & _
                    "IDTipoIngreso " & IDTipoIngreso.ToString & " " & _
                    "IDTipoContenedor " & IDTipoContenedor.ToString & " " & _
                    "IDEstadoArmado " & IDEstadoArmado.ToString & " " & _
                    "IDEstadoCalidad " & IDEstadoCalidad & " " & _
                    "IDUsoUbicacion " & IDUsoUbicacion.ToString
            End If
        End If
        ' Both the DataSet and its table are disposed on every path, so the caller gets the
        ' property values but none of the data objects.
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim Db = General_Module.TipoDB("strConnSQL")

        Dim sSQL As String = "SELECT  CU.IDBodega, B.Nombre AS NombreBodega, CU.IDCompania, C.Nombre AS NombreCompania, CU.IDTipoIngreso, TI.Nombre AS NombreTipoIngreso, "
        sSQL &= " CU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, CU.IDEstadoArmado, EA.Nombre AS NombreEstadoArmado, CU.IDEstadoCalidad, "
        sSQL &= " EC.Nombre AS NombreEstadoCalidad, CU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CU.IDTipoRangoUbicacion, "
        sSQL &= " TRU.Nombre AS NombreTipoRangoUbicacion, CU.Prioridad"
        sSQL &= " FROM ConfiguracionUbicacion AS CU INNER JOIN"
        sSQL &= " BodegaCompania AS BC ON CU.IDBodega = BC.IDBodega AND CU.IDCompania = BC.IDCompania INNER JOIN"
        sSQL &= " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        sSQL &= " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        sSQL &= " TipoIngreso AS TI ON CU.IDTipoIngreso = TI.IDTipoIngreso INNER JOIN"
        sSQL &= " TipoContenedor AS TC ON CU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        sSQL &= " EstadoArmado AS EA ON CU.IDEstadoArmado = EA.IDEstadoArmado INNER JOIN"
        sSQL &= " EstadoCalidad AS EC ON CU.IDEstadoCalidad = EC.IDEstadoCalidad INNER JOIN"
        sSQL &= " UsoUbicacion AS UU ON CU.IDUsoUbicacion = UU.IDUsoUbicacion INNER JOIN"
        sSQL &= " TipoRangoUbicacion AS TRU ON CU.IDTipoRangoUbicacion = TRU.IDTipoRangoUbicacion"
        sSQL &= " WHERE 1 = 1"
        ' Each nonzero property adds an equality filter and a zero skips it, so the value 0 itself
        ' can't be searched for. For example, IDBodega 2 with IDTipoIngreso 5 adds "AND
        ' CU.IDBodega = 2 AND CU.IDTipoIngreso = 5".
        If IDBodega <> 0 Then
            sSQL &= " AND CU.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            sSQL &= " AND CU.IDCompania = " & IDCompania.ToString
        End If
        If IDTipoIngreso <> 0 Then
            sSQL &= " AND CU.IDTipoIngreso = " & IDTipoIngreso.ToString
        End If
        If IDTipoContenedor <> 0 Then
            sSQL &= " AND CU.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If
        If IDEstadoArmado <> 0 Then
            sSQL &= " AND CU.IDEstadoArmado = " & IDEstadoArmado.ToString
        End If
        ' In VB a String comparison with Nothing treats Nothing and "" as equal, so either value
        ' skips the calidad filter.
        If IDEstadoCalidad <> Nothing Then
            sSQL &= " AND CU.IDEstadoCalidad = '" & _Comillas(IDEstadoCalidad) & "'"
        End If
        If IDUsoUbicacion <> 0 Then
            sSQL &= " AND CU.IDUsoUbicacion = " & IDUsoUbicacion.ToString
        End If
        If IDTipoRangoUbicacion <> 0 Then
            sSQL &= " AND CU.IDTipoRangoUbicacion = " & IDTipoRangoUbicacion.ToString
        End If
        ' Only this query filters on Prioridad, and only when it is nonzero.
        If Prioridad <> 0 Then
            sSQL &= " AND CU.Prioridad = " & Prioridad.ToString
        End If

        ' If either CampoOrdena or TipoOrdena is unset, the fixed order by ingreso, contenedor,
        ' armado and calidad is used. Otherwise _Ordenamiento builds the clause.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            sSQL &= " ORDER BY CU.IDTipoIngreso, CU.IDTipoContenedor, CU.IDEstadoArmado, CU.IDEstadoCalidad"
        Else
            sSQL &= _Ordenamiento()
        End If

        Dim ds As DataSet
        If _EsTransaccion Then
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion", Comando)
        Else
            ds = Db.SeleccionaDB(sSQL, "ConfiguracionUbicacion")
        End If
        Me._Err = Db.Err
        Me._ErrorStr = Db.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Maps a combo index back to a search field name, in the same order as the list in
    ''' ComboBusqueda, so 3 gives "TipoIngreso". Any other index leaves Campo Nothing, and Nothing
    ''' is returned.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Campo As String

        Select Case Seleccion
            Case 0
                Campo = "IDBodega"
            Case 1
                Campo = "Bodega"
            Case 2
                Campo = "IDTipoIngreso"
            Case 3
                Campo = "TipoIngreso"
            Case 4
                Campo = "IDTipoContenedor"
            Case 5
                Campo = "TipoContenedor"
        End Select

        Return Campo
    End Function

    ''' <summary>
    ''' The public methods add no logic. Each forwards to its private counterpart, so behavior and
    ''' error reporting are as described there.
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

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Expects 0 or 1, the OpcionConsulta values, which _CreaCondicion turns into conditions.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As Integer) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Returns nothing. Its results land in the properties and in _Err and _ErrorStr.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names and their order match _ComboSeleccion: position 0 is IDBodega and position 5
        ' is TipoContenedor. Each name is a CampoBusca value that _SeleccionaBusca handles.
        _ComboBusqueda("IDBodega,Bodega,IDTipoIngreso,TipoIngreso,IDTipoContenedor,TipoContenedor", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

End Class
