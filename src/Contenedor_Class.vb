''' <summary>
''' Maps rows of the Contenedor table to this object and back by building SQL text through
''' concatenation and running it through the late-bound object returned by TipoDB("strConnSQL").
''' Callers set the properties that act as keys or filters, then call a public wrapper (Agrega,
''' Modifica, Elimina, the Selecciona variants, CuentaPorCondicion), which hands off to the private
''' method of the same name with a leading underscore. After its call, each private method that
''' reaches the database copies Err and ErrorStr from the connection object into the inherited _Err
''' and _ErrorStr, so callers check those after each call. Once Comando is set, later calls run on
''' that command and so join the caller's transaction. Measurements of zero are written as NULL, and
''' NULLs read back become zero.
''' </summary>
Public Class Contenedor_Class : Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Passed unchanged as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion
    ''' is True. This class never creates it, commits it or disposes of it.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Stays False until the Comando setter runs. No member of this class sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Private _IDContenedor As String

    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoContenedor As Integer
    Private _Nombre As String
    Private _Tolerancia As Double
    Private _Peso As Double
    Private _Largo As Double
    Private _Ancho As Double
    Private _Alto As Double
    Private _Volumen As Double

    ''' <summary>
    ''' The three Nombre* fields are filled only by _SeleccionaProceso from the joined Bodega,
    ''' Compania and TipoContenedor rows. Before that call they stay Nothing.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoContenedor As String

    ''' <summary>
    ''' From here down, the fields are filters for the query builders only. Agrega and Modifica
    ''' never write them to Contenedor.
    ''' </summary>
    Private _IDConjunto As String
    Private _IDTipoTarea As Integer

    Private _IDDocumentoIngreso As String
    Private _IDDetalleIngreso As Integer
    Private _IDEstadoCalidad As String
    Private _IDProducto As String
    Private _IDUbicacion As Long
    Private _LoteInterno As String
    Private _LoteProveedor As String
    Private _LoteFabricante As String

    ''' <summary>
    ''' Chooses the single column that Modifica(TipoMod) updates, leaving the other columns as they
    ''' are.
    ''' </summary>
    Enum TipoModificacion
        TipoContenedor
        NombreContenedor
    End Enum

    ''' <summary>
    ''' Each value picks one SQL builder in _CreaCondicion. The number of the chosen value travels
    ''' through _Selecciona(Integer) before it is matched here again.
    ''' </summary>
    Enum OpcionConsulta
        SeleccionaTipoTareaConDetalle
        SeleccionaSinMovimientoPendiente
        SeleccionaBuscaPorLote
        SeleccionaPorUbicacion
        SeleccionaPorUbicacionContenedor
    End Enum

    ''' <summary>
    ''' Picks the count query built by _CreaCuentaCondicion. Only a count by primary key exists.
    ''' </summary>
    Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    ''' <summary>
    ''' Ordinals used by ComboSeleccion to turn a combo index into a field name, in the order
    ''' ComboBusqueda lists them.
    ''' </summary>
    Private Enum TipoBusqueda
        IDContenedor
        Nombre
        IDTipoContenedor
        TipoContenedor
        IDBodega
        Bodega
    End Enum

    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDContenedor() As String
        Get
            IDContenedor = _IDContenedor
        End Get
        Set(ByVal Value As String)
            _IDContenedor = Value
        End Set
    End Property


    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            IDCompania = _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTipoContenedor() As Integer
        Get
            IDTipoContenedor = _IDTipoContenedor
        End Get
        Set(ByVal Value As Integer)
            _IDTipoContenedor = Value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter and setter both round to nDECIMALES places with Math.Round. Its default rounds a
    ''' midpoint to the even digit, so at two places 2.125 becomes 2.12.
    ''' </summary>
    Public Property Tolerancia() As Double
        Get
            Tolerancia = Math.Round(_Tolerancia, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Tolerancia = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    ''' <summary>
    ''' Like Tolerancia, the measurement properties below round on both read and write. A value of 0
    ''' is stored as NULL by _Agrega and _Modifica.
    ''' </summary>
    Public Property Peso() As Double
        Get
            Peso = Math.Round(_Peso, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Peso = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property Largo() As Double
        Get
            Largo = Math.Round(_Largo, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Largo = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property Ancho() As Double
        Get
            Ancho = Math.Round(_Ancho, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Ancho = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property Alto() As Double
        Get
            Alto = Math.Round(_Alto, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Alto = Math.Round(Value, nDECIMALES)
        End Set
    End Property
    Public Property Volumen() As Double
        Get
            Volumen = Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, nDECIMALES)
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoContenedor() As String
        Get
            NombreTipoContenedor = _NombreTipoContenedor
        End Get
    End Property

    ''' <summary>
    ''' IDConjunto is a filter on Conjunto rows. An empty string or Nothing leaves the filter out of
    ''' the query builders.
    ''' </summary>
    Public Property IDConjunto() As String
        Get
            IDConjunto = _IDConjunto
        End Get
        Set(ByVal Value As String)
            _IDConjunto = Value
        End Set
    End Property


    Public Property IDTipoTarea() As Integer
        Get
            IDTipoTarea = _IDTipoTarea
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTarea = Value
        End Set
    End Property


    Public Property IDDocumentoIngreso() As String
        Get
            IDDocumentoIngreso = _IDDocumentoIngreso
        End Get
        Set(ByVal Value As String)
            _IDDocumentoIngreso = Value
        End Set
    End Property

    Public Property IDDetalleIngreso() As Integer
        Get
            IDDetalleIngreso = _IDDetalleIngreso
        End Get
        Set(ByVal Value As Integer)
            _IDDetalleIngreso = Value
        End Set
    End Property

    Public Property IDEstadoCalidad() As String
        Get
            IDEstadoCalidad = _IDEstadoCalidad
        End Get
        Set(ByVal Value As String)
            _IDEstadoCalidad = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            IDProducto = _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property IDUbicacion() As Long
        Get
            IDUbicacion = _IDUbicacion
        End Get
        Set(ByVal Value As Long)
            _IDUbicacion = Value
        End Set
    End Property

    Public Property LoteInterno() As String
        Get
            LoteInterno = _LoteInterno
        End Get
        Set(ByVal Value As String)
            _LoteInterno = Value
        End Set
    End Property

    Public Property LoteFabricante() As String
        Get
            LoteFabricante = _LoteFabricante
        End Get
        Set(ByVal Value As String)
            _LoteFabricante = Value
        End Set
    End Property

    Public Property LoteProveedor() As String
        Get
            LoteProveedor = _LoteProveedor
        End Get
        Set(ByVal Value As String)
            _LoteProveedor = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, so "Caja 'A'"
    ''' becomes "Caja ''A''". Nothing is returned as is, and concatenating it into the SQL gives an
    ''' empty literal.
    ''' </summary>
    Private Function _TextoSQL(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Valor
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns CampoOrdena and TipoOrdena from the base class into the text that follows ORDER BY.
    ''' Each comma-separated item is either kept as a column position or wrapped in brackets part by
    ''' part. Worked example: "Nombre, 2, dbo.Peso" with "desc" gives "[Nombre], 2, [dbo].[Peso]
    ''' DESC".
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim Campo As String = "" & CampoOrdena
        ' Any direction other than DESC, compared trimmed and case-insensitively, including an
        ' empty one, becomes ASC.
        Dim Tipo As String = IIf(String.Equals(("" & TipoOrdena).Trim(), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")

        ' A blank field list skips the bracketing and returns the blank text followed by the
        ' direction.
        If Campo.Trim() = "" Then Return Campo & " " & Tipo

        Dim Elementos As String() = Campo.Split(","c)
        For i As Integer = 0 To Elementos.Length - 1
            Dim Elemento As String = Elementos(i).Trim()
            Dim Posicion As Integer
            ' A plain integer such as "2" is kept as an ordinal column position and is not
            ' bracketed.
            If Not Integer.TryParse(Elemento, Posicion) Then
                Dim Partes As String() = Elemento.Split("."c)
                For j As Integer = 0 To Partes.Length - 1
                    Dim Parte As String = Partes(j).Trim()
                    ' An item that is already bracketed is unwrapped first, turning "]]" back into
                    ' "]", so "[a]]b]" becomes "a]b" and is not bracketed a second time.
                    If Parte.Length >= 2 AndAlso Parte.StartsWith("[") AndAlso Parte.EndsWith("]") Then
                        Parte = Parte.Substring(1, Parte.Length - 2).Replace("]]", "]")
                    End If
                    ' Doubling "]" keeps a closing bracket inside a name from ending the
                    ' identifier, so "a]b" becomes "[a]]b]".
                    Partes(j) = "[" & Parte.Replace("]", "]]") & "]"
                Next
                Elemento = String.Join(".", Partes)
            End If
            Elementos(i) = Elemento
        Next

        Return String.Join(", ", Elementos) & " " & Tipo
    End Function

    ''' <summary>
    ''' Inserts one Contenedor row from the current property values. IDContenedor and Nombre go in
    ''' as quoted text, the IDs as numbers, and each zero measurement as NULL.
    ''' </summary>
    Private Sub _Agrega()
        Dim cadInsert As String
        Dim cn As Object

        ' Each call gets a fresh connection object. Its Err and ErrorStr describe only the
        ' statement run here.
        cn = TipoDB("strConnSQL")

        cadInsert = "INSERT INTO Contenedor(IDContenedor, IDBodega, IDCompania, IDTipoContenedor,"
        cadInsert = cadInsert & " Nombre, Tolerancia, Peso, Largo, Ancho, Alto, Volumen)"
        ' Each measurement is read through its property, so it is already rounded. The zero test
        ' therefore compares the rounded value.
        cadInsert = cadInsert & " VALUES('" & _TextoSQL(IDContenedor) & "'," & _
                                            IDBodega.ToString & "," & _
                                            IDCompania.ToString & "," & _
                                            IDTipoContenedor.ToString & ",'" & _
                                            _TextoSQL(Nombre) & "'," & _
                                            IIf(Tolerancia = 0, "NULL", Tolerancia.ToString) & "," & _
                                            IIf(Peso = 0, "NULL", Peso.ToString) & "," & _
                                            IIf(Largo = 0, "NULL", Largo.ToString) & "," & _
                                            IIf(Ancho = 0, "NULL", Ancho.ToString) & "," & _
                                            IIf(Alto = 0, "NULL", Alto.ToString) & "," & _
                                            IIf(Volumen = 0, "NULL", Volumen.ToString) & ")"

        ' With a Comando the insert joins the caller's transaction. Without one, the connection
        ' object runs it by itself.
        If _EsTransaccion Then
            cn.EjecutaDB(cadInsert, Comando)
        Else
            cn.EjecutaDB(cadInsert)
        End If

        ' Copying these values replaces any earlier error state, so _Err reflects only this
        ' insert.
        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the row whose IDContenedor matches. No other property is read, and a key with no row
    ''' deletes nothing.
    ''' </summary>
    Private Sub _Elimina()
        Dim cadDelete As String
        Dim cn As Object

        cn = TipoDB("strConnSQL")

        cadDelete = "DELETE FROM Contenedor"
        cadDelete = cadDelete & " WHERE IDContenedor = '" & _TextoSQL(IDContenedor) & "'"

        If _EsTransaccion Then
            cn.EjecutaDB(cadDelete, Comando)
        Else
            cn.EjecutaDB(cadDelete)
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub

    ''' <summary>
    ''' Overwrites every non-key column of the row keyed by IDContenedor. Properties left at their
    ''' defaults write 0, empty text or NULL, so load the row with SeleccionaProceso first if only
    ''' some fields should change.
    ''' </summary>
    Private Sub _Modifica()
        Dim cadUpdate As String
        Dim cn As Object

        cn = TipoDB("strConnSQL")

        cadUpdate = "UPDATE Contenedor"
        cadUpdate = cadUpdate & " SET IDBodega       = " & IDBodega.ToString & ","
        cadUpdate = cadUpdate & " IDCompania         = " & IDCompania.ToString & ","
        cadUpdate = cadUpdate & " IDTipoContenedor   = " & IDTipoContenedor.ToString & ","
        cadUpdate = cadUpdate & " Nombre             = '" & _TextoSQL(Nombre) & "',"
        cadUpdate = cadUpdate & " Tolerancia         = " & IIf(Tolerancia = 0, "NULL", Tolerancia.ToString) & ","
        cadUpdate = cadUpdate & " Peso               = " & IIf(Peso = 0, "NULL", Peso.ToString) & ","
        cadUpdate = cadUpdate & " Largo              = " & IIf(Largo = 0, "NULL", Largo.ToString) & ","
        cadUpdate = cadUpdate & " Ancho              = " & IIf(Ancho = 0, "NULL", Ancho.ToString) & ","
        cadUpdate = cadUpdate & " Alto               = " & IIf(Alto = 0, "NULL", Alto.ToString) & ","
        cadUpdate = cadUpdate & " Volumen            = " & IIf(Volumen = 0, "NULL", Volumen.ToString)

        ' The key itself is never changed here. It selects the row only.
        cadUpdate = cadUpdate & " WHERE IDContenedor = '" & _TextoSQL(IDContenedor) & "'"


        If _EsTransaccion Then
            cn.EjecutaDB(cadUpdate, Comando)
        Else
            cn.EjecutaDB(cadUpdate)
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub

    ''' <summary>
    ''' Builds an UPDATE that sets only the column chosen by TipoMod, keyed by IDContenedor. For
    ''' example, NombreContenedor with Nombre "Caja" and IDContenedor "C1" gives UPDATE Contenedor
    ''' SET  Nombre = 'Caja' WHERE IDContenedor = 'C1'.
    ''' </summary>
    Private Function _CreaCadenaModificacion(ByVal TipoMod As TipoModificacion) As String
        Dim cadUpdate As String

        cadUpdate = "UPDATE Contenedor SET "

        Select Case TipoMod
            Case TipoModificacion.TipoContenedor
                cadUpdate = cadUpdate & " IDTipoContenedor = " & IDTipoContenedor.ToString

            Case TipoModificacion.NombreContenedor
                cadUpdate = cadUpdate & " Nombre = '" & _TextoSQL(Nombre) & "'"
        End Select

        cadUpdate = cadUpdate & " WHERE IDContenedor = '" & _TextoSQL(IDContenedor) & "'"

        Return cadUpdate

    End Function

    ''' <summary>
    ''' Runs the single-column update from _CreaCadenaModificacion and records the error state the
    ''' same way as the full _Modifica.
    ''' </summary>
    Private Sub _Modifica(ByVal TipoMod As TipoModificacion)
        Dim cadUpdate As String
        Dim cn As Object

        cn = TipoDB("strConnSQL")

        cadUpdate = _CreaCadenaModificacion(TipoMod)

        If _EsTransaccion Then
            cn.EjecutaDB(cadUpdate, Comando)
        Else
            cn.EjecutaDB(cadUpdate)
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr
    End Sub

    ''' <summary>
    ''' Returns every container joined to its Bodega, Compania and TipoContenedor names, in a table
    ''' named "Contenedor". The comma joins drop any container without a matching row in one of
    ''' those three tables.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim cadSelect As String
        Dim cn As Object
        Dim ds As DataSet

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & " C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        cadSelect = cadSelect & " FROM Contenedor C, Bodega B, Compania Cia, TipoContenedor TC"
        cadSelect = cadSelect & " WHERE C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & " AND C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & " AND C.IDTipoContenedor = TC.IDTipoContenedor"
        ' The order comes entirely from CampoOrdena and TipoOrdena, with no default column.
        cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()

        If _EsTransaccion Then
            ds = cn.SeleccionaDB(cadSelect, "Contenedor", Comando)
        Else
            ds = cn.SeleccionaDB(cadSelect, "Contenedor")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Lists the distinct containers that have a Conjunto row in the location given by IDUbicacion,
    ''' along with that location. IDBodega and IDCompania narrow the list only when they are not
    ''' zero.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorUbicacion() As String
        Dim cadSelect As String
        Dim cn As Object

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT Distinct C.IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & "  C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & "  Tolerancia, C.Peso, Largo, Ancho, Alto, Volumen, cto.IDUbicacion"
        cadSelect = cadSelect & " FROM Contenedor C  "
        cadSelect = cadSelect & "   INNER JOIN Bodega B (NOLOCK) ON  C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & "   INNER JOIN Compania Cia (NOLOCK) ON  C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & "   INNER JOIN Conjunto Cto (NOLOCK) ON C.IDContenedor=Cto.IDContenedor  "
        cadSelect = cadSelect & "   INNER JOIN TipoContenedor TC (NOLOCK) ON  C.IDTipoContenedor = TC.IDTipoContenedor"
        ' These conditions are appended to the ON clause of the last INNER JOIN. Since all the
        ' joins are inner, they filter the result as a WHERE clause would.
        If Me.IDBodega <> 0 Then
            cadSelect = cadSelect & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            cadSelect = cadSelect & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If
        ' The location is always applied, so leaving IDUbicacion at 0 matches only rows whose
        ' IDUbicacion is 0.
        cadSelect = cadSelect & "   AND Cto.IDUbicacion=" & Me.IDUbicacion

        Return cadSelect
    End Function

    ''' <summary>
    ''' Works like _CreaCadenaSeleccionaPorUbicacion, except that each filter, including location
    ''' and container, is added only when set. With nothing set it returns every container that has
    ''' at least one Conjunto row.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaPorUbicacionContenedor() As String
        Dim cadSelect As String
        Dim cn As Object

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT Distinct C.IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & "  C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & "  Tolerancia, C.Peso, Largo, Ancho, Alto, Volumen, cto.IDUbicacion"
        cadSelect = cadSelect & " FROM Contenedor C  "
        cadSelect = cadSelect & "   INNER JOIN Bodega B (NOLOCK) ON  C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & "   INNER JOIN Compania Cia (NOLOCK) ON  C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & "   INNER JOIN Conjunto Cto (NOLOCK) ON C.IDContenedor=Cto.IDContenedor  "
        cadSelect = cadSelect & "   INNER JOIN TipoContenedor TC (NOLOCK) ON  C.IDTipoContenedor = TC.IDTipoContenedor"
        If Me.IDBodega <> 0 Then
            cadSelect = cadSelect & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            cadSelect = cadSelect & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If
        ' When a String is compared with Nothing, VB treats Nothing as "", so both an empty string
        ' and Nothing leave this filter out.
        If Me.IDContenedor <> Nothing Then
            cadSelect = cadSelect & " AND C.IDContenedor = '" & _TextoSQL(Me.IDContenedor) & "'"
        End If
        If Me.IDUbicacion <> 0 Then
            cadSelect = cadSelect & " AND Cto.IDUbicacion=" & Me.IDUbicacion
        End If

        Return cadSelect
    End Function

    ''' <summary>
    ''' Lists containers whose Conjunto rows have a ConjuntoTarea of the task type in IDTipoTarea,
    ''' with the location coordinates. The other properties narrow the list only when set. cadOuter
    ''' is accepted but not used in the text.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaTipoTareaConDetalle(ByVal cadOuter As String) As String
        Dim cadSelect As String

        cadSelect = "SELECT DISTINCT  Con.IDContenedor, Con.IDBodega, Con.IDCompania, Con.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, Con.Nombre, Con.Tolerancia, Con.Peso, "
        cadSelect = cadSelect & " Con.Largo, Con.Ancho, Con.Alto, Con.Volumen, C.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY"
        cadSelect = cadSelect & " FROM Contenedor AS Con INNER JOIN"
        cadSelect = cadSelect & " TipoContenedor AS TC ON Con.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        cadSelect = cadSelect & " Conjunto AS C ON Con.IDContenedor = C.IDContenedor INNER JOIN"
        cadSelect = cadSelect & " ConjuntoTarea AS CT ON C.IDConjunto = CT.IDConjunto INNER JOIN"
        ' The inner join to Producto keeps only Conjunto rows whose company and product exist in
        ' Producto.
        cadSelect = cadSelect & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto LEFT OUTER JOIN"
        ' The outer join keeps rows whose location has no Ubicacion match, with the U columns
        ' returned as NULL.
        cadSelect = cadSelect & " Ubicacion AS U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion"
        ' The task type is always applied, so an IDTipoTarea of 0 matches only tasks of type 0.
        cadSelect = cadSelect & " WHERE CT.IDTipoTarea = " & Me.IDTipoTarea.ToString

        If Me.IDContenedor <> Nothing Then
            cadSelect = cadSelect & " AND Con.IDContenedor = '" & _TextoSQL(Me.IDContenedor) & "'"
        End If
        If Me.IDConjunto <> Nothing Then
            cadSelect = cadSelect & " AND C.IDConjunto = '" & _TextoSQL(Me.IDConjunto) & "'"
        End If

        ' For a numeric property, <> Nothing means "not zero", so a filter value of 0 cannot be
        ' searched for here.
        If Me.IDBodega <> Nothing Then
            cadSelect = cadSelect & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> Nothing Then
            cadSelect = cadSelect & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDDocumentoIngreso <> Nothing Then
            cadSelect = cadSelect & " AND C.IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"
        End If
        If Me.IDDetalleIngreso <> Nothing Then
            cadSelect = cadSelect & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If
        If Me.IDProducto <> Nothing Then
            cadSelect = cadSelect & " AND C.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        End If

        If Me.IDUbicacion <> Nothing Then
            cadSelect = cadSelect & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            cadSelect = cadSelect & " AND C.IDEstadoCalidad = '" & _TextoSQL(Me.IDEstadoCalidad) & "'"
        End If
        If Me.LoteInterno <> Nothing Then
            cadSelect = cadSelect & " AND C.LoteInterno = '" & _TextoSQL(Me.LoteInterno) & "'"
        End If

        ' If either CampoOrdena or TipoOrdena is empty, the order falls back to the container ID
        ' instead of going through _ClausulaOrden.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSelect = cadSelect & " ORDER BY Con.IDContenedor"
        Else
            cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()
        End If
        Return cadSelect

    End Function

    ''' <summary>
    ''' Lists containers whose Conjunto has no ConjuntoTarea with an IDTipoTarea other than 5. A
    ''' Conjunto with no tasks, or with tasks of type 5 only, passes. The optional filters match
    ''' those in _CreaCadenaSeleccionaTipoTareaConDetalle.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaSinMovimientoPendiente(ByVal cadOuter As String) As String
        Dim cadSelect As String

        cadSelect = "SELECT DISTINCT Con.IDContenedor, Con.IDBodega, Con.IDCompania, Con.IDTipoContenedor, TC.Nombre AS NombreTipoContenedor, Con.Nombre, Con.Tolerancia, Con.Peso, "
        cadSelect = cadSelect & " Con.Largo, Con.Ancho, Con.Alto, Con.Volumen, C.IDUbicacion, U.IDSector, U.IDPasillo, U.IDLado, U.PosX, U.PosY"
        cadSelect = cadSelect & " FROM Contenedor AS Con INNER JOIN"
        cadSelect = cadSelect & " TipoContenedor AS TC ON Con.IDTipoContenedor = TC.IDTipoContenedor INNER JOIN"
        cadSelect = cadSelect & " Conjunto AS C ON Con.IDContenedor = C.IDContenedor INNER JOIN"
        cadSelect = cadSelect & " Producto AS P ON C.IDCompania = P.IDCompania AND C.IDProducto = P.IDProducto LEFT OUTER JOIN"
        cadSelect = cadSelect & " Ubicacion AS U ON C.IDBodega = U.IDBodega AND C.IDUbicacion = U.IDUbicacion"
        ' NOT IN tests the container's IDConjunto against every IDConjunto the subquery returns
        ' for task types other than 5.
        cadSelect = cadSelect & " WHERE C.IDConjunto NOT IN (SELECT IDConjunto FROM ConjuntoTarea"
        cadSelect = cadSelect & " WHERE IDTipoTarea <> 5)"

        If Me.IDContenedor <> Nothing Then
            cadSelect = cadSelect & " AND Con.IDContenedor = '" & _TextoSQL(Me.IDContenedor) & "'"
        End If

        If Me.IDConjunto <> Nothing Then
            cadSelect = cadSelect & " AND C.IDConjunto = '" & _TextoSQL(Me.IDConjunto) & "'"
        End If

        If Me.IDBodega <> Nothing Then
            cadSelect = cadSelect & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> Nothing Then
            cadSelect = cadSelect & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDDocumentoIngreso <> Nothing Then
            cadSelect = cadSelect & " AND C.IDDocumentoIngreso = '" & _TextoSQL(Me.IDDocumentoIngreso) & "'"
        End If
        If Me.IDDetalleIngreso <> Nothing Then
            cadSelect = cadSelect & " AND C.IDDetalleIngreso = " & Me.IDDetalleIngreso.ToString
        End If
        If Me.IDProducto <> Nothing Then
            cadSelect = cadSelect & " AND C.IDProducto = '" & _TextoSQL(Me.IDProducto) & "'"
        End If

        If Me.IDUbicacion <> Nothing Then
            cadSelect = cadSelect & " AND C.IDUbicacion = " & Me.IDUbicacion.ToString
        End If

        If Me.IDEstadoCalidad <> Nothing Then
            cadSelect = cadSelect & " AND C.IDEstadoCalidad = '" & _TextoSQL(Me.IDEstadoCalidad) & "'"
        End If
        If Me.LoteInterno <> Nothing Then
            cadSelect = cadSelect & " AND C.LoteInterno = '" & _TextoSQL(Me.LoteInterno) & "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSelect = cadSelect & " ORDER BY Con.IDContenedor"
        Else
            cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()
        End If
        Return cadSelect

    End Function

    ''' <summary>
    ''' Finds containers through their Conjunto lots. IDContenedor matches anywhere in the ID, while
    ''' IDConjunto, LoteFabricante and LoteProveedor must match exactly. Each filter applies only
    ''' when set.
    ''' </summary>
    Private Function _CreaCadenaSeleccionaBuscaPorLote(ByVal cadOuter As String) As String
        Dim cadSelect As String

        cadSelect = "SELECT DISTINCT C.IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & "   C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & "   Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        ' A container can have many Conjunto rows, so DISTINCT in the SELECT returns each
        ' container once.
        cadSelect = cadSelect & " FROM Contenedor C, Bodega B, Compania Cia, TipoContenedor TC,Conjunto CT"
        cadSelect = cadSelect & "   WHERE C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & "   AND C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & "   AND C.IDTipoContenedor = TC.IDTipoContenedor"
        cadSelect = cadSelect & "   AND C.IDContenedor=CT.IDcontenedor"

        If Me.IDBodega <> Nothing Then
            cadSelect = cadSelect & " AND C.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> Nothing Then
            cadSelect = cadSelect & " AND C.IDCompania = " & Me.IDCompania.ToString
        End If
        If Me.IDContenedor <> Nothing Then
            ' The value is wrapped in % on both sides, so "12" matches "A12B" as well as "12".
            cadSelect = cadSelect & " AND C.IDContenedor Like '%" & _TextoSQL(Me.IDContenedor) & "%'"
        End If
        If Me.IDConjunto <> Nothing Then
            cadSelect = cadSelect & " AND Ct.IDConjunto = '" & _TextoSQL(Me.IDConjunto) & "'"
        End If
        If Me.LoteFabricante <> Nothing Then
            cadSelect = cadSelect & " AND Ct.LoteFabricante ='" & _TextoSQL(Me.LoteFabricante) & "'"
        End If
        If Me.LoteProveedor <> Nothing Then
            cadSelect = cadSelect & " AND Ct.LoteProveedor = '" & _TextoSQL(Me.LoteProveedor) & "'"
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSelect = cadSelect & " ORDER BY C.IDContenedor"
        Else
            cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()
        End If
        Return cadSelect

    End Function

    ''' <summary>
    ''' Returns the SQL built for the chosen query option. An option not listed returns Nothing.
    ''' </summary>
    Private Function _CreaCondicion(ByVal OpcionConsulta As OpcionConsulta, ByVal cadOuter As String) As String


        Select Case OpcionConsulta
            Case OpcionConsulta.SeleccionaTipoTareaConDetalle
                Return _CreaCadenaSeleccionaTipoTareaConDetalle(cadOuter)
            Case OpcionConsulta.SeleccionaSinMovimientoPendiente
                Return _CreaCadenaSeleccionaSinMovimientoPendiente(cadOuter)
            Case OpcionConsulta.SeleccionaBuscaPorLote
                Return _CreaCadenaSeleccionaBuscaPorLote(cadOuter)
            Case OpcionConsulta.SeleccionaPorUbicacion
                Return _CreaCadenaSeleccionaPorUbicacion()
            Case OpcionConsulta.SeleccionaPorUbicacionContenedor
                Return _CreaCadenaSeleccionaPorUbicacionContenedor()
        End Select

    End Function

    ''' <summary>
    ''' Runs the query chosen by OpcionConsulta. The Integer argument is converted back to the enum
    ''' when it reaches _CreaCondicion. The result comes back in a table named "Contenedor".
    ''' </summary>
    Private Function _Selecciona(ByVal OpcionConsulta As Integer) As DataSet


        Dim cadSelect As String
        Dim cn As Object
        Dim ds As DataSet

        cn = TipoDB("strConnSQL")

        Dim cadOuter As String
        ' CadenaOuter comes from the base class. It is only passed through to the builders.
        cadOuter = CadenaOuter()

        cadSelect = _CreaCondicion(OpcionConsulta, cadOuter)

        If _EsTransaccion Then
            ds = cn.SeleccionaDB(cadSelect, "Contenedor", Comando)
        Else
            ds = cn.SeleccionaDB(cadSelect, "Contenedor")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Fetches the single container whose IDContenedor matches, with its joined names. The result
    ''' is an empty table when the key does not exist or a related row is missing.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim cadSelect As String
        Dim cn As Object
        Dim ds As DataSet

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & " C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        cadSelect = cadSelect & " FROM Contenedor C, Bodega B, Compania Cia, TipoContenedor TC"
        cadSelect = cadSelect & " WHERE IDContenedor = '" & _TextoSQL(IDContenedor.ToString) & "'"
        cadSelect = cadSelect & " AND C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & " AND C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & " AND C.IDTipoContenedor = TC.IDTipoContenedor"

        If _EsTransaccion Then
            ds = cn.SeleccionaDB(cadSelect, "Contenedor", Comando)
        Else
            ds = cn.SeleccionaDB(cadSelect, "Contenedor")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        Return ds

    End Function

    ''' <summary>
    ''' Loads the row found by _SeleccionaLlave into this instance, including the read-only name
    ''' fields. An empty result is reported through _Err and _ErrorStr and changes no property.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet
        Dim dt As DataTable

        ds = _SeleccionaLlave()

        ' When the query fails, the DataSet is not read and dt stays Nothing for the cleanup
        ' below.
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' The column values reach the typed properties through implicit late-bound
                ' conversion, so a column type the property cannot hold raises an exception.
                IDContenedor = dt.Rows(0).Item("IDContenedor")
                IDBodega = dt.Rows(0).Item("IDBodega")
                _NombreBodega = dt.Rows(0).Item("NombreBodega")
                IDCompania = dt.Rows(0).Item("IDCompania")
                _NombreCompania = dt.Rows(0).Item("NombreCompania")
                IDTipoContenedor = dt.Rows(0).Item("IDTipoContenedor")
                _NombreTipoContenedor = dt.Rows(0).Item("NombreTipoContenedor")
                _Nombre = dt.Rows(0).Item("Nombre")
                ' A NULL measurement becomes Nothing, which the Double setter stores as 0. This
                ' mirrors the NULL that _Agrega and _Modifica write for 0.
                Tolerancia = IIf(dt.Rows(0).IsNull("Tolerancia"), Nothing, dt.Rows(0).Item("Tolerancia"))
                Peso = IIf(dt.Rows(0).IsNull("Peso"), Nothing, dt.Rows(0).Item("Peso"))
                Largo = IIf(dt.Rows(0).IsNull("Largo"), Nothing, dt.Rows(0).Item("Largo"))
                Ancho = IIf(dt.Rows(0).IsNull("Ancho"), Nothing, dt.Rows(0).Item("Ancho"))
                Alto = IIf(dt.Rows(0).IsNull("Alto"), Nothing, dt.Rows(0).Item("Alto"))
                Volumen = IIf(dt.Rows(0).IsNull("Volumen"), Nothing, dt.Rows(0).Item("Volumen"))
            Else
                ' A missing row is reported the same way as a database error, so callers need to
                ' check only _Err.
                _Err = True
                _ErrorStr = "Falta información en la entidad Contenedor " &
                            "para el IDContenedor " & IDContenedor
            End If
        End If

        ' Both objects are released whether or not the load succeeded.
        If Not ds Is Nothing Then ds.Dispose() : ds = Nothing
        If Not dt Is Nothing Then dt.Dispose() : dt = Nothing
    End Sub

    ''' <summary>
    ''' Runs a prefix search on the field named in CampoBusca, using ValorBusca as the text. For
    ''' example, CampoBusca "Nombre" with ValorBusca "Caj" matches "Caja" and "Cajón". A CampoBusca
    ''' not listed here, such as "Bodega", adds no filter and returns every container.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet
        Dim cadSelect As String
        Dim cn As Object
        Dim ds As DataSet

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & " C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        cadSelect = cadSelect & " FROM Contenedor C, Bodega B, Compania Cia, TipoContenedor TC"
        cadSelect = cadSelect & " WHERE C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & " AND C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & " AND C.IDTipoContenedor = TC.IDTipoContenedor"

        Select Case CampoBusca
            Case "IDContenedor"
                cadSelect = cadSelect & " AND IDContenedor LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "Nombre"
                cadSelect = cadSelect & " AND C.Nombre LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "IDBodega"
                ' The numeric IDBodega is matched with LIKE, so "1" also matches bodegas 10, 11
                ' and 100.
                cadSelect = cadSelect & " AND B.IDBodega LIKE '" & _TextoSQL(ValorBusca) & "%'"
            Case "IDTipoContenedor"
                ' Val reads the leading number of the text, so "12abc" searches type 12 and "abc"
                ' searches type 0.
                cadSelect = cadSelect & " AND C.IDTipoContenedor = " & Val(ValorBusca)
            Case "TipoContenedor"
                cadSelect = cadSelect & " AND TC.Nombre LIKE '" & _TextoSQL(ValorBusca) & "%'"
        End Select

        cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()

        If _EsTransaccion Then
            ds = cn.SeleccionaDB(cadSelect, "Contenedor", Comando)
        Else
            ds = cn.SeleccionaDB(cadSelect, "Contenedor")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Combines the filters that are set: a substring match on IDContenedor and exact matches on
    ''' IDBodega, IDCompania and IDTipoContenedor. Numeric filters left at 0 and an empty
    ''' IDContenedor are skipped.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cadSelect As String
        Dim cn As Object
        Dim ds As DataSet

        cn = TipoDB("strConnSQL")

        cadSelect = "SELECT IDContenedor, C.IDBodega, B.Nombre NombreBodega, C.IDCompania, Cia.Nombre NombreCompania,"
        cadSelect = cadSelect & " C.IDTipoContenedor, TC.Nombre NombreTipoContenedor, C.Nombre,"
        cadSelect = cadSelect & " Tolerancia, Peso, Largo, Ancho, Alto, Volumen"
        cadSelect = cadSelect & " FROM Contenedor C, Bodega B, Compania Cia, TipoContenedor TC"
        cadSelect = cadSelect & " WHERE C.IDBodega = B.IDBodega"
        cadSelect = cadSelect & " AND C.IDCompania = Cia.IDCompania"
        cadSelect = cadSelect & " AND C.IDTipoContenedor = TC.IDTipoContenedor"

        If IDContenedor <> Nothing Then
            cadSelect = cadSelect & " AND IDContenedor like '%" & _TextoSQL(IDContenedor) & "%'"
        End If
        If IDBodega <> Nothing Then
            cadSelect = cadSelect & " AND C.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> Nothing Then
            cadSelect = cadSelect & " AND C.IDCompania = " & IDCompania.ToString
        End If
        If IDTipoContenedor <> Nothing Then
            cadSelect = cadSelect & " AND C.IDTipoContenedor = " & IDTipoContenedor.ToString
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            cadSelect = cadSelect & " ORDER BY IDContenedor"
        Else
            cadSelect = cadSelect & " ORDER BY " & _ClausulaOrden()
        End If

        If _EsTransaccion Then
            ds = cn.SeleccionaDB(cadSelect, "Contenedor", Comando)
        Else
            ds = cn.SeleccionaDB(cadSelect, "Contenedor")
        End If

        _Err = cn.Err
        _ErrorStr = cn.ErrorStr

        Return ds
    End Function

    ''' <summary>
    ''' Fills the search combo with four field names in the same order as TipoBusqueda, so the
    ''' selected index can be turned back into a field name with ComboSeleccion.
    ''' </summary>
    Overloads Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDContenedor, Nombre, IDTipoContenedor, TipoContenedor", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Maps a TipoBusqueda ordinal to its field name, counting from IDContenedor = 0 to
    ''' Bodega = 5. Any value outside the list returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Select Case Seleccion
            Case TipoBusqueda.IDContenedor
                Return "IDContenedor"
            Case TipoBusqueda.Nombre
                Return "Nombre"
            Case TipoBusqueda.IDBodega
                Return "IDBodega"
            Case TipoBusqueda.Bodega
                Return "Bodega"
            Case TipoBusqueda.IDTipoContenedor
                Return "IDTipoContenedor"
            Case TipoBusqueda.TipoContenedor
                Return "TipoContenedor"
        End Select

    End Function

    ''' <summary>
    ''' Builds the count query for the chosen option. An option not listed returns Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String


        Select Case OpcionCuenta
            Case OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " FROM Contenedor"
                _CreaCuentaCondicion = _CreaCuentaCondicion & " WHERE IDContenedor = '" & _TextoSQL(Me.IDContenedor) & "'"
        End Select

    End Function

    ''' <summary>
    ''' Returns how many rows match the count query, as a Double. A failed query returns 0 and sets
    ''' _Err and _ErrorStr. A successful one leaves them as they were.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double


        Dim ds As DataSet
        Dim dt As DataTable
        Dim cn As Object
        Dim cadSelect As String
        Dim CuentaRegistros As Integer = 0

        cn = TipoDB("strConnSQL")

        ' Appending to the unassigned String works because VB concatenation treats Nothing as "".
        cadSelect += _CreaCuentaCondicion(OpcionCuenta)

        ' This query is always run without Comando, even when _EsTransaccion is True.
        ds = cn.SeleccionaDB(cadSelect, "Contenedor")

        If Not cn.err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                ' A NULL count becomes Nothing, which is stored as 0 in the Integer.
                CuentaRegistros = IIf(dt.Rows(0).IsNull("nRegistros"), Nothing, dt.Rows(0).Item("nRegistros"))
            End If
        Else
            _Err = cn.Err
            _ErrorStr = cn.ErrorStr
        End If

        If Not ds Is Nothing Then ds.Dispose() : ds = Nothing
        If Not dt Is Nothing Then dt.Dispose() : dt = Nothing

        Return CuentaRegistros

    End Function

    ''' <summary>
    ''' IDContenedor, the three foreign keys and Nombre should be set before calling.
    ''' </summary>
    Public Sub Agrega()
        _Agrega()
    End Sub

    ''' <summary>
    ''' Needs only IDContenedor.
    ''' </summary>
    Public Sub Elimina()
        _Elimina()
    End Sub

    ''' <summary>
    ''' Writes every column, so each property should hold its intended value.
    ''' </summary>
    Public Sub Modifica()
        _Modifica()
    End Sub

    ''' <summary>
    ''' Writes only the column chosen by TipoMod.
    ''' </summary>
    Public Sub Modifica(ByVal TipoMod As TipoModificacion)
        _Modifica(TipoMod)
    End Sub

    Public Function Selecciona() As DataSet
        Return _Selecciona()
    End Function

    ''' <summary>
    ''' Set the filter properties the chosen option reads before calling.
    ''' </summary>
    Public Function Selecciona(ByVal OpcionConsulta As OpcionConsulta) As DataSet
        Return _Selecciona(OpcionConsulta)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    ''' <summary>
    ''' After the call, check _Err before reading the properties. On a miss they keep their earlier
    ''' values.
    ''' </summary>
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' With CuentaPorLlave, 0 means no row has the current IDContenedor.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
