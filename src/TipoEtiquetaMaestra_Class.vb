''' <summary>
''' Maps one row of the TipoEtiquetaMaestra table to properties, and reads and writes that row with
''' SQL text built by string concatenation and run through the object returned by
''' TipoDB("strConnSQL"). Callers set IDTipoEtiquetaMaestra and the other properties, then call
''' Agrega, Modifica or Elimina, or call SeleccionaProceso to copy the stored row back into the
''' properties. Every database method copies the data object's Err and ErrorStr into _Err and
''' _ErrorStr, so the outcome of one call must be read before the next call overwrites it. Once
''' Comando is assigned, every query except Maximo's is run with that command, so several entities
''' can share one transaction. Listing and searching read CampoOrdena, TipoOrdena, CampoBusca and
''' ValorBusca, and ORDER BY is built through a whitelist of column names.
''' </summary>
Public Class TipoEtiquetaMaestra_Class
    Inherits EntidadGenerica_Class

    Private Enum TipoBusqueda As Integer
        IDTipoEtiquetaMaestra = 0
        Nombre = 1
    End Enum

    ''' <summary>
    ''' Held as Object and passed unchanged to EjecutaDB and SeleccionaDB as their last argument.
    ''' </summary>
    Private _Comando As Object
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Assigning anything, even Nothing, switches the entity into transaction mode for the
            ' rest of its life, because nothing in this class sets _EsTransaccion back to False.
            _EsTransaccion = True
        End Set
    End Property

    ''' <summary>
    ''' Chooses whether the data object's calls receive Comando as an extra argument; it stays False
    ''' until Comando is assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    ''' <summary>
    ''' The primary key is never generated here, so Agrega inserts whatever value the caller set,
    ''' and Elimina, Modifica and SeleccionaLlave all target the row with this value.
    ''' </summary>
    Private _IDTipoEtiquetaMaestra As Integer
    Public Property IDTipoEtiquetaMaestra() As Integer
        Get
            Return _IDTipoEtiquetaMaestra
        End Get
        Set(ByVal value As Integer)
            _IDTipoEtiquetaMaestra = value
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


    Private _Tolerancia As Double
    Public Property Tolerancia() As Double
        Get
            ' Rounding on both set and get keeps every measure at nDECIMALES places, so a value
            ' read back equals what the SQL statements will write; the other measures below follow
            ' the same rule.
            Return (System.Math.Round(_Tolerancia, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Tolerancia = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    Private _Peso As Double
    Public Property Peso() As Double
        Get
            Return (System.Math.Round(_Peso, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Peso = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    Private _Largo As Double
    Public Property Largo() As Double
        Get
            Return (System.Math.Round(_Largo, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Largo = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    Private _Ancho As Double
    Public Property Ancho() As Double
        Get
            Return (System.Math.Round(_Ancho, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Ancho = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    Private _Alto As Double
    Public Property Alto() As Double
        Get
            Return (System.Math.Round(_Alto, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Alto = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    Private _Volumen As Double
    Public Property Volumen() As Double
        Get
            Return (System.Math.Round(_Volumen, nDECIMALES))
        End Get
        Set(ByVal value As Double)
            _Volumen = (System.Math.Round(value, nDECIMALES))
        End Set
    End Property


    ''' <summary>
    ''' Agrega un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Private Sub _Agrega()
        ' oData is a late-bound Object, so EjecutaDB, Err and ErrorStr are resolved only at run
        ' time.
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "INSERT INTO TipoEtiquetaMaestra (IDTipoEtiquetaMaestra,"
        strSQL &= " Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen)"
        ' The key is written unquoted, as an integer literal.
        strSQL &= " VALUES(" & IDTipoEtiquetaMaestra.ToString & ",'"
        ' Doubling single quotes keeps a name such as a'b inside the literal as 'a''b'.
        strSQL &= Replace(Nombre, "'", "''") & "',"
        ' A measure of 0 is stored as NULL, and _SeleccionaProceso turns NULL back into 0, so zero
        ' and NULL map to each other. InvariantCulture forces a dot as the decimal separator: 1.5
        ' stays 1.5 and does not become 1,5 under a comma culture, which would add an extra value
        ' to the VALUES list.
        strSQL += IIf(Tolerancia = 0, "NULL", Tolerancia.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Largo = 0, "NULL", Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Ancho = 0, "NULL", Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Alto = 0, "NULL", Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ")"

        ' With a Comando the statement runs inside the caller's transaction; otherwise the data
        ' object runs it on its own.
        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        ' Errors are not raised; they are copied from the data object, so callers check Err after
        ' each call.
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Agrega un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Public Sub [Agrega]()
        ' The public entry point only delegates; Elimina, Modifica, Selecciona, SeleccionaLlave,
        ' SeleccionaProceso, SeleccionaBusca and Maximo follow the same pattern.
        Call _Agrega()
    End Sub

    ''' <summary>
    ''' Elimina un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Private Sub _Elimina()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "DELETE FROM TipoEtiquetaMaestra"
        ' Only rows whose key equals the current property are removed; this class sets no error of
        ' its own when no row matches.
        strSQL &= " WHERE IDTipoEtiquetaMaestra = " & IDTipoEtiquetaMaestra.ToString

        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Elimina un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Public Sub [Elimina]()
        Call _Elimina()
    End Sub

    ''' <summary>
    ''' Modifica un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Private Sub _Modifica()
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "UPDATE TipoEtiquetaMaestra SET"
        ' Every non-key column is overwritten, so load the row with SeleccionaProceso first if
        ' only some properties are meant to change.
        strSQL &= " Nombre             = '" & Replace(Nombre, "'", "''") & "',"
        strSQL += " Tolerancia         = " + IIf(Tolerancia = 0, "NULL", Tolerancia.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Peso               = " + IIf(Peso = 0, "NULL", Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Largo              = " + IIf(Largo = 0, "NULL", Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Ancho              = " + IIf(Ancho = 0, "NULL", Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Alto               = " + IIf(Alto = 0, "NULL", Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Volumen            = " + IIf(Volumen = 0, "NULL", Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture))
        strSQL &= " WHERE IDTipoEtiquetaMaestra = '" & IDTipoEtiquetaMaestra.ToString & "'"

        If _EsTransaccion Then
            oData.EjecutaDB(strSQL, Comando)
        Else
            oData.EjecutaDB(strSQL)
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Sub

    ''' <summary>
    ''' Modifica un registro en la entidad TipoEtiquetaMaestra
    ''' </summary>
    Public Sub [Modifica]()
        Call _Modifica()
    End Sub

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra
    ''' </summary>
    Private Function _Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDTipoEtiquetaMaestra"
        ' With bAlias the key column comes back named Identificador, which is the name
        ' ComboBusqueda passes and _OrdenaPor accepts in that mode.
        If bAlias Then strSQL &= " AS Identificador"
        strSQL &= " ,Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL &= " FROM TipoEtiquetaMaestra"
        ' Rows whose key is 0 or negative are left out of the list.
        strSQL &= " WHERE IDTipoEtiquetaMaestra > 0 "

        ' If either sort property is unset, the list falls back to key order; otherwise _OrdenaPor
        ' turns them into a whitelisted column and direction.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL &= " ORDER BY IDTipoEtiquetaMaestra"
        Else
            strSQL &= " ORDER BY " & _OrdenaPor(bAlias)
        End If

        If _EsTransaccion Then
            ' The result table is named TipoEtiquetaMaestra inside the returned DataSet.
            _Selecciona = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra", Comando)
        Else
            _Selecciona = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Function

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra
    ''' </summary>
    Public Function [Selecciona](Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra buscando por llave primaria
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDTipoEtiquetaMaestra,Nombre, "
        strSQL &= " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL &= " FROM TipoEtiquetaMaestra"
        ' Precondition: IDTipoEtiquetaMaestra must already hold the key to look up.
        strSQL &= " WHERE IDTipoEtiquetaMaestra = " & IDTipoEtiquetaMaestra.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra", Comando)
        Else
            _SeleccionaLlave = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Function

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra buscando por llave primaria
    ''' </summary>
    Public Function [SeleccionaLlave]() As DataSet
        [SeleccionaLlave] = _SeleccionaLlave()
    End Function

    ''' <summary>
    ''' Llena los valores del programa
    ''' </summary>
    Private Sub _SeleccionaProceso()
        ' Relies on _SeleccionaLlave setting _Err, so a failed query leaves every property
        ' unchanged.
        Dim oDataSet As DataSet = _SeleccionaLlave()
        Dim oTable As DataTable

        If Not _Err Then

            oTable = oDataSet.Tables(0)

            With oTable
                ' Only the first row is copied into the properties.
                If .Rows.Count > 0 Then
                    IDTipoEtiquetaMaestra = .Rows(0)("IDTipoEtiquetaMaestra")
                    Nombre = .Rows(0)("Nombre")
                    ' IIf yields Nothing for a NULL column, and assigning Nothing to a Double
                    ' stores 0, which matches the 0-to-NULL mapping in _Agrega and _Modifica.
                    Tolerancia = IIf(.Rows(0).IsNull("Tolerancia"), Nothing, .Rows(0)("Tolerancia"))
                    Peso = IIf(.Rows(0).IsNull("Peso"), Nothing, .Rows(0)("Peso"))
                    Largo = IIf(.Rows(0).IsNull("Largo"), Nothing, .Rows(0)("Largo"))
                    Ancho = IIf(.Rows(0).IsNull("Ancho"), Nothing, .Rows(0)("Ancho"))
                    Alto = IIf(.Rows(0).IsNull("Alto"), Nothing, .Rows(0)("Alto"))
                    Volumen = IIf(.Rows(0).IsNull("Volumen"), Nothing, .Rows(0)("Volumen"))
                Else
                    ' A missing row is reported through the same _Err and _ErrorStr pair as
                    ' database errors, with the key included in the message.
                    _Err = True
                    _ErrorStr = "Falta información en la entidad TipoEtiquetaMaestra" & _
                        " para el IDTipoEtiquetaMaestra " & _
                        IDTipoEtiquetaMaestra.ToString
                End If
            End With

        End If

        ' The DataSet can be disposed here because the properties now hold copies of its values.
        If Not oDataSet Is Nothing Then
            oDataSet.Dispose()
            oDataSet = Nothing
        End If

        If Not oTable Is Nothing Then
            oTable.Dispose()
            oTable = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Llena los valores del programa
    ''' </summary>
    Public Sub [SeleccionaProceso]()
        Call _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra buscando por el criterio indicado
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        strSQL = "SELECT IDTipoEtiquetaMaestra,Nombre,"
        strSQL &= " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        strSQL &= " FROM TipoEtiquetaMaestra"
        ' WHERE 1=1 lets each search case append its own AND clause; an unrecognised CampoBusca
        ' adds none, so every row comes back, including those with a key of 0 or below.
        strSQL &= " WHERE 1=1"

        Select Case CampoBusca
            Case "IDTipoEtiquetaMaestra"
                ' Val reads the leading number, so "12abc" searches for 12 and non-numeric text
                ' searches for 0.
                strSQL &= " AND IDTipoEtiquetaMaestra = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)

            Case "Nombre"
                ' This is a prefix match: a ValorBusca of "Ca" finds every name that starts with
                ' Ca.
                strSQL &= " AND Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

        End Select

        ' Unlike _Selecciona, ordering always goes through _OrdenaPor without bAlias, so an unset
        ' sort falls back to key order and Identificador is not accepted.
        strSQL &= " ORDER BY " & _OrdenaPor()

        If _EsTransaccion Then
            _SeleccionaBusca = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra", Comando)
        Else
            _SeleccionaBusca = oData.SeleccionaDB(strSQL, "TipoEtiquetaMaestra")
        End If

        _Err = oData.Err
        _ErrorStr = oData.ErrorStr

    End Function

    ''' <summary>
    ''' Regresa un DataSet del TipoEtiquetaMaestra buscando por el criterio indicado
    ''' </summary>
    Public Function [SeleccionaBusca]() As DataSet
        [SeleccionaBusca] = _SeleccionaBusca()
    End Function

    ''' <summary>
    ''' Regresa el campo y la dirección de ordenamiento a partir de CampoOrdena y TipoOrdena
    ''' </summary>
    Private Function _OrdenaPor(Optional ByVal bAlias As Boolean = False) As String
        ' Only names from this list, or Identificador, can appear in the returned text.
        Dim aCampos() As String = {"IDTipoEtiquetaMaestra", "Nombre", "Tolerancia", "Peso", "Largo", "Ancho", "Alto", "Volumen"}
        Dim strCampo As String = Trim(CStr(CampoOrdena))
        Dim strTipo As String = UCase(Trim(CStr(TipoOrdena)))
        Dim strOrden As String = "IDTipoEtiquetaMaestra"

        If bAlias AndAlso String.Equals(strCampo, "Identificador", StringComparison.OrdinalIgnoreCase) Then
            strOrden = "Identificador"
        Else
            For Each strNombre As String In aCampos
                ' Matching ignores case and returns the listed spelling, and an unknown field
                ' keeps the key default. For example, CampoOrdena " peso " with TipoOrdena "desc"
                ' gives "Peso DESC", while "foo" with "up" gives "IDTipoEtiquetaMaestra".
                If String.Equals(strCampo, strNombre, StringComparison.OrdinalIgnoreCase) Then strOrden = strNombre
            Next
        End If

        ' Any direction other than ASC or DESC is dropped, which leaves SQL's default ascending
        ' order.
        If strTipo = "ASC" OrElse strTipo = "DESC" Then strOrden &= " " & strTipo

        Return strOrden
    End Function

    ''' <summary>
    ''' Crea el Combo de Busqueda dentro de la Aplicación TipoEtiquetaMaestra
    ''' </summary>
    ''' <param name="ddlBusqueda">Combo que se e realizará la carga</param>
    ''' <param name="bAlias">Indica si debe usar los alias de busqueda</param>
    Public Sub [ComboBusqueda](ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        ' The column lists match the column names Selecciona returns for the same bAlias, so both
        ' should be called with the same flag.
        If Not bAlias Then
            _ComboBusqueda("IDTipoEtiquetaMaestra, Nombre", ddlBusqueda)
        Else
            _ComboBusqueda("Identificador,Nombre", ddlBusqueda)
        End If
    End Sub

    ''' <summary>
    ''' Regresa el valor máximo de la entidad TipoEtiquetaMaestra
    ''' </summary>
    Private Function _Maximo() As Long
        Dim oData As Object = TipoDB("strConnSQL")
        Dim strSQL As String
        'Construyendo el query
        strSQL = "SELECT Max(IDTipoEtiquetaMaestra) FROM TipoEtiquetaMaestra"
        ' The query runs through CampoDB without Comando, whatever _EsTransaccion holds. Val and
        ' then CLng turn the scalar's text into a Long, so "57" becomes 57.
        _Maximo = CLng(Val(CStr(oData.CampoDB(strSQL))))
        _Err = oData.Err
        _ErrorStr = oData.ErrorStr
    End Function

    ''' <summary>
    ''' Regresa el valor máximo de la entidad TipoEtiquetaMaestra
    ''' </summary>
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

End Class
