''' <summary>
''' Maps rows of the ConfiguracionContenedorUbica table to an entity with insert, delete, priority
''' update and several query shapes; each row is keyed by bodega, compania, tipo de contenedor and
''' uso de ubicacion and carries a Prioridad. Each public method forwards to a private worker. The
''' worker builds SQL text from the key properties and the search or sort settings, then runs it
''' through the object returned by TipoDB("strConnSQL"). It then copies that object's Err and
''' ErrorStr into _Err and _ErrorStr, which the caller must check afterwards because nothing is
''' raised. Once Comando has been assigned, every worker passes it along to EjecutaDB or
''' SeleccionaDB. SeleccionaProceso fills the properties and read-only names from one row found by
''' the full key, so the four key properties must be set before calling it.
''' </summary>
Public Class ConfiguracionContenedorUbica_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command object handed to the data layer by every worker once assigned; its type is not
    ''' checked here.
    ''' </summary>
    Private _Comando        As Object
    ''' <summary>
    ''' Becomes True on the first assignment to Comando, and nothing in this class sets it back, so
    ''' even a later assignment of Nothing keeps the workers on the overloads that carry Me.Comando.
    ''' </summary>
    Private _EsTransaccion  As Boolean = False

    Private _IDBodega          As Long
    ''' <summary>
    ''' Held as text but exposed through IDCompania as Long: the setter stores CStr of the number
    ''' and the getter converts back with CLng, so 15 is kept as "15" and read back as 15.
    ''' </summary>
    Private _IDCompania        As String
    Private _IDTipoContenedor  As Int32
    Private _IDUsoUbicacion    As Int32
    Private _Prioridad         As Int32

    ''' <summary>
    ''' Display names are filled only by SeleccionaProceso from the joined Bodega, Compania,
    ''' TipoContenedor and UsoUbicacion rows; with no setters they stay Nothing until that lookup
    ''' succeeds.
    ''' </summary>
    Private _NombreBodega        As String
    Private _NombreCompania      As String
    Private _NombreTipoContenedor As String
    Private _NombreUsoUbicacion As String


    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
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
            Return CLng(_IDCompania)
        End Get
        Set(ByVal Value As Long)
            _IDCompania = CStr(Value)
        End Set
    End Property

    Public Property IDTipoContenedor() As Int32
        Get
            Return _IDTipoContenedor
        End Get
        Set(ByVal Value As Int32)
            _IDTipoContenedor = Value
        End Set
    End Property

    Public Property IDUsoUbicacion() As Int32
        Get
            Return _IDUsoUbicacion
        End Get
        Set(ByVal Value As Int32)
            _IDUsoUbicacion = Value
        End Set
    End Property

    Public Property Prioridad() As Int32
        Get
            Return _Prioridad
        End Get
        Set(ByVal Value As Int32)
            _Prioridad = Value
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

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            Return _NombreTipoContenedor
        End Get
    End Property

    Public ReadOnly Property NombreUsoUbicacion() As String
        Get
            Return _NombreUsoUbicacion
        End Get
    End Property

    ''' <summary>
    ''' Builds the INSERT with the five integer properties written as bare literals, so no quoting
    ''' is needed. For example, IDBodega 3, IDCompania 1, IDTipoContenedor 2, IDUsoUbicacion 5 and
    ''' Prioridad 10 give VALUES (3,1,2,5,10).
    ''' </summary>
    Private Sub _Agrega()
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""


        strSQL = "INSERT INTO ConfiguracionContenedorUbica (IDBodega,IDCompania,IDTipoContenedor,"
        strSQL = strSQL & " IDUsoUbicacion,Prioridad)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & Me.IDBodega.ToString & ","
        strSQL = strSQL & Me.IDCompania.ToString & ","
        strSQL = strSQL & Me.IDTipoContenedor.ToString & ","
        strSQL = strSQL & Me.IDUsoUbicacion.ToString & ","
        strSQL = strSQL & Me.Prioridad.ToString & ")"

        ' With a Comando assigned the statement goes through the EjecutaDB call that also carries
        ' that command; otherwise only the SQL text is passed.
        If _EsTransaccion Then
            'Nuevo
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            'Nuevo
            objDB.EjecutaDB(strSQL)
        End If

        ' Failures are reported only through this copied state, so callers must read it after each
        ' call.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes the rows matching all four key columns; Prioridad is not part of the match, so a row
    ''' is removed whatever its priority.
    ''' </summary>
    Private Sub _Elimina()
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""


        strSQL = "DELETE FROM ConfiguracionContenedorUbica"
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        strSQL = strSQL & " AND IDUsoUbicacion = " & Me.IDUsoUbicacion.ToString

        If _EsTransaccion Then
            'Nuevo
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            'Nuevo
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Changes only Prioridad; the four key columns select the rows and are never themselves
    ''' updated here.
    ''' </summary>
    Private Sub _Modifica()
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""


        strSQL = "UPDATE ConfiguracionContenedorUbica SET "
        strSQL = strSQL & " Prioridad = " & Me.Prioridad.ToString
        strSQL = strSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        strSQL = strSQL & " AND IDUsoUbicacion = " & Me.IDUsoUbicacion.ToString

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Me.Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists configurations with their names joined in. The INNER JOIN through BodegaCompania drops
    ''' any row whose bodega and compania pair has no BodegaCompania entry, and a missing name row
    ''' in any joined table drops it as well.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""
        Dim dtsResultado As DataSet

        strSQL = "SELECT CCU.IDBodega, B.Nombre AS NombreBodega, CCU.IDCompania, C.Nombre AS NombreCompania, CCU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL = strSQL & " CCU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CCU.Prioridad"
        strSQL = strSQL & " FROM ConfiguracionContenedorUbica AS CCU INNER JOIN"
        strSQL = strSQL & " BodegaCompania AS BC ON CCU.IDBodega = BC.IDBodega AND CCU.IDCompania = BC.IDCompania INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON CCU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " UsoUbicacion AS UU ON CCU.IDUsoUbicacion = UU.IDUsoUbicacion"
        strSQL = strSQL & " WHERE 1 = 1"
        ' IDCompania 0 means no company filter, so every company is listed.
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND CCU.IDCompania = " & Me.IDCompania.ToString
        End If
        ' If CampoOrdena or TipoOrdena is unset, the key order is used. A set pair is spliced into
        ' the SQL only when _OrdenValido accepts it, and anything else falls back to the same key
        ' order.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor,CCU.IDUsoUbicacion"
        ElseIf _OrdenValido() Then
            ' TipoOrdena is appended once, so with a list of columns it applies only to the last
            ' one: "B.Nombre, CCU.Prioridad" with DESC sorts names ascending and priorities
            ' descending.
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor,CCU.IDUsoUbicacion"
        End If

        If _EsTransaccion Then
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica", Me.Comando)
        Else
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsResultado
    End Function

    ''' <summary>
    ''' Returns the tail that _Selecciona(OpcionConsulta) appends after WHERE 1 = 1, including its
    ''' own ORDER BY. Only OpcionConsulta.UsoUbicacion (0) adds anything: it matches bodega,
    ''' compania and tipo de contenedor but not IDUsoUbicacion, so it yields every uso de ubicacion
    ''' for that combination ranked by Prioridad. Any other value leaves strCondicion Nothing, which
    ''' concatenates as empty and gives an unfiltered list.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As Int32) As String
        Dim strCondicion As String

        Select Case OpcionConsulta
            Case ConfiguracionContenedorUbica_Class.OpcionConsulta.UsoUbicacion
                strCondicion = strCondicion & " AND IDBodega = " & Me.IDBodega.ToString
                strCondicion = strCondicion & " AND IDCompania = " & Me.IDCompania.ToString
                strCondicion = strCondicion & " AND IDTipoContenedor = " & Me.IDTipoContenedor.ToString
                strCondicion = strCondicion & " ORDER BY Prioridad"
            Case Else
                'No necesita hacer nada
        End Select

        Return strCondicion
    End Function


    ''' <summary>
    ''' Reads bare table columns without joins, so no names come back and no row is dropped for lack
    ''' of a BodegaCompania pair.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Int32) As DataSet
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""
        Dim dtsResultado As DataSet


        strSQL = "SELECT IDBodega, IDCompania, IDTipoContenedor, IDUsoUbicacion, Prioridad"
        strSQL = strSQL & " FROM ConfiguracionContenedorUbica"
        strSQL = strSQL & " WHERE 1 = 1"
        strSQL = strSQL & _CreaCondicion(OpcionConsulta)

        If _EsTransaccion Then
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica", Me.Comando)
        Else
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsResultado
    End Function

    ''' <summary>
    ''' Looks up by the full four-part key with the names joined in; SeleccionaProceso reads the
    ''' first row of this result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""
        Dim dtsResultado As DataSet


        strSQL = "SELECT CCU.IDBodega, B.Nombre AS NombreBodega, CCU.IDCompania, C.Nombre AS NombreCompania, CCU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL = strSQL & " CCU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CCU.Prioridad"
        strSQL = strSQL & " FROM ConfiguracionContenedorUbica AS CCU INNER JOIN"
        strSQL = strSQL & " BodegaCompania AS BC ON CCU.IDBodega = BC.IDBodega AND CCU.IDCompania = BC.IDCompania INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON CCU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " UsoUbicacion AS UU ON CCU.IDUsoUbicacion = UU.IDUsoUbicacion"
        strSQL = strSQL & " WHERE CCU.IDBodega = " & Me.IDBodega.ToString
        strSQL = strSQL & " AND CCU.IDCompania = " & Me.IDCompania.ToString
        strSQL = strSQL & " AND CCU.IDTipoContenedor = " & Me.IDTipoContenedor.ToString
        strSQL = strSQL & " AND CCU.IDUsoUbicacion = " & Me.IDUsoUbicacion.ToString

        If _EsTransaccion Then
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica", Me.Comando)
        Else
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsResultado
    End Function

    ''' <summary>
    ''' Searches on the single field named by CampoBusca, using the value in ValorBusca. ID fields
    ''' and Prioridad are compared for equality after _ValorNumerico. Name fields get a starts-with
    ''' LIKE after _ValorTexto, so ValorBusca "Cen" on Bodega produces B.Nombre LIKE 'Cen%'.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""
        Dim dtsResultado As DataSet


        strSQL = "SELECT CCU.IDBodega, B.Nombre AS NombreBodega, CCU.IDCompania, C.Nombre AS NombreCompania, CCU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL = strSQL & " CCU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CCU.Prioridad"
        strSQL = strSQL & " FROM ConfiguracionContenedorUbica AS CCU INNER JOIN"
        strSQL = strSQL & " BodegaCompania AS BC ON CCU.IDBodega = BC.IDBodega AND CCU.IDCompania = BC.IDCompania INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON CCU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " UsoUbicacion AS UU ON CCU.IDUsoUbicacion = UU.IDUsoUbicacion"
        strSQL = strSQL & " WHERE 1 = 1"
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND CCU.IDCompania = " & Me.IDCompania.ToString
        End If

        ' A CampoBusca that matches none of these cases adds no condition, which returns every row
        ' left after the company filter.
        Select Case Me.CampoBusca
            Case "IDBodega"
                strSQL = strSQL & " AND CCU.IDBodega = " & _ValorNumerico(Me.ValorBusca)
            Case "Bodega"
                strSQL = strSQL & " AND B.Nombre LIKE '" & _ValorTexto(Me.ValorBusca) & "%'"
            Case "IDCompania"
                strSQL = strSQL & " AND CCU.IDCompania = " & _ValorNumerico(Me.ValorBusca)
            Case "Compania"
                strSQL = strSQL & " AND C.Nombre LIKE '" & _ValorTexto(Me.ValorBusca) & "%'"
            Case "IDTipoContenedor"
                strSQL = strSQL & " AND CCU.IDTipoContenedor = " & _ValorNumerico(Me.ValorBusca)
            Case "TipoContenedor"
                strSQL = strSQL & " AND TC.Nombre LIKE '" & _ValorTexto(Me.ValorBusca) & "%'"
            Case "IDUsoUbicacion"
                strSQL = strSQL & " AND CCU.IDUsoUbicacion = " & _ValorNumerico(Me.ValorBusca)
            Case "UsoUbicacion"
                strSQL = strSQL & " AND UU.Nombre LIKE '" & _ValorTexto(Me.ValorBusca) & "%'"
            Case "Prioridad"
                strSQL = strSQL & " AND Prioridad = " & _ValorNumerico(Me.ValorBusca)
        End Select

        ' Same sort rule as Selecciona, but the default order stops at IDTipoContenedor.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor"
        ElseIf _OrdenValido() Then
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor"
        End If

        If _EsTransaccion Then
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica", Me.Comando)
        Else
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsResultado
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its SQL string literal; La 'Joya'
    ''' becomes La ''Joya''.
    ''' </summary>
    Private Function _ValorTexto(ByVal Valor As Object) As String
        Return Replace(CStr(Valor), "'", "''")
    End Function

    ''' <summary>
    ''' Val reads the leading number in the text and ignores the rest, so "12abc" gives 12 and "abc"
    ''' gives 0. Formatting with the invariant culture keeps a dot as the decimal separator, so
    ''' "2.5" stays 2.5 whatever the regional settings are.
    ''' </summary>
    Private Function _ValorNumerico(ByVal Valor As Object) As String
        Return Val(CStr(Valor)).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Checks the sort settings before they are pasted into ORDER BY. CampoOrdena must be one or
    ''' more comma-separated names of word characters, each optionally dotted, such as
    ''' "CCU.Prioridad, B.Nombre". TipoOrdena must be ASC or DESC in any letter case. Anything else,
    ''' such as quotes, semicolons or spaces inside a name, returns False.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strCampo As String = CStr(Me.CampoOrdena)
        Dim strTipo As String = CStr(Me.TipoOrdena)
        ' CStr of Nothing stays Nothing, and Regex.IsMatch throws on a null input, so this returns
        ' False first.
        If strCampo Is Nothing OrElse strTipo Is Nothing Then Return False
        Return System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^\s*\w+(\.\w+)*(\s*,\s*\w+(\.\w+)*)*\s*$") _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(strTipo, "^\s*(ASC|DESC)\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Loads the entity from the row found by the current key properties. On success, every
    ''' property, including the read-only names, is overwritten from the first row. If no row comes
    ''' back, _Err is set and the message reports the bodega, compania and tipo de contenedor
    ''' values. A data-layer error leaves the properties untouched.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dtsSeleccion    As DataSet
        Dim dttSeleccion    As DataTable

        dtsSeleccion = _SeleccionaLlave()
        ' The table is touched only when the query succeeded; on failure dttSeleccion stays
        ' Nothing and is skipped by the disposal below.
        If Not _Err Then
            dttSeleccion = dtsSeleccion.Tables(0)
            If dttSeleccion.Rows.Count > 0 Then
                ' Column values arrive as Object and are converted implicitly to each property's
                ' type.
                Me.IDBodega = dttSeleccion.Rows(0).Item("IDBodega")
                _NombreBodega = dttSeleccion.Rows(0).Item("NombreBodega")
                Me.IDCompania = dttSeleccion.Rows(0).Item("IDCompania")
                _NombreCompania = dttSeleccion.Rows(0).Item("NombreCompania")
                Me.IDTipoContenedor = dttSeleccion.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = dttSeleccion.Rows(0).Item("NombreTipoContenedor")
                Me.IDUsoUbicacion = dttSeleccion.Rows(0).Item("IDUsoUbicacion")
                _NombreUsoUbicacion = dttSeleccion.Rows(0).Item("NombreUsoUbicacion")
                Me.Prioridad = dttSeleccion.Rows(0).Item("Prioridad")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionContenedorUbica para el IDBodega,IDCompania,IDTipoContenedor "
                _ErrorStr += Me.IDBodega.ToString & "," & Me.IDCompania.ToString & "," & Me.IDTipoContenedor.ToString
            End If
        End If

        ' The dataset and its table are disposed here, so callers get back only the property
        ' values and the error state.
        If Not dtsSeleccion Is Nothing Then dtsSeleccion.Dispose() : dtsSeleccion = Nothing
        If Not dttSeleccion Is Nothing Then dttSeleccion.Dispose() : dttSeleccion = Nothing

    End Sub

    ''' <summary>
    ''' General list filtered by IDBodega and by IDCompania, each only when non-zero; with both at 0
    ''' every joined row is returned.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB       As Object = TipoDB("strConnSQL")
        Dim strSQL      As String = ""
        Dim dtsResultado As DataSet


        strSQL = "SELECT CCU.IDBodega, B.Nombre AS NombreBodega, CCU.IDCompania, C.Nombre AS NombreCompania, CCU.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, "
        strSQL = strSQL & " CCU.IDUsoUbicacion, UU.Nombre AS NombreUsoUbicacion, CCU.Prioridad"
        strSQL = strSQL & " FROM ConfiguracionContenedorUbica AS CCU INNER JOIN"
        strSQL = strSQL & " BodegaCompania AS BC ON CCU.IDBodega = BC.IDBodega AND CCU.IDCompania = BC.IDCompania INNER JOIN"
        strSQL = strSQL & " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL = strSQL & " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL = strSQL & " TipoContenedor AS TC ON CCU.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        strSQL = strSQL & " UsoUbicacion AS UU ON CCU.IDUsoUbicacion = UU.IDUsoUbicacion"
        strSQL = strSQL & " WHERE 1 = 1"
        If Me.IDBodega <> 0 Then
            strSQL = strSQL & " AND CCU.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            strSQL = strSQL & " AND CCU.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor"
        ElseIf _OrdenValido() Then
            strSQL = strSQL & " ORDER BY " & Me.CampoOrdena & " " & Me.TipoOrdena
        Else
            strSQL = strSQL & " ORDER BY CCU.IDBodega,CCU.IDCompania,CCU.IDTipoContenedor"
        End If

        If _EsTransaccion Then
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica", Me.Comando)
        Else
            'Nuevo
            dtsResultado = objDB.SeleccionaDB(strSQL, "ConfiguracionContenedorUbica")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        Return dtsResultado
    End Function

    ''' <summary>
    ''' Turns a TipoBusqueda number into its name, so 3 gives "TipoContenedor"; these names are the
    ''' same strings the CampoBusca cases in _SeleccionaBusca test. Numbers outside 0 to 6 leave the
    ''' result Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Int32) As String
        Dim strSeleccion As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                strSeleccion = TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega
                strSeleccion = TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDTipoContenedor
                strSeleccion = TipoBusqueda.IDTipoContenedor.ToString
            Case TipoBusqueda.TipoContenedor
                strSeleccion = TipoBusqueda.TipoContenedor.ToString
            Case TipoBusqueda.IDUsoUbicacion
                strSeleccion = TipoBusqueda.IDUsoUbicacion.ToString
            Case TipoBusqueda.UsoUbicacion
                strSeleccion = TipoBusqueda.UsoUbicacion.ToString
            Case TipoBusqueda.Prioridad
                strSeleccion = TipoBusqueda.Prioridad.ToString
        End Select

        Return strSeleccion
    End Function

    ''' <summary>
    ''' Public so callers can pass a named value to Selecciona(OpcionConsulta); 0 is the only value
    ''' _CreaCondicion turns into a filter.
    ''' </summary>
    Enum OpcionConsulta
        UsoUbicacion = 0
    End Enum


    ''' <summary>
    ''' The order matches the name list passed by ComboBusqueda, so the name at position n there is
    ''' the one ComboSeleccion(n) returns. IDCompania and Compania have no entry here, although
    ''' _SeleccionaBusca accepts both.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDTipoContenedor = 2
        TipoContenedor = 3
        IDUsoUbicacion = 4
        UsoUbicacion = 5
        Prioridad = 6
    End Enum

#Region "Procedimientos Publicos"

    ''' <summary>
    ''' The public members only forward to the private workers, so their results and error state are
    ''' exactly those of the workers.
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

    Public Function Selecciona(ByVal OpcionConsulta As Int32) As DataSet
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
    ''' Passes the seven searchable field names, in TipoBusqueda order, together with the caller's
    ''' list control to _ComboBusqueda.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoContenedor,TipoContenedor,IDUsoUbicacion,UsoUbicacion,Prioridad", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Int32) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region

End Class
