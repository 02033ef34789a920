''' <summary>
''' Represents one transport type and reads and writes the TipoTransporte table through the object
''' returned by TipoDB("strConnSQL"), building each SQL statement as text from the current property
''' values. After every database call, DB.Err and DB.ErrorStr are copied into the base class's _Err
''' and _ErrorStr, so callers check Err after each operation. Once Comando is assigned, every later
''' statement on the instance runs through that command object, so it can share a caller's
''' transaction. A successful Agrega, Modifica or Elimina then rewrites an XML file listing every
''' transport type with its volume and weight. SeleccionaProceso loads one row by key into the
''' properties, and readIndex wraps it to return only the name.
''' </summary>
Public Class TipoTransporte_Class
    Inherits EntidadGenerica_Class

#Region "Atributos"

    ''' <summary>
    ''' Command object handed to EjecutaDB and SeleccionaDB as a third argument while _EsTransaccion
    ''' is True.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter changes this flag, and it never turns it back to False, so after the
    ''' first assignment all statements on this instance go through Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDTipoTransporte As Integer
    Private _IDClaseTipoTransporte As Integer
    Private _Nombre As String
    Private _Peso As Double
    Private _Largo As Double
    Private _Ancho As Double
    Private _Alto As Double
    Private _Volumen As Double
    Private _CostoMaximoCarga As Double
    Private _NombreClase As String

#End Region

