' Carries one product's fields and writes them to the Producto table in SQL Server by building
' INSERT, UPDATE and DELETE statements as text. The public Agrega, Modifica and Elimina each hand
' off to a private worker (_Agrega, _Modifica, _Elimina). The worker concatenates the current
' property values into SQL, runs it through a new DBNew_ClassWS, and copies that object's Err and
' ErrorStr into this instance. Every statement and existence check is keyed on IDCompania plus
' IDProducto, so both must be set before any method is called. Agrega and Modifica turn the
' outcome into a status string whose leading code the caller reads.
Imports System.Data.SqlClient
Imports System.Data.dataview
Imports System.Globalization

''' <summary>
''' An instance handles one operation at a time: every worker call overwrites Err and ErrorStr, so
''' read them before the next call.
''' </summary>
Public Class ProductoImportacion_ClassWS


#Region " Propiedades "


    ''' <summary>
    ''' Company key. It always goes through SqlNumero, so a numeric text such as "10" is written
    ''' unquoted and anything else is written as a quoted string.
    ''' </summary>
    Private _IDCompania As String
    Public Property IDCompania() As String
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As String)
            _IDCompania = Value
        End Set
    End Property


    ''' <summary>
    ''' Product key, used with IDCompania in every WHERE clause and lookup. It is always written as
    ''' a quoted literal, with single quotes doubled by SqlTexto.
    ''' </summary>
    Private _IDProducto As String
    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' Zero, the default for a new instance, counts as unset: the INSERT and UPDATE then write
    ''' modIDTipoProducto instead of this value.
    ''' </summary>
    Private _IDTipoProducto As Integer
    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing and an empty string both count as unset, because Visual Basic's String = Nothing
    ''' comparison is true for both; the statements then write modIDDivisionProducto. Any other
    ''' value goes through SqlNumero.
    ''' </summary>
    Private _IDDivisionProducto As String
    Public Property IDDivisionProducto() As String
        Get
            Return _IDDivisionProducto
        End Get
        Set(ByVal Value As String)
            _IDDivisionProducto = Value
        End Set
    End Property

    Private _IDGrupoProducto As String
    Public Property IDGrupoProducto() As String
        Get
            Return _IDGrupoProducto
        End Get
        Set(ByVal Value As String)
            _IDGrupoProducto = Value
        End Set
    End Property

    Private _IDFamiliaProducto As String
    Public Property IDFamiliaProducto() As String
        Get
            Return _IDFamiliaProducto
        End Get
        Set(ByVal Value As String)
            _IDFamiliaProducto = Value
        End Set
    End Property

    ''' <summary>
    ''' Same zero-means-unset rule as IDTipoProducto, falling back to modIDLineaVenta.
    ''' </summary>
    Private _IDLineaVenta As Integer
    Public Property IDLineaVenta() As Integer
        Get
            Return _IDLineaVenta
        End Get
        Set(ByVal Value As Integer)
            _IDLineaVenta = Value
        End Set
    End Property

    Private _IDUnidadProducto As String
    Public Property IDUnidadProducto() As String
        Get
            Return _IDUnidadProducto
        End Get
        Set(ByVal Value As String)
            _IDUnidadProducto = Value
        End Set
    End Property

    Private _IDDefinicionAlmacenaje As Integer
    Public Property IDDefinicionAlmacenaje() As Integer
        Get
            Return _IDDefinicionAlmacenaje
        End Get
        Set(ByVal Value As Integer)
            _IDDefinicionAlmacenaje = Value
        End Set
    End Property

    Private _IDCaducidad As Integer
    Public Property IDCaducidad() As Integer
        Get
            Return _IDCaducidad
        End Get
        Set(ByVal Value As Integer)
            _IDCaducidad = Value
        End Set
    End Property


    Private _IDRotacionABC As Integer
    Public Property IDRotacionABC() As Integer
        Get
            Return _IDRotacionABC
        End Get
        Set(ByVal Value As Integer)
            _IDRotacionABC = Value
        End Set
    End Property

    Private _IDUnidadCubicacion As Integer
    Public Property IDUnidadCubicacion() As Integer
        Get
            Return _IDUnidadCubicacion
        End Get
        Set(ByVal Value As Integer)
            _IDUnidadCubicacion = Value
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal Value As String)
            _Nombre = Value
        End Set
    End Property

    ''' <summary>
    ''' Rounded to two decimals both when set and when read, with Math.Round's default
    ''' round-half-to-even: 2.125 becomes 2.12 and 2.375 becomes 2.38. The other measure and cost
    ''' properties below follow the same rule.
    ''' </summary>
    Private _Peso As Double
    Public Property Peso() As Double
        Get
            Return Math.Round(_Peso, 2)
        End Get
        Set(ByVal Value As Double)
            _Peso = Math.Round(Value, 2)
        End Set
    End Property

    Private _Largo As Double
    Public Property Largo() As Double
        Get
            Return Math.Round(_Largo, 2)
        End Get
        Set(ByVal Value As Double)
            _Largo = Math.Round(Value, 2)
        End Set
    End Property

    Private _Ancho As Double
    Public Property Ancho() As Double
        Get
            Return Math.Round(_Ancho, 2)
        End Get
        Set(ByVal Value As Double)
            _Ancho = Math.Round(Value, 2)
        End Set
    End Property

    Private _Alto As Double
    Public Property Alto() As Double
        Get
            Return Math.Round(_Alto, 2)
        End Get
        Set(ByVal Value As Double)
            _Alto = Math.Round(Value, 2)
        End Set
    End Property

    Private _Volumen As Double
    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, 2)
        End Get
        Set(ByVal Value As Double)
            _Volumen = Math.Round(Value, 2)
        End Set
    End Property

    Private _CostoUnitario As Double
    Public Property CostoUnitario() As Double
        Get
            Return Math.Round(_CostoUnitario, 2)
        End Get
        Set(ByVal Value As Double)
            _CostoUnitario = Math.Round(Value, 2)
        End Set
    End Property

    Private _CostoAlmacen As Double
    Public Property CostoAlmacen() As Double
        Get
            Return Math.Round(_CostoAlmacen, 2)
        End Get
        Set(ByVal Value As Double)
            _CostoAlmacen = Math.Round(Value, 2)
        End Set
    End Property

    Private _PesoPieza As Double
    Public Property PesoPieza() As Double
        Get
            Return Math.Round(_PesoPieza, 2)
        End Get
        Set(ByVal Value As Double)
            _PesoPieza = Math.Round(Value, 2)
        End Set
    End Property

    Private _LargoPieza As Double
    Public Property LargoPieza() As Double
        Get
            Return Math.Round(_LargoPieza, 2)
        End Get
        Set(ByVal Value As Double)
            _LargoPieza = Math.Round(Value, 2)
        End Set
    End Property

    Private _AnchoPieza As Double
    Public Property AnchoPieza() As Double
        Get
            Return Math.Round(_AnchoPieza, 2)
        End Get
        Set(ByVal Value As Double)
            _AnchoPieza = Math.Round(Value, 2)
        End Set
    End Property

    Private _AltoPieza As Double
    Public Property AltoPieza() As Double
        Get
            Return Math.Round(_AltoPieza, 2)
        End Get
        Set(ByVal Value As Double)
            _AltoPieza = Math.Round(Value, 2)
        End Set
    End Property

    Private _VolumenPieza As Double
    Public Property VolumenPieza() As Double
        Get
            Return Math.Round(_VolumenPieza, 2)
        End Get
        Set(ByVal Value As Double)
            _VolumenPieza = Math.Round(Value, 2)
        End Set
    End Property

    ''' <summary>
    ''' Nothing or empty is written as SQL NULL, and any other text is quoted with its quotes
    ''' doubled. The same rule holds for UPC128, DUN14 and the optional texts from Leyenda to
    ''' Origen.
    ''' </summary>
    Private _EAN13 As String
    Public Property EAN13() As String
        Get
            Return _EAN13
        End Get
        Set(ByVal Value As String)
            _EAN13 = Value
        End Set
    End Property

    Private _UPC128 As String
    Public Property UPC128() As String
        Get
            Return _UPC128
        End Get
        Set(ByVal Value As String)
            _UPC128 = Value
        End Set
    End Property

    Private _DUN14 As String
    Public Property DUN14() As String
        Get
            Return _DUN14
        End Get
        Set(ByVal Value As String)
            _DUN14 = Value
        End Set
    End Property

    ''' <summary>
    ''' An unset value falls back to modSeEmpaca rather than NULL. The fallback is placed inside the
    ''' quotes without passing through SqlTexto. Etiqueta works the same way with modEtiqueta.
    ''' </summary>
    Private _SeEmpaca As String
    Public Property SeEmpaca() As String
        Get
            Return _SeEmpaca
        End Get
        Set(ByVal Value As String)
            _SeEmpaca = Value
        End Set
    End Property

    Private _Etiqueta As String
    Public Property Etiqueta() As String
        Get
            Return _Etiqueta
        End Get
        Set(ByVal Value As String)
            _Etiqueta = Value
        End Set
    End Property

    Private _Leyenda As String
    Public Property Leyenda() As String
        Get
            Return _Leyenda
        End Get
        Set(ByVal Value As String)
            _Leyenda = Value
        End Set
    End Property

    Private _Observacion As String
    Public Property Observacion() As String
        Get
            Return _Observacion
        End Get
        Set(ByVal Value As String)
            _Observacion = Value
        End Set
    End Property

    Private _Nota1 As String
    Public Property Nota1() As String
        Get
            Return _Nota1
        End Get
        Set(ByVal Value As String)
            _Nota1 = Value
        End Set
    End Property

    Private _Nota2 As String
    Public Property Nota2() As String
        Get
            Return _Nota2
        End Get
        Set(ByVal Value As String)
            _Nota2 = Value
        End Set
    End Property

    Private _IDTipoAfectacion As String
    Public Property IDTipoAfectacion() As String
        Get
            Return _IDTipoAfectacion
        End Get
        Set(ByVal Value As String)
            _IDTipoAfectacion = Value
        End Set
    End Property

    Private _IDEstadoInterfaz As Integer
    Public Property IDEstadoInterfaz() As Integer
        Get
            Return _IDEstadoInterfaz
        End Get
        Set(ByVal Value As Integer)
            _IDEstadoInterfaz = Value
        End Set
    End Property

    Private _FechaHora As Date
    Public Property FechaHora() As Date
        Get
            Return _FechaHora
        End Get
        Set(ByVal Value As Date)
            _FechaHora = Value
        End Set
    End Property

    Private _Especie As String
    Public Property Especie() As String
        Get
            Return _Especie
        End Get
        Set(ByVal Value As String)
            _Especie = Value
        End Set
    End Property

    Private _Variedad As String
    Public Property Variedad() As String
        Get
            Return _Variedad
        End Get
        Set(ByVal Value As String)
            _Variedad = Value
        End Set
    End Property

    Private _Calibre As String
    Public Property Calibre() As String
        Get
            Return _Calibre
        End Get
        Set(ByVal Value As String)
            _Calibre = Value
        End Set
    End Property

    Private _Categoria As String
    Public Property Categoria() As String
        Get
            Return _Categoria
        End Get
        Set(ByVal Value As String)
            _Categoria = Value
        End Set
    End Property

    Private _Origen As String
    Public Property Origen() As String
        Get
            Return _Origen
        End Get
        Set(ByVal Value As String)
            _Origen = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a SQL string literal, for example
    ''' O'Neil becomes O''Neil. Nothing is returned as is, and when joined with &amp; it adds no
    ''' text, so the surrounding literal becomes ''.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal Valor As String) As String
        If Valor Is Nothing Then Return Nothing
        Return Valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns the text unchanged when it parses as a decimal under the invariant culture, allowing
    ''' surrounding spaces, a leading sign and a point, so " -3.5 " is emitted raw. Anything else is
    ''' quoted through SqlTexto: "1,000" becomes '1,000' because thousands separators are not
    ''' allowed, and Nothing becomes ''.
    ''' </summary>
    Private Shared Function SqlNumero(ByVal Valor As String) As String
        Dim Numero As Decimal
        Dim Estilo As NumberStyles = NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or _
                                     NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint
        If Valor IsNot Nothing AndAlso Decimal.TryParse(Valor, Estilo, CultureInfo.InvariantCulture, Numero) Then
            Return Valor
        End If
        Return "'" & SqlTexto(Valor) & "'"
    End Function

    ''' <summary>
    ''' Builds one INSERT with 39 columns. The VALUES list must keep the same order and count as the
    ''' column list, so adding a column means adding its value at the matching position.
    ''' </summary>
    Private Sub _Agrega()

        Dim Tabla As New DBNew_ClassWS
        Dim SQLStr As String = ""

        ' Any exception while building or running the statement sets Err and stores the message
        ' plus the partial query in ErrorStr instead of propagating. One example is IDCompania
        ' being Nothing when ToString is called.
        Try

            SQLStr = "INSERT INTO Producto(IDCompania, IDProducto, IDTipoProducto, IDDivisionProducto,"
            SQLStr &= " IDGrupoProducto, IDFamiliaProducto, IDLineaVenta, IDUnidadProducto, "
            SQLStr &= " IDDefinicionAlmacenaje,IDCaducidad, IDRotacionABC, IDUnidadCubicacion, Nombre, Peso, Largo, Ancho, Alto,"
            SQLStr &= " Volumen, CostoUnitario, CostoAlmacen, PesoPieza, LargoPieza, AnchoPieza, AltoPieza, VolumenPieza,"
            SQLStr &= " EAN13, UPC128, DUN14, SeEmpaca, Etiqueta, Leyenda, Observacion, Nota1, Nota2, Especie, Variedad, Calibre, Categoria, Origen)"

            SQLStr &= " VALUES(" & SqlNumero(IDCompania.ToString) & "," & "'" & SqlTexto(IDProducto) & "'" & ","
            ' IIf is a function, so both branches are evaluated before one is chosen. Each branch
            ' here must be computable even when it is not the one used, and SqlNumero(Nothing)
            ' returning '' keeps the string IDs from throwing.
            SQLStr &= IIf(IDTipoProducto = 0, modIDTipoProducto.ToString, IDTipoProducto.ToString) & ","
            ' When unset, the fallback is written as is, without SqlNumero or quoting.
            SQLStr &= IIf(IDDivisionProducto = Nothing, modIDDivisionProducto, SqlNumero(IDDivisionProducto)) & ","
            SQLStr &= IIf(IDGrupoProducto = Nothing, modIDGrupoProducto, SqlNumero(IDGrupoProducto)) & ","
            SQLStr &= IIf(IDFamiliaProducto = Nothing, modIDFamiliaProducto, SqlNumero(IDFamiliaProducto)) & ","
            SQLStr &= IIf(IDLineaVenta = 0, modIDLineaVenta, IDLineaventa.ToString) & ","
            SQLStr &= IIf(IDUnidadProducto = Nothing, modIDUnidadProducto, SqlNumero(IDUnidadProducto)) & ","
            SQLStr &= IIf(IDDefinicionAlmacenaje = 0, modIDDefinicionAlmacenaje.ToString, IDDefinicionAlmacenaje.ToString) & ","
            SQLStr &= IIf(IDCaducidad = 0, modIDCaducidad.ToString, IDCaducidad.ToString) & ","
            SQLStr &= IIf(IDRotacionABC = 0, modIDRotacionABC.ToString, IDRotacionABC.ToString) & ","
            SQLStr &= IIf(IDUnidadCubicacion = 0, modIDUnidadCubicacion.ToString, IDUnidadCubicacion.ToString) & ","
            ' Nombre is never NULL: it is passed through EliminaSignos, has its quotes doubled,
            ' and is always quoted.
            SQLStr &= "'" & SqlTexto(EliminaSignos(Nombre)) & "'" & ","
            ' Zero is written as NULL, so a real zero cannot be stored. Because of the 2-decimal
            ' rounding, an input of 0.004 is also stored as NULL. ToString uses the invariant
            ' culture, so the decimal separator is always a point and cannot split this
            ' comma-separated list.
            SQLStr &= IIf(Peso = 0, "NULL", Peso.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(Largo = 0, "NULL", Largo.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(Ancho = 0, "NULL", Ancho.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(Alto = 0, "NULL", Alto.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(Volumen = 0, "NULL", Volumen.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(CostoUnitario = 0, "NULL", CostoUnitario.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(CostoAlmacen = 0, "NULL", CostoAlmacen.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(PesoPieza = 0, "NULL", PesoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(LargoPieza = 0, "NULL", LargoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(AnchoPieza = 0, "NULL", AnchoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(AltoPieza = 0, "NULL", AltoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(VolumenPieza = 0, "NULL", VolumenPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= IIf(EAN13 = Nothing, "NULL", "'" & SqlTexto(EAN13) & "'") & ","
            SQLStr &= IIf(UPC128 = Nothing, "NULL", "'" & SqlTexto(UPC128) & "'") & ","
            SQLStr &= IIf(DUN14 = Nothing, "NULL", "'" & SqlTexto(DUN14) & "'") & ","
            ' The quotes sit outside the IIf, so the chosen value always lands inside a string
            ' literal, fallback included.
            SQLStr &= "'" & IIf(SeEmpaca = Nothing, modSeEmpaca, SqlTexto(SeEmpaca)) & "',"
            SQLStr &= "'" & IIf(Etiqueta = Nothing, modEtiqueta, SqlTexto(Etiqueta)) & "',"
            SQLStr &= IIf(Leyenda = Nothing, "NULL", "'" & SqlTexto(Leyenda) & "'") & ","
            SQLStr &= IIf(Observacion = Nothing, "NULL", "'" & SqlTexto(Observacion) & "'") & ","
            SQLStr &= IIf(Nota1 = Nothing, "NULL", "'" & SqlTexto(Nota1) & "'") & ","
            SQLStr &= IIf(Nota2 = Nothing, "NULL", "'" & SqlTexto(Nota2) & "'") & ","
            SQLStr &= IIf(Especie = Nothing, "NULL", "'" & SqlTexto(Especie) & "'") & ","
            SQLStr &= IIf(Variedad = Nothing, "NULL", "'" & SqlTexto(Variedad) & "'") & ","
            SQLStr &= IIf(Calibre = Nothing, "NULL", "'" & SqlTexto(Calibre) & "'") & ","
            SQLStr &= IIf(Categoria = Nothing, "NULL", "'" & SqlTexto(Categoria) & "'") & ","
            SQLStr &= IIf(Origen = Nothing, "NULL", "'" & SqlTexto(Origen) & "'") & ")"
            ' ErrorStr below always ends with the query text, even when Tabla reports no error, so
            ' the exact statement is available with the outcome.
            Tabla.EjecutaQuery(SQLStr)
            _Err = Tabla.Err
            _ErrorStr = Tabla.ErrorStr & " Query : " & SQLStr
        Catch ex As Exception
            _Err = True
            _ErrorStr = ex.Message & " Query : " & SQLStr
        End Try
        Tabla = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the row matching IDCompania and IDProducto. There is no Try here, so an exception
    ''' raised while building or running the statement reaches the caller of Elimina, and ErrorStr
    ''' never includes the query.
    ''' </summary>
    Private Sub _Elimina()

        Dim Tabla As New DBNew_ClassWS
        Dim SQLStr As String = "DELETE FROM Producto"
        ' IDCompania is passed without ToString, so Nothing produces IDCompania = '' rather than
        ' an exception.
        SQLStr &= " WHERE IDCompania = " & SqlNumero(IDCompania)
        SQLStr &= " AND IDProducto = '" & SqlTexto(IDProducto) & "'"

        Tabla.EjecutaQuery(SQLStr)
        _Err = Tabla.Err
        _ErrorStr = Tabla.ErrorStr
        Tabla = Nothing
    End Sub

    ''' <summary>
    ''' Updates every non-key column with the same value rules as _Agrega: zero or empty IDs take
    ''' the fallbacks, and zero measures and empty optional texts become NULL. All columns are
    ''' written, so an unset optional property clears the stored value rather than keeping it.
    ''' </summary>
    Private Sub _Modifica()

        Dim Tabla As New DBNew_ClassWS

        Try

            Dim SQLStr As String = "UPDATE Producto"

            ' The integer fallbacks are concatenated here without ToString; & converts the IIf
            ' result to text.
            SQLStr &= " SET IDTipoProducto = " & IIf(IDTipoProducto = 0, modIDTipoProducto, IDTipoProducto.ToString) & ","
            SQLStr &= " IDDivisionProducto = " & IIf(IDDivisionProducto = Nothing, modIDDivisionProducto, SqlNumero(IDDivisionProducto)) & ","
            SQLStr &= " IDGrupoProducto    = " & IIf(IDGrupoProducto = Nothing, modIDGrupoProducto, SqlNumero(IDGrupoProducto)) & ","
            SQLStr &= " IDFamiliaProducto  = " & IIf(IDFamiliaProducto = Nothing, modIDFamiliaProducto, SqlNumero(IDFamiliaProducto)) & ","
            SQLStr &= " IDLineaVenta       = " & IIf(IDLineaVenta = 0, modIDLineaVenta, IDLineaventa.ToString) & ","
            SQLStr &= " IDUnidadProducto   = " & IIf(IDUnidadProducto = Nothing, modIDUnidadProducto, SqlNumero(IDUnidadProducto)) & ","
            SQLStr &= " IDDefinicionAlmacenaje = " & IIf(IDDefinicionAlmacenaje = 0, modIDDefinicionAlmacenaje, IDDefinicionAlmacenaje.ToString) & ","
            SQLStr &= " IDCaducidad        = " & IIf(IDCaducidad = 0, modIDCaducidad, IDCaducidad.ToString) & ","
            SQLStr &= " IDRotacionABC      = " & IIf(IDRotacionABC = 0, modIDRotacionABC, IDRotacionABC.ToString) & ","
            SQLStr &= " IDUnidadCubicacion = " & IIf(IDUnidadCubicacion = 0, modIDUnidadCubicacion, IDUnidadCubicacion.ToString) & ","
            ' Nombre goes only through SqlTexto here, without the EliminaSignos step the INSERT
            ' applies.
            SQLStr &= " Nombre             = '" & SqlTexto(Nombre) & "',"
            SQLStr &= " Peso               = " & IIf(Peso = 0, "NULL", Peso.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " Largo              = " & IIf(Largo = 0, "NULL", Largo.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " Ancho              = " & IIf(Ancho = 0, "NULL", Ancho.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " Alto               = " & IIf(Alto = 0, "NULL", Alto.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " Volumen            = " & IIf(Volumen = 0, "NULL", Volumen.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " CostoUnitario      = " & IIf(CostoUnitario = 0, "NULL", CostoUnitario.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " CostoAlmacen       = " & IIf(CostoAlmacen = 0, "NULL", CostoAlmacen.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " PesoPieza          = " & IIf(PesoPieza = 0, "NULL", PesoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " LargoPieza         = " & IIf(LargoPieza = 0, "NULL", LargoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " AnchoPieza         = " & IIf(AnchoPieza = 0, "NULL", AnchoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " AltoPieza          = " & IIf(AltoPieza = 0, "NULL", AltoPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " VolumenPieza       = " & IIf(VolumenPieza = 0, "NULL", VolumenPieza.ToString(CultureInfo.InvariantCulture)) & ","
            SQLStr &= " EAN13              = " & IIf(EAN13 = Nothing, "NULL", "'" & SqlTexto(EAN13) & "'") & ","
            SQLStr &= " UPC128             = " & IIf(UPC128 = Nothing, "NULL", "'" & SqlTexto(UPC128) & "'") & ","
            SQLStr &= " DUN14              = " & IIf(DUN14 = Nothing, "NULL", "'" & SqlTexto(DUN14) & "'") & ","
            SQLStr &= " SeEmpaca           = '" & IIf(SeEmpaca = Nothing, modSeEmpaca, SqlTexto(SeEmpaca)) & "',"
            SQLStr &= " Etiqueta           = '" & IIf(Etiqueta = Nothing, modEtiqueta, SqlTexto(Etiqueta)) & "',"
            SQLStr &= " Leyenda            = " & IIf(Leyenda = Nothing, "NULL", "'" & SqlTexto(Leyenda) & "'") & ","
            SQLStr &= " Observacion        = " & IIf(Observacion = Nothing, "NULL", "'" & SqlTexto(Observacion) & "'") & ","
            SQLStr &= " Nota1              = " & IIf(Nota1 = Nothing, "NULL", "'" & SqlTexto(Nota1) & "'") & ","
            SQLStr &= " Nota2              = " & IIf(Nota2 = Nothing, "NULL", "'" & SqlTexto(Nota2) & "'") & ","
            SQLStr &= " Especie            = " & IIf(Especie = Nothing, "NULL", "'" & SqlTexto(Especie) & "'") & ","
            SQLStr &= " Variedad           = " & IIf(Variedad = Nothing, "NULL", "'" & SqlTexto(Variedad) & "'") & ","
            SQLStr &= " Calibre            = " & IIf(Calibre = Nothing, "NULL", "'" & SqlTexto(Calibre) & "'") & ","
            SQLStr &= " Categoria          = " & IIf(Categoria = Nothing, "NULL", "'" & SqlTexto(Categoria) & "'") & ","
            ' Last SET item, so no comma precedes WHERE.
            SQLStr &= " Origen             = " & IIf(Origen = Nothing, "NULL", "'" & SqlTexto(Origen) & "'")
            ' The key columns appear only in WHERE, so this statement never changes a product's
            ' company or code.
            SQLStr &= " WHERE IDCompania = " & SqlNumero(IDCompania.ToString)
            SQLStr &= " AND IDProducto = '" & SqlTexto(IDProducto) & "'"

            Tabla.EjecutaQuery(SQLStr)
            _Err = Tabla.Err
            _ErrorStr = Tabla.ErrorStr
        Catch ex As Exception
            _Err = True
            ' Unlike _Agrega, the query text is not added to the message.
            _ErrorStr = ex.Message
        End Try
        Tabla = Nothing
    End Sub


#Region " Metodos "

    ''' <summary>
    ''' Returns "1" on a successful insert. On failure it records the error with ErrorInterfaz and
    ''' then looks up the key. If the product already exists it returns "2 : " plus the error, and
    ''' otherwise "3 : " plus the error.
    ''' </summary>
    Public Function Agrega() As String

        Dim Tabla As DBNew_ClassWS
        Dim strRetorno As String

        Dim strSQLString As String = ""
        _Agrega()
        ' Inside this class Err resolves to the class's own property, not the Visual Basic Err
        ' object.
        If Err Then
            ErrorInterfaz(5, ErrorStr & " : IDProducto : " & IDProducto.ToString, True) ' Almacena el Error en la tabla de interfaces de almacena
            Tabla = New DBNew_ClassWS
            ' The NOLOCK hint reads without waiting on locks, so rows from uncommitted
            ' transactions can be seen by this check.
            strSQLString = "SELECT IDProducto FROM Producto(NOLOCK)WHERE IDCompania=" & _
                            SqlNumero(IDCompania.ToString) & " AND IDProducto='" & _
                            SqlTexto(IDProducto.ToString) & "';"
            Tabla.ObtienePrimerUltimoDato(strSQLString)

            ' Only an exact match with IDProducto gives code 2; any other first value, including
            ' one from a lookup that found nothing, gives code 3.
            If IDProducto = Tabla.PrimerValorConsulta Then
                strRetorno = "2 : " & ErrorStr ' "2" - Codigo para Actualizar 
            Else
                strRetorno = "3 : " & ErrorStr ' "3" - Error en la consulta
            End If
        Else
            strRetorno = "1" ' "1" - Codigo de inserción Exitoso
        End If
        Tabla = Nothing
        Return strRetorno

    End Function


    ''' <summary>
    ''' Always returns "0", whatever happens in _Elimina. Callers must read Err and ErrorStr to
    ''' learn the outcome of the delete.
    ''' </summary>
    Public Function Elimina() As String

        Dim strRetorno As String

        _Elimina()
        strRetorno = "0"
        Return strRetorno

    End Function


    ''' <summary>
    ''' Runs the UPDATE only when the key is found. It returns "1" when updated, "2 : No Existe"
    ''' when the key is missing, and "3 : " plus the error when the UPDATE failed, after logging it
    ''' with ErrorInterfaz. A 2 here means not found, the opposite of Agrega's 2.
    ''' </summary>
    Public Function Modifica() As String

        Dim Tabla As DBNew_ClassWS
        Dim strRetorno As String

        Dim strSQLString As String = ""
        'Verifica primeramente si es insercion o actualización
        strSQLString = "SELECT IDProducto FROM Producto(NOLOCK)WHERE IDCompania=" & _
                        SqlNumero(IDCompania.ToString) & " AND IDProducto='" & _
                        SqlTexto(IDProducto.ToString) & "';"
        Tabla = New DBNew_ClassWS
        Tabla.ObtienePrimerUltimoDato(strSQLString)

        ' When the key is missing, _Modifica is skipped, and Err and ErrorStr keep whatever an
        ' earlier call on this instance left.
        If IDProducto = Tabla.PrimerValorConsulta Then
            _Modifica()
            If Not Err Then
                strRetorno = "1"
            Else
                ErrorInterfaz(5, ErrorStr & " : IDProducto : " & IDProducto.ToString, True)
                strRetorno = "3 : " & ErrorStr
            End If
        Else
            strRetorno = "2 : No Existe"
        End If

        Tabla = Nothing
        Return strRetorno

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Written by each private worker and exposed read-only through Err. Being Protected, derived
    ''' classes can also set it.
    ''' </summary>
    Protected _Err As Boolean
    Public ReadOnly Property Err() As Boolean
        Get
            Return _Err
        End Get
    End Property


    ''' <summary>
    ''' Holds Tabla.ErrorStr or an exception message; after _Agrega it also carries the query text.
    ''' </summary>
    Protected _ErrorStr As String
    Public ReadOnly Property ErrorStr() As String
        Get
            Return _ErrorStr
        End Get
    End Property

#End Region

End Class
