''' <summary>
''' Holds one ConversionProducto row, keyed by company number and conversion code, and builds the
''' SQL text to insert, update, delete and read it. Each public method forwards to a private one
''' that gets a connection object from TipoDB("strConnSQL"), runs the statement, and copies that
''' object's Err and ErrorStr into _Err and _ErrorStr, so callers check those after each call. Reads
''' join Compania and Producto to add the two names, and only _SeleccionaProceso loads a row back
''' into the object. Listing and search read CampoBusca, ValorBusca, CampoOrdena and TipoOrdena from
''' the object, so those must be set before the call.
''' </summary>
Public Class ConversionProducto_Class
    Inherits EntidadGenerica_Class

    Private _IDConversionProducto As String
    Private _IDCompania As Integer
    Private _IDProducto As String
    Private _NombreCompania As String
    Private _NombreProducto As String
    Private _Marca As String

    ''' <summary>
    ''' These numbers are the choices that _ComboSeleccion turns into the CampoBusca text
    ''' _SeleccionaBusca recognises.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDConversionProducto = 0
        IDProducto = 1
        Producto = 2
        Marca = 3
    End Enum

#Region " Propiedades "
    Public Property IDConversionProducto() As String
        Get
            Return _IDConversionProducto
        End Get
        Set(ByVal Value As String)
            _IDConversionProducto = Value
        End Set
    End Property

    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property

    Public Property IDProducto() As String
        Get
            Return _IDProducto
        End Get
        Set(ByVal Value As String)
            _IDProducto = Value
        End Set
    End Property

    Public Property Marca() As String
        Get
            Return _Marca
        End Get
        Set(ByVal Value As String)
            _Marca = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter; _SeleccionaProceso fills it from the joined Compania row, as it does
    ''' NombreProducto from Producto.
    ''' </summary>
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreProducto() As String
        Get
            Return _NombreProducto
        End Get
    End Property