#Region "Propiedades"

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            ' Any assignment sets the flag, even one of Nothing.
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDTipoTransporte() As Integer
        Get
            Return _IDTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransporte = Value
        End Set
    End Property

    Public Property IDClaseTipoTransporte() As Integer
        Get
            Return _IDClaseTipoTransporte
        End Get
        Set(ByVal Value As Integer)
            _IDClaseTipoTransporte = Value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to nDECIMALES both when stored and when read. With nDECIMALES at 2, assigning
    ''' 3.14159 keeps 3.14. Largo, Ancho, Alto, Volumen and CostoMaximoCarga follow the same rule.
    ''' </summary>
    Public Property Peso() As Double
        Get
            Return Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Largo() As Double
        Get
            Return Math.Round(_Largo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Largo = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Ancho() As Double
        Get
            Return Math.Round(_Ancho, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Ancho = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Alto() As Double
        Get
            Return Math.Round(_Alto, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Alto = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public Property CostoMaximoCarga() As Double
        Get
            Return Math.Round(_CostoMaximoCarga, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _CostoMaximoCarga = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' There is no setter; only _SeleccionaProceso fills this, from the class name joined from
    ''' ClaseTipoTransporte.
    ''' </summary>
    Public Overloads ReadOnly Property NombreClase() As String
        Get
            Return _NombreClase
        End Get
    End Property
#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Inserts the key held in IDTipoTransporte rather than letting the database generate one, so
    ''' the caller must set a new key before calling.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        strSQL = "INSERT INTO TipoTransporte(IDTipoTransporte, IDClaseTipoTransporte,"
        strSQL += " Nombre, Peso, Largo, Ancho, Alto, Volumen, CostoMaximoCarga)"
        strSQL += " VALUES(" & IDTipoTransporte.ToString & "," & IDClaseTipoTransporte.ToString & ",'"
        ' Single quotes are doubled so a name such as Camion 'B' stays inside the SQL string
        ' literal.
        strSQL += Replace(Me.Nombre, "'", "''") & "',"
        ' A measure of zero is written as NULL. Invariant culture keeps the decimal point, so 2.5
        ' is written as 2.5 under any regional setting. _SeleccionaProceso reads NULL back as 0,
        ' so a value survives the round trip.
        strSQL += IIf(Me.Peso = 0, "NULL", Me.Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.Largo = 0, "NULL", Me.Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.Ancho = 0, "NULL", Me.Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.Alto = 0, "NULL", Me.Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.Volumen = 0, "NULL", Me.Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += IIf(Me.CostoMaximoCarga = 0, "NULL", Me.CostoMaximoCarga.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ")"

        ' Ejecuta el SQL
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        ' Agrega reads this copied error state to decide whether to rewrite the XML file.
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Deletes only the row whose key equals the current IDTipoTransporte.
    ''' </summary>
    Private Sub _Elimina()
        Dim DB As Object = TipoDB("strConnSQL")

        ' Arma el SQL
        Dim strSQL As String
        strSQL = "DELETE FROM TipoTransporte"

        strSQL += " WHERE IDTipoTransporte = " & IDTipoTransporte.ToString

        ' Ejecuta el SQL
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Rewrites every column except the key from the current properties. Load the row first, for
    ''' example with SeleccionaProceso, otherwise measures left at 0 become NULL and Nombre is
    ''' overwritten.
    ''' </summary>
    Private Sub _Modifica()
        Dim DB As Object = TipoDB("strConnSQL")

        ' Arma el SQL
        Dim strSQL As String
        strSQL = "UPDATE TipoTransporte"
        strSQL += " SET IDClaseTipoTransporte = " & IDClaseTipoTransporte.ToString & ","
        strSQL += " Nombre             = '" & Replace(Me.Nombre, "'", "''") & "',"
        strSQL += " Peso               = " + IIf(Me.Peso = 0, "NULL", Me.Peso.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Largo              = " + IIf(Me.Largo = 0, "NULL", Me.Largo.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Ancho              = " + IIf(Me.Ancho = 0, "NULL", Me.Ancho.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Alto               = " + IIf(Me.Alto = 0, "NULL", Me.Alto.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        strSQL += " Volumen            = " + IIf(Me.Volumen = 0, "NULL", Me.Volumen.ToString(System.Globalization.CultureInfo.InvariantCulture)) + ","
        ' The last assignment has no trailing comma because the WHERE clause follows.
        strSQL += " CostoMaximoCarga   = " + IIf(Me.CostoMaximoCarga = 0, "NULL", Me.CostoMaximoCarga.ToString(System.Globalization.CultureInfo.InvariantCulture))

        strSQL += " WHERE IDTipoTransporte = " & IDTipoTransporte.ToString

        ' Ejecuta el SQL
        If _EsTransaccion Then
            DB.EjecutaDB(strSQL, Comando)
        Else
            DB.EjecutaDB(strSQL)
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists every transport type with its class name. The INNER JOIN leaves out types with no
    ''' matching ClaseTipoTransporte row. With bAlias set, the key column is returned as
    ''' Identificador.
    ''' </summary>
    Private Function _Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        ' Conexión con la base
        Dim DB As Object = TipoDB("strConnSQL")

        ' Contruye el SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoTransporte"
        If bAlias Then
            strSQL += " AS Identificador"
        End If
        ' The columns are prefixed with T. and C. because both tables have IDClaseTipoTransporte
        ' and Nombre.
        strSQL += " ,T.IDClaseTipoTransporte,C.Nombre AS NombreClase,"
        strSQL += " T.Nombre, Peso, Largo, Ancho, Alto, Volumen, CostoMaximoCarga"
        strSQL += " FROM TipoTransporte AS T INNER JOIN"
        strSQL += " ClaseTipoTransporte AS C ON T.IDClaseTipoTransporte = C.IDClaseTipoTransporte"

        ' Ordena la consulta en base al nombre del campo
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena


        Dim DS As DataSet

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte")
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Cubicaje keeps the types whose capacity reaches the requested Peso and/or Volumen, smallest
    ''' first, so the first row is the tightest fit. Maxima returns every type, largest first. If
    ''' both Peso and Volumen are 0, neither branch adds anything and the query returns all keys
    ''' with no WHERE and no ORDER BY.
    ''' </summary>
    Private Function _CreaCadenaConsulta(ByVal OpcionConsulta As TipoConsulta) As String
        Dim strSQL As String

        Select Case OpcionConsulta
            Case TipoConsulta.TipoUnidadCubicaje
                strSQL = "SELECT IDTipoTransporte"
                strSQL += " FROM TipoTransporte "
                ' For example, Peso 500 and Volumen 0 give "WHERE Peso >= 500 ORDER BY Peso ASC".
                If Me.Peso <> 0 And Me.Volumen = 0 Then
                    strSQL += " WHERE Peso >= " & Me.Peso.ToString
                    strSQL += " ORDER BY Peso ASC"
                ElseIf Me.Peso = 0 And Me.Volumen <> 0 Then
                    strSQL += " WHERE Volumen >= " & Me.Volumen.ToString
                    strSQL += " ORDER BY Volumen ASC"
                ElseIf Me.Peso <> 0 And Me.Volumen <> 0 Then
                    strSQL += " WHERE Peso >= " & Me.Peso.ToString
                    strSQL += " OR Volumen >= " & Me.Volumen.ToString
                    strSQL += " ORDER BY Peso ASC, Volumen ASC"
                End If
            Case TipoConsulta.TipoUnidadMaxima
                ' There is no WHERE clause here; only the order depends on which of Peso and
                ' Volumen is non-zero.
                strSQL = "SELECT IDTipoTransporte"
                strSQL += " FROM TipoTransporte "
                If Me.Peso <> 0 And Me.Volumen = 0 Then
                    strSQL += " ORDER BY Peso DESC"
                ElseIf Me.Peso = 0 And Me.Volumen <> 0 Then
                    strSQL += " ORDER BY Volumen DESC"
                ElseIf Me.Peso <> 0 And Me.Volumen <> 0 Then
                    strSQL += " ORDER BY Peso DESC, Volumen DESC"
                End If
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Overload chosen by a TipoConsulta argument; its result holds only the IDTipoTransporte
    ''' column.
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        ' Conexión con la base
        Dim DB As Object = TipoDB("strConnSQL")

        ' Contruye el SQL
        Dim strSQL As String
        strSQL = _CreaCadenaConsulta(OpcionConsulta)

        Dim DS As DataSet

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte")
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Fetches the single row for the current IDTipoTransporte. Because of the join, a type whose
    ''' class row is missing returns no rows.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        ' Conexión con la base
        Dim DB As Object = TipoDB("strConnSQL")

        ' Contruye el SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoTransporte, T.IDClaseTipoTransporte,C.Nombre AS NombreClase,"
        strSQL += " T.Nombre, Peso, Largo, Ancho, Alto, Volumen, CostoMaximoCarga"
        strSQL += " FROM TipoTransporte AS T INNER JOIN"
        strSQL += " ClaseTipoTransporte AS C ON T.IDClaseTipoTransporte = C.IDClaseTipoTransporte"
        strSQL += " WHERE IDTipoTransporte = " & IDTipoTransporte.ToString

        Dim DS As DataSet

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte")
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Filters the full listing by CampoBusca and ValorBusca. "WHERE 1 = 1" lets each criterion be
    ''' appended with AND. A CampoBusca that matches no case adds no filter and returns all rows.
    ''' </summary>
    Private Function _SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        ' Conexión con la base
        Dim DB As Object = TipoDB("strConnSQL")

        ' Contruye el SQL
        Dim strSQL As String
        strSQL = "SELECT IDTipoTransporte"
        If bAlias Then
            strSQL += " AS Identificador"
        End If
        strSQL += " ,T.IDClaseTipoTransporte,C.Nombre AS NombreClase,"
        strSQL += " T.Nombre, Peso, Largo, Ancho, Alto, Volumen, CostoMaximoCarga"
        strSQL += " FROM TipoTransporte AS T INNER JOIN"
        strSQL += " ClaseTipoTransporte AS C ON T.IDClaseTipoTransporte = C.IDClaseTipoTransporte"
        strSQL += " WHERE 1 = 1"
        ' Asigna el criterio de busqueda
        Dim bValido As Boolean = True
        Dim strValor As String = Nothing
        Select Case CampoBusca
            Case "IDTipoTransporte"
                ' Numeric criteria pass through _ValorNumerico first. The SQL is still extended on
                ' failure, but the check below discards it before anything runs.
                bValido = _ValorNumerico(ValorBusca, True, strValor)
                strSQL += " AND IDTipoTransporte = " & strValor
            Case "Nombre"
                ' Prefix match: a ValorBusca of "Cam" becomes LIKE 'Cam%'.
                strSQL += " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseTipoTransporte"
                bValido = _ValorNumerico(ValorBusca, True, strValor)
                strSQL += " AND T.IDClaseTipoTransporte = " & strValor
            Case "ClaseTipoTransporte"
                strSQL += " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Peso"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND Peso = " & strValor
            Case "Largo"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND Largo = " & strValor
            Case "Ancho"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND Ancho = " & strValor
            Case "Alto"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND Alto = " & strValor
            Case "Volumen"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND Volumen = " & strValor
            Case "CostoMaximoCarga"
                bValido = _ValorNumerico(ValorBusca, False, strValor)
                strSQL += " AND CostoMaximoCarga = " & strValor
        End Select

        ' No query runs. Nothing is returned with Err set, so callers must test Err before
        ' touching Tables.
        If Not bValido Then
            MyBase._Err = True
            MyBase._ErrorStr = "Valor de búsqueda no válido para el campo " & CampoBusca
            Return Nothing
        End If

        ' Ordena la consulta en base al nombre del campo
        strSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena

        Dim DS As DataSet

        If _EsTransaccion Then
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte", Comando)
        Else
            DS = DB.SeleccionaDB(strSQL, "TipoTransporte")
        End If
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

        Return DS
    End Function

    ''' <summary>
    ''' Parses with invariant culture and reformats the parsed value, so only a canonical number
    ''' reaches the SQL. A whole number such as " 42 " gives "42", and a value outside the Long
    ''' range fails. For decimals, "12.50" gives "12.5", and "1,5" fails because Float does not
    ''' allow group separators. NaN and infinities are rejected. An empty or missing value fails.
    ''' </summary>
    Private Function _ValorNumerico(ByVal Valor As Object, ByVal bEntero As Boolean, ByRef strValor As String) As Boolean
        Dim strTexto As String = CStr(Valor)
        If bEntero Then
            Dim lValor As Long
            If Long.TryParse(strTexto, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, lValor) Then
                strValor = lValor.ToString(System.Globalization.CultureInfo.InvariantCulture)
                Return True
            End If
        Else
            Dim dValor As Double
            If Double.TryParse(strTexto, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValor) _
               AndAlso Not Double.IsNaN(dValor) AndAlso Not Double.IsInfinity(dValor) Then
                ' The "R" format round-trips the Double, so the equality test compares against the
                ' exact parsed value.
                strValor = dValor.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
                Return True
            End If
        End If
        ' On failure the output is emptied and False tells _SeleccionaBusca to abort.
        strValor = String.Empty
        Return False
    End Function

    ''' <summary>
    ''' Requires IDTipoTransporte to be set and copies the matching row into the properties. A NULL
    ''' measure yields Nothing, which converts to 0 for a Double. No matching row sets Err with a
    ''' message naming the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim DS As DataSet = _SeleccionaLlave()
        Dim DT As DataTable = Nothing
        ' Relies on _SeleccionaLlave having just set _Err, and DS is only dereferenced when it
        ' reports no error.
        If Not _Err Then
            DT = DS.Tables(0)
            If DT.Rows.Count > 0 Then
                Me.IDTipoTransporte = DT.Rows(0)("IDTipoTransporte")
                Me.Nombre = DT.Rows(0)("Nombre")
                Me.IDClaseTipoTransporte = DT.Rows(0)("IDClaseTipoTransporte")
                ' Assigned to the field directly because NombreClase is read-only.
                _NombreClase = DT.Rows(0)("NombreClase")
                Me.Peso = IIf(DT.Rows(0).IsNull("Peso"), Nothing, DT.Rows(0)("Peso"))
                Me.Largo = IIf(DT.Rows(0).IsNull("Largo"), Nothing, DT.Rows(0)("Largo"))
                Me.Ancho = IIf(DT.Rows(0).IsNull("Ancho"), Nothing, DT.Rows(0)("Ancho"))
                Me.Alto = IIf(DT.Rows(0).IsNull("Alto"), Nothing, DT.Rows(0)("Alto"))
                Me.Volumen = IIf(DT.Rows(0).IsNull("Volumen"), Nothing, DT.Rows(0)("Volumen"))
                Me.CostoMaximoCarga = IIf(DT.Rows(0).IsNull("CostoMaximoCarga"), Nothing, DT.Rows(0)("CostoMaximoCarga"))
            Else
                MyBase._Err = True
                MyBase._ErrorStr = "Falta información en la entidad TipoTransporte para el IDTipoTransporte " & Me.IDTipoTransporte.ToString
            End If
        End If
        'Libera memoria
        If Not DS Is Nothing Then
            DS.Dispose()
            DS = Nothing
        End If
        If Not DT Is Nothing Then
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest key in the table, converted with Val from the single value CampoDB
    ''' returns.
    ''' </summary>
    Private Function _Maximo() As Long
        ' Conexión con la base
        Dim DB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        strSQL = "SELECT Max(IDTipoTransporte) FROM TipoTransporte"

        Dim lMaximo As Long = Val(DB.CampoDB(strSQL))
        MyBase._Err = DB.Err
        MyBase._ErrorStr = DB.ErrorStr

        Return lMaximo
    End Function

    ''' <summary>
    ''' Maps a dropdown index to the field name used as CampoBusca. The enum order matches the list
    ''' built in ComboBusqueda, so index 4 gives "Peso". An index outside the cases returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoTransporte
                    Return "IDTipoTransporte"
                Case TipoBusqueda.IDClaseTipoTransporte
                    Return "IDClaseTipoTransporte"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
                Case TipoBusqueda.ClaseTipoTransporte
                    Return "ClaseTipoTransporte"
                Case TipoBusqueda.Peso
                    Return "Peso"
                Case TipoBusqueda.Largo
                    Return "Largo"
                Case TipoBusqueda.Ancho
                    Return "Ancho"
                Case TipoBusqueda.Alto
                    Return "Alto"
                Case TipoBusqueda.Volumen
                    Return "Volumen"
                Case TipoBusqueda.CostoMaximoCarga
                    Return "CostoMaximoCarga"
            End Select
        Else
            ' Alias mode offers only the key and the name, matching the two-item list in
            ' ComboBusqueda.
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoTransporte
                    Return "IDTipoTransporte"
                Case TipoBusquedaAlias.Nombre
                    Return "Nombre"
            End Select
        End If
    End Function

#Region "Xml"

    ''' <summary>
    ''' Writes one Categoria element with attributes codigo (the name) and IDTipo, and child
    ''' elements volumen and peso, from the current property values.
    ''' </summary>
    Private Sub _AgregaTipoTransporte(ByVal txtEscritura As System.Xml.XmlTextWriter)
        Try
            txtEscritura.WriteStartElement("Categoria")
            txtEscritura.WriteAttributeString("codigo", Nothing, CStr(Me.Nombre))
            txtEscritura.WriteAttributeString("IDTipo", Nothing, CStr(Me.IDTipoTransporte))
            txtEscritura.WriteStartElement("volumen")
            txtEscritura.WriteString(CStr(Volumen))
            txtEscritura.WriteEndElement()
            txtEscritura.WriteStartElement("peso")
            txtEscritura.WriteString(CStr(Me.Peso))
            txtEscritura.WriteEndElement()
            txtEscritura.WriteEndElement()

        Catch ex As Exception
            MyBase._Err = True
            MyBase._ErrorStr = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Copies row Contador into this instance's properties, with NULL weight or volume becoming 0,
    ''' and then writes it. The properties are overwritten, which is why _EscribeArchivo saves and
    ''' restores them. Only cast failures are caught here.
    ''' </summary>
    Private Sub _AsignaTipoTransporte(ByVal txtEscritura As System.Xml.XmlTextWriter, ByVal TablaDatos As DataTable, ByVal Contador As Integer)
        Try
            Me.IDTipoTransporte = TablaDatos.Rows(Contador)("IDTipoTransporte")
            Me.Nombre = TablaDatos.Rows(Contador)("Nombre")
            Me.Peso = IIf(TablaDatos.Rows(Contador).IsNull("Peso"), 0, TablaDatos.Rows(Contador)("Peso"))
            Me.Volumen = IIf(TablaDatos.Rows(Contador).IsNull("Volumen"), 0, TablaDatos.Rows(Contador)("Volumen"))

            _AgregaTipoTransporte(txtEscritura)
        Catch ex As InvalidCastException
            MyBase._Err = True
            MyBase._ErrorStr = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Writes a standalone XML declaration and opens the Unidades root, indented by one character
    ''' per level. _FinArchivo closes the root.
    ''' </summary>
    Private Sub _InicioArchivo(ByVal txtEscritura As System.Xml.XmlTextWriter)
        Try
            txtEscritura.Formatting = System.Xml.Formatting.Indented
            txtEscritura.Indentation = 1
            txtEscritura.WriteStartDocument(True)
            txtEscritura.WriteStartElement("Unidades")
        Catch ex As Exception
            MyBase._Err = True
            MyBase._ErrorStr = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Closes the Unidades root opened by _InicioArchivo.
    ''' </summary>
    Private Sub _FinArchivo(ByVal txtEscritura As System.Xml.XmlTextWriter)
        Try
            txtEscritura.WriteEndElement()
        Catch ex As Exception
            MyBase._Err = True
            MyBase._ErrorStr = ex.Message.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Regenerates the whole XML file from the table. The path joins two appSettings values with no
    ''' separator, so strRutaTipoTransporte must end with one. The writer replaces any existing file
    ''' at that path.
    ''' </summary>
    Private Sub _EscribeArchivo()
        Dim strRutaArchivoTarifas As String
        strRutaArchivoTarifas = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strRutaTipoTransporte").GetValue(0)
        Dim strNombreArchivoTarifas As String
        strNombreArchivoTarifas = System.Configuration.ConfigurationSettings.AppSettings.GetValues("strXmlTipoTransporte").GetValue(0)

        Dim txtEscritura As System.Xml.XmlTextWriter = Nothing
        Dim sEnc As New System.Text.UTF8Encoding
        Dim DS As DataSet = Nothing, DT As DataTable = Nothing

        Dim Contador As Integer = 0
        ' These values are saved because the loop overwrites the same four fields and the sort
        ' settings are changed below. The Finally block puts them back, so the caller's instance
        ' is left as it was.
        Dim lIDOriginal As Integer = _IDTipoTransporte
        Dim strNombreOriginal As String = _Nombre
        Dim dPesoOriginal As Double = _Peso
        Dim dVolumenOriginal As Double = _Volumen
        Dim strCampoOrdenaOriginal As String = Me.CampoOrdena
        Dim strTipoOrdenaOriginal As String = Me.TipoOrdena
        Try
            'Crear el archivo
            txtEscritura = New System.Xml.XmlTextWriter(strRutaArchivoTarifas & strNombreArchivoTarifas, System.Text.Encoding.UTF8)

            _InicioArchivo(txtEscritura)

            ' TipoOrdena applies only to the last column, and Peso sorts ascending by default, so
            ' both columns are ascending.
            Me.CampoOrdena = "Peso, Volumen"
            Me.TipoOrdena = "ASC"
            DS = _Selecciona()
            If Not Me.Err Then
                DT = DS.Tables(0)
                ' DR itself is not read. Contador follows its position, so _AsignaTipoTransporte
                ' reads the same row by index.
                For Each DR As DataRow In DT.Rows
                    _AsignaTipoTransporte(txtEscritura, DT, Contador)
                    ' Stops at the first row that fails, but the root element is still closed
                    ' below.
                    If Me.Err Then
                        Exit For
                    End If
                    Contador += 1
                Next
            End If

            ' Also runs when the select failed, which leaves a file with an empty Unidades root.
            _FinArchivo(txtEscritura)
        Catch ex As Exception
            MyBase._Err = True
            MyBase._ErrorStr = ex.Message.ToString
        Finally
            If Not txtEscritura Is Nothing Then
                txtEscritura.Close()
            End If
            ' The data is restored even after an exception, but _Err is not. An XML failure
            ' therefore leaves Err set after a database change that succeeded.
            _IDTipoTransporte = lIDOriginal
            _Nombre = strNombreOriginal
            _Peso = dPesoOriginal
            _Volumen = dVolumenOriginal
            Me.CampoOrdena = strCampoOrdenaOriginal
            Me.TipoOrdena = strTipoOrdenaOriginal
            'Libera memoria
            If Not DS Is Nothing Then
                DS.Dispose()
                DS = Nothing
            End If
            If Not DT Is Nothing Then
                DT.Dispose()
                DT = Nothing
            End If

        End Try

    End Sub

#End Region

#End Region

#Region "Metodos"

    ''' <summary>
    ''' The XML file is rewritten only if the insert reported no error. Modifica and Elimina follow
    ''' the same sequence.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()

        If Not _Err Then
            _EscribeArchivo()
        End If
    End Sub

    Public Sub Elimina()
        _Elimina()

        If Not _Err Then
            _EscribeArchivo()
        End If
    End Sub

    Public Sub Modifica()
        _Modifica()

        If Not _Err Then
            _EscribeArchivo()
        End If
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    ''' <summary>
    ''' Capacity lookup overload; see _CreaCadenaConsulta for how Peso and Volumen select the rows.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As TipoConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' The comma-separated order of these names must stay in step with TipoBusqueda and
    ''' TipoBusquedaAlias, because ComboSeleccion maps the selected index back through those enums.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDTipoTransporte" & _
                           ",Nombre" & _
                           ",IDClaseTipoTransporte" & _
                           ",ClaseTipoTransporte" & _
                           ",Peso" & _
                           ",Largo" & _
                           ",Ancho" & _
                           ",Alto" & _
                           ",Volumen" & _
                           ",CostoMaximoCarga", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoTransporte" & _
                            ",Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    ''' <summary>
    ''' Uses a new instance with no Comando, so the lookup runs outside any transaction. It returns
    ''' Nothing when the query fails or no row exists. A Long outside the Integer range raises an
    ''' overflow when it is assigned to IDTipoTransporte.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String
        Dim dataEntity As New TipoTransporte_Class
        dataEntity.IDTipoTransporte = _ID
        dataEntity.SeleccionaProceso()
        If Not dataEntity.Err Then
            Return dataEntity.Nombre
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the XML file on demand without changing the table.
    ''' </summary>
    Public Function EscribeArchivo()
        _EscribeArchivo()
    End Function

#End Region

#Region "Tipos"

    ''' <summary>
    ''' Member values 0 to 9 follow the same order as the non-alias list in ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoTransporte
        Nombre
        IDClaseTipoTransporte
        ClaseTipoTransporte
        Peso
        Largo
        Ancho
        Alto
        Volumen
        CostoMaximoCarga
    End Enum

    Private Enum TipoBusquedaAlias
        IDTipoTransporte
        Nombre
    End Enum

    ''' <summary>
    ''' Selects the capacity query built by _CreaCadenaConsulta: smallest type that fits, or all
    ''' types from largest down.
    ''' </summary>
    Public Enum TipoConsulta
        TipoUnidadCubicaje
        TipoUnidadMaxima
    End Enum

#End Region

End Class