#End Region

    Private Sub _Agrega()
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")

        sSQL = "INSERT INTO ConversionProducto(IDCompania, IDConversionProducto, IDProducto, Marca)"
        ' Single quotes inside text values are doubled, so a code a'b is written as 'a''b' in the
        ' literal. IDCompania is numeric and goes in unquoted.
        sSQL += " VALUES (" & IDCompania.ToString & ",'" & Replace(IDConversionProducto, "'", "''") & "',"
        sSQL += "'" & Replace(IDProducto, "'", "''") & "', '" & Replace(Marca, "'", "''") & "')"
        DBLocal.EjecutaDB(sSQL)
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes by both key columns, company and code; IDProducto and Marca play no part.
    ''' </summary>
    Private Sub _Elimina()
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")

        sSQL = "DELETE FROM ConversionProducto"
        sSQL += " WHERE IDCompania = " & IDCompania.ToString
        sSQL += " AND IDConversionProducto = '" & Replace(IDConversionProducto, "'", "''") & "'"
        DBLocal.EjecutaDB(sSQL)
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")

        ' The key columns appear only in WHERE, so this cannot change a row's company or code. It
        ' rewrites IDProducto and Marca of the row that matches both.
        sSQL = "UPDATE ConversionProducto SET"
        sSQL += " IDProducto = '" & Replace(IDProducto, "'", "''") & "', "
        sSQL += " Marca = '" & Replace(Marca, "'", "''") & "'"
        sSQL += " WHERE IDCompania = " & IDCompania.ToString
        sSQL += " AND IDConversionProducto = '" & Replace(IDConversionProducto, "'", "''") & "'"
        DBLocal.EjecutaDB(sSQL)
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr
    End Sub

    ''' <summary>
    ''' Accepts a comma-separated list where each item is a known column name, optionally followed
    ''' by ASC or DESC in any case. For example, "CP.Marca desc, NombreProducto" passes, "Marca DESC
    ''' X" fails because it has three parts, and "Precio" fails because it is not in the list.
    ''' </summary>
    Private Function _OrdenValido(ByVal Campo As String) As Boolean
        Dim Columnas() As String = {"IDCompania", "NombreCompania", "IDConversionProducto", "IDProducto", "NombreProducto", "Marca", _
                                    "CP.IDCompania", "CP.IDConversionProducto", "CP.IDProducto", "CP.Marca", "C.Nombre", "P.Nombre"}
        If Campo Is Nothing Then Return False
        For Each Elemento As String In Campo.Split(","c)
            Dim Partes() As String = Elemento.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts means an empty item, as from a trailing comma such as "Marca,". More than
            ' two parts means extra words after the column.
            If Partes.Length = 0 OrElse Partes.Length > 2 Then Return False
            If Partes.Length = 2 AndAlso Not (String.Equals(Partes(1), "ASC", StringComparison.OrdinalIgnoreCase) _
                                              OrElse String.Equals(Partes(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then Return False
            Dim Nombre As String = Partes(0)
            If Not Array.Exists(Columnas, Function(c) String.Equals(c, Nombre, StringComparison.OrdinalIgnoreCase)) Then Return False
        Next
        Return True
    End Function

    Private Function _Selecciona() As DataSet
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")
        sSQL = "SELECT CP.IDCompania, C.Nombre AS NombreCompania, CP.IDConversionProducto, CP.IDProducto, P.Nombre AS NombreProducto, CP.Marca"
        sSQL += " FROM ConversionProducto AS CP INNER JOIN"
        sSQL += " Compania AS C ON CP.IDCompania = C.IDCompania INNER JOIN"
        sSQL += " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto"
        ' WHERE 1 = 1 lets each optional filter start with AND without tracking whether it is the
        ' first.
        sSQL += " WHERE 1 = 1"
        ' An Integer compared with Nothing is compared with 0, so an IDCompania of 0 leaves out
        ' the company filter and lists all companies.
        If IDCompania <> Nothing Then
            sSQL += " AND CP.IDCompania = " & IDCompania.ToString
        End If
        ' A custom order is used only when CampoOrdena and TipoOrdena are given and CampoOrdena
        ' passes the check. Anything else falls back to company and code.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena) Then
            sSQL += " ORDER BY CP.IDCompania, IDConversionProducto "
        Else
            ' TipoOrdena follows the checked list. With CampoOrdena "Marca" and TipoOrdena "DESC",
            ' the text ends in ORDER BY Marca DESC.
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim rDS As DataSet = DBLocal.SeleccionaDB(sSQL, "ConversionProducto")
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr

        Return rDS
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")

        ' Unlike the list and search queries, this one turns a NULL Marca into an empty string, so
        ' _SeleccionaProceso reads a string and not DBNull.
        sSQL = "SELECT CP.IDCompania, C.Nombre AS NombreCompania, CP.IDConversionProducto, CP.IDProducto, P.Nombre AS NombreProducto, ISNULL(CP.Marca, '') AS Marca"
        sSQL += " FROM ConversionProducto AS CP INNER JOIN"
        sSQL += " Compania AS C ON CP.IDCompania = C.IDCompania INNER JOIN"
        sSQL += " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto"
        ' IDCompania and IDConversionProducto must be set beforehand. Here a company of 0 is not
        ' skipped, so it searches for company 0.
        sSQL += " WHERE CP.IDCompania = " & IDCompania.ToString
        sSQL += " AND IDConversionProducto = '" & Replace(IDConversionProducto, "'", "''") & "'"

        Dim rDS As DataSet = DBLocal.SeleccionaDB(sSQL, "ConversionProducto")
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr

        Return rDS
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim sSQL As String, DBLocal As Object
        DBLocal = TipoDB("strConnSQL")
        sSQL = "SELECT CP.IDCompania, C.Nombre AS NombreCompania, CP.IDConversionProducto, CP.IDProducto, P.Nombre AS NombreProducto, CP.Marca"
        sSQL += " FROM ConversionProducto AS CP INNER JOIN"
        sSQL += " Compania AS C ON CP.IDCompania = C.IDCompania INNER JOIN"
        sSQL += " Producto AS P ON CP.IDCompania = P.IDCompania AND CP.IDProducto = P.IDProducto"
        sSQL += " WHERE 1 = 1"
        If IDCompania <> Nothing Then
            sSQL += " AND CP.IDCompania = " & IDCompania.ToString
        End If
        ' Only these four CampoBusca values add a filter. Any other value, or none, gives the same
        ' rows and order as _Selecciona.
        Select Case CampoBusca
            Case "IDConversionProducto"
                ' Each search is a prefix match: a ValorBusca of "AB" becomes LIKE 'AB%'. An empty
                ' value matches every row in the chosen column that is not NULL.
                sSQL += " AND IDConversionProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "IDProducto"
                sSQL += " AND CP.IDProducto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            ' Producto searches the product name from the joined Producto table, not the product
            ' code.
            Case "Producto"
                sSQL += " AND P.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"

            Case "Marca"
                sSQL += " AND CP.Marca LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(CampoOrdena) Then
            sSQL += " ORDER BY CP.IDCompania, IDConversionProducto "
        Else
            sSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        Dim rDS As DataSet = DBLocal.SeleccionaDB(sSQL, "ConversionProducto")
        _Err = DBLocal.Err
        _ErrorStr = DBLocal.ErrorStr

        Return rDS
    End Function

    ''' <summary>
    ''' Copies the keyed row into the properties. If the query reports no error but returns no row,
    ''' this method sets _Err itself and writes a message naming the company and code, so a caller
    ''' handles both cases with one check.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim rDS As DataSet = _SeleccionaLlave()
        Dim rDT As DataTable

        If Not _Err Then
            rDT = rDS.Tables(0)
            If rDT.Rows.Count > 0 Then
                ' Only the first row is read; values come from the joined query, so both names are
                ' filled at the same time as the key.
                IDCompania = rDT.Rows(0).Item("IDCompania")
                _NombreCompania = rDT.Rows(0).Item("NombreCompania")
                IDConversionProducto = rDT.Rows(0).Item("IDConversionProducto")
                IDProducto = rDT.Rows(0).Item("IDProducto")
                _NombreProducto = rDT.Rows(0).Item("NombreProducto")
                _Marca = IIf(rDT.Rows(0).Item("Marca") = Nothing, Nothing, rDT.Rows(0).Item("Marca"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad ConversionProducto para la Compañia " & IDCompania.ToString & " y ConversionProducto " & IDConversionProducto
            End If
        End If
        ' The DataSet and table are disposed here because they serve only to copy values into the
        ' fields above.
        If Not rDS Is Nothing Then
            rDS.Dispose()
            rDS = Nothing
        End If
        If Not rDT Is Nothing Then
            rDT.Dispose()
            rDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' For any number outside 0 to 3, no Case matches and the result is never assigned, so the
    ''' String function returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDConversionProducto
                _ComboSeleccion = "IDConversionProducto"

            Case TipoBusqueda.IDProducto
                _ComboSeleccion = "IDProducto"

            Case TipoBusqueda.Producto
                _ComboSeleccion = "Producto"

            Case TipoBusqueda.Marca
                _ComboSeleccion = "Marca"

        End Select
    End Function

#Region " Métodos Públicos "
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
        Selecciona = _Selecciona()
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The names appear in the same order as the TipoBusqueda numbers 0 to 3 that
        ' ComboSeleccion maps back to text.
        _ComboBusqueda("IDConversionProducto, IDProducto, Producto, Marca", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        ComboSeleccion = _ComboSeleccion(Seleccion)
    End Function
#End Region
End Class
