' Maps rows of the TipoProducto table, joined to ClaseTipoProducto for the class name, onto an
' object whose fields are both the input and the output of each database call. Callers set
' IDTipoProducto, plus the other fields for writes, and then call a public method. That method
' forwards to a private one, which builds a SQL string from the fields, runs it through the object
' returned by TipoDB and copies that object's Err and ErrorStr into the inherited state. Searches
' and listings read the inherited search and ordering values. SeleccionaProceso loads one row back
' into the fields, and the combo helpers fill a DropDownList with names keyed by ID.
Imports System.Web.UI.WebControls

Public Class TipoProducto_Class
    Inherits EntidadGenerica_Class

    Private _IDTipoProducto As Integer
    Private _IDClaseTipoProducto As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Set only by _SeleccionaProceso from the joined class row; the public property exposes it
    ''' read-only.
    ''' </summary>
    Private _NombreClase As String

    ''' <summary>
    ''' Ordinals map selections to field names in _ComboSeleccion: 0 IDTipoProducto, 1 Nombre, 2
    ''' IDClaseTipoProducto, 3 ClaseTipoProducto. These are the same names _SeleccionaBusca accepts
    ''' in CampoBusca, in the order ComboBusqueda lists them.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoProducto
        Nombre
        IDClaseTipoProducto
        ClaseTipoProducto
    End Enum

    ''' <summary>
    ''' Reduced set used when bAlias is True: 0 IDTipoProducto, 1 Nombre, matching the two-name list
    ''' ComboBusqueda passes in that case.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDTipoProducto
        Nombre
    End Enum

    ''' <summary>
    ''' Selector for _CreaCuentaCondicion; CuentaPorLlave is its only member.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
    End Enum

    Public Property IDTipoProducto() As Integer
        Get
            Return _IDTipoProducto
        End Get
        Set(ByVal value As Integer)
            _IDTipoProducto = value
        End Set
    End Property

    Public Property IDClaseTipoProducto() As Integer
        Get
            Return _IDClaseTipoProducto
        End Get
        Set(ByVal value As Integer)
            _IDClaseTipoProducto = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Public ReadOnly Property NombreClase() As String
        Get
            Return _NombreClase
        End Get
    End Property

    ''' <summary>
    ''' Inserts the current fields as a new row. The ID is written explicitly rather than generated
    ''' here, so the caller supplies it. Quotes in Nombre are doubled, so D'Oro is sent as 'D''Oro'
    ''' and stored as typed.
    ''' </summary>
    Private Sub _Agrega()
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO TipoProducto(IDTipoProducto, IDClaseTipoProducto, Nombre)"
        strSQL &= " VALUES (" & _IDTipoProducto.ToString & "," & _IDClaseTipoProducto.ToString
        strSQL &= ",'" & Replace(_Nombre, "'", "''") & "')"

        oBD.EjecutaDB(strSQL)

        ' Error state is copied from the database object after the call, so Err describes only the
        ' most recent operation.
        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Deletes the row whose key equals _IDTipoProducto; the other fields are ignored.
    ''' </summary>
    Private Sub _Elimina()
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM TipoProducto"
        strSQL &= " WHERE IDTipoProducto = " & _IDTipoProducto.ToString

        oBD.EjecutaDB(strSQL)

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Rewrites the class and name of the row keyed by _IDTipoProducto; the key itself cannot be
    ''' changed through this method.
    ''' </summary>
    Private Sub _Modifica()
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE TipoProducto "
        strSQL &= " SET IDClaseTipoProducto = " & _IDClaseTipoProducto.ToString & ","
        strSQL &= " Nombre = '" & Replace(_Nombre, "'", "''") & "'"
        strSQL &= " WHERE IDTipoProducto = " & _IDTipoProducto.ToString

        oBD.EjecutaDB(strSQL)

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr
    End Sub

    ''' <summary>
    ''' Lists every type with its class name, ordered through _ClausulaOrden. With bAlias the key
    ''' column comes back named Identificador instead of IDTipoProducto.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim oDS As DataSet
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTipoProducto"
        If bAlias Then
            strSQL &= " AS Identificador"
        End If
        ' Because of the inner join, C.IDClaseTipoProducto equals the type's own value, and types
        ' whose class row is absent are left out.
        strSQL &= " ,T.Nombre, C.IDClaseTipoProducto, C.Nombre AS NombreClase"
        strSQL &= " FROM TipoProducto AS T INNER JOIN ClaseTipoProducto AS C ON T.IDClaseTipoProducto = C.IDClaseTipoProducto"
        strSQL &= _ClausulaOrden()

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Fetches the rows matching _IDTipoProducto with their class name, with no ORDER BY.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oDS As DataSet
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTipoProducto, T.Nombre, T.IDClaseTipoProducto, C.Nombre AS NombreClase"
        strSQL &= " FROM TipoProducto AS T INNER JOIN ClaseTipoProducto AS C ON T.IDClaseTipoProducto = C.IDClaseTipoProducto"
        strSQL &= " WHERE IDTipoProducto = " & _IDTipoProducto.ToString

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        Return oDS
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim oDS As DataSet

        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTipoProducto"
        If bAlias Then
            strSQL &= " AS Identificador"
        End If
        strSQL &= " ,T.Nombre, T.IDClaseTipoProducto, C.Nombre AS NombreClase"
        strSQL &= " FROM TipoProducto AS T INNER JOIN ClaseTipoProducto AS C ON T.IDClaseTipoProducto = C.IDClaseTipoProducto"
        ' WHERE 1 = 1 lets each filter begin with AND. When CampoBusca matches none of the four
        ' names, the query stays unfiltered and returns all rows.
        strSQL &= " WHERE 1 = 1"
        Select Case CampoBusca
            Case "IDTipoProducto"
                ' Val reads the leading number and gives 0 for non-numeric text, so "12abc"
                ' searches ID 12 and "abc" searches ID 0. Invariant culture keeps the number free
                ' of locale formatting.
                strSQL &= " AND IDTipoProducto = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "Nombre"
                ' Prefix match: ValorBusca "Tor" becomes LIKE 'Tor%'. Doubled quotes keep an
                ' apostrophe inside the literal.
                strSQL &= " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseTipoProducto"
                strSQL &= " AND T.IDClaseTipoProducto = " & Val(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
            Case "ClaseTipoProducto"
                ' Filters on the joined class name, not on the type name.
                strSQL &= " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL &= _ClausulaOrden()

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Builds the ORDER BY from the inherited CampoOrdena and TipoOrdena. Each dot-separated part
    ''' is trimmed, unwrapped if already bracketed, then rebracketed with inner ] doubled. For
    ''' example, "T.Nombre" gives [T].[Nombre], and "[a]]b]" unwraps to a]b and comes back as
    ''' [a]]b].
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim aPartes() As String = Convert.ToString(CampoOrdena).Split("."c)
        For i As Integer = 0 To aPartes.Length - 1
            Dim strParte As String = aPartes(i).Trim()
            If strParte.Length >= 2 AndAlso strParte.StartsWith("[") AndAlso strParte.EndsWith("]") Then
                strParte = strParte.Substring(1, strParte.Length - 2).Replace("]]", "]")
            End If
            aPartes(i) = "[" & strParte.Replace("]", "]]") & "]"
        Next
        ' Any direction other than ASC or DESC, in any letter case, is dropped, which leaves SQL's
        ' default ascending order; " desc " becomes DESC.
        Dim strTipo As String = Convert.ToString(TipoOrdena).Trim().ToUpperInvariant()
        If strTipo <> "ASC" AndAlso strTipo <> "DESC" Then
            strTipo = ""
        End If
        Return " ORDER BY " & String.Join(".", aPartes) & " " & strTipo
    End Function

    ''' <summary>
    ''' Loads the first row returned for _IDTipoProducto into the fields, including NombreClase,
    ''' which has no setter. When no row matches, it sets Err itself with a message naming the ID,
    ''' so callers can test Err alone.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDS As DataSet = _SeleccionaLlave()
        Dim oDT As DataTable = Nothing

        If Not _Err Then
            oDT = oDS.Tables(0)

            If oDT.Rows.Count > 0 Then

                ' Item values convert implicitly to the field types; a DBNull in Nombre or
                ' NombreClase would fail that conversion.
                _IDTipoProducto = oDT.Rows(0).Item("IDTipoProducto")
                _Nombre = oDT.Rows(0).Item("Nombre")
                _IDClaseTipoProducto = oDT.Rows(0).Item("IDClaseTipoProducto")
                _NombreClase = oDT.Rows(0).Item("NombreClase")
            Else
                _Err = True
                ' ChrW(243) supplies the accented ó of "información".
                _ErrorStr = "Falta informaci" & ChrW(243) & "n en la entidad " & "TipoProducto" & " para el " & "IDTipoProducto" & " " & Me._IDTipoProducto.ToString
            End If
        End If

        ' The Nothing checks matter because oDT stays Nothing whenever Err was set before the
        ' table was read.
        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If

        If Not oDT Is Nothing Then
            oDT.Dispose()
            oDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest stored ID. The scalar passes through Val, so it is read as text and
    ''' gives 0 when that text does not start with a number.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT Max(IDTipoProducto) FROM TipoProducto"

        Dim nMaximo As Long = Val(oBD.CampoDB(strSQL))
        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        Return nMaximo
    End Function

    ''' <summary>
    ''' Maps a numeric selection to the field name _SeleccionaBusca expects, using the enum that
    ''' matches bAlias. For example, 3 gives ClaseTipoProducto without alias but Nothing with alias,
    ''' since the alias enum only has 0 and 1. Unknown numbers also return Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Dim strCampo As String = Nothing

        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoProducto
                    strCampo = "IDTipoProducto"
                Case TipoBusqueda.IDClaseTipoProducto
                    strCampo = "IDClaseTipoProducto"
                Case TipoBusqueda.Nombre
                    strCampo = "Nombre"
                Case TipoBusqueda.ClaseTipoProducto
                    strCampo = "ClaseTipoProducto"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoProducto
                    strCampo = "IDTipoProducto"
                Case TipoBusquedaAlias.Nombre
                    strCampo = "Nombre"
            End Select
        End If

        Return strCampo
    End Function

    ''' <summary>
    ''' Fills the list with every type name in ID order, setting each item's Value to its ID as
    ''' text.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim oDS As DataSet
        Dim oDT As DataTable = Nothing
        Dim oDR As DataRow, oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTipoProducto, IDClaseTipoProducto, Nombre FROM TipoProducto"
        strSQL &= " ORDER BY IDTipoProducto"

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        If Not _Err Then

            oDT = oDS.Tables(0)

            ' Clearing happens only after a successful query, so a failed load keeps the previous
            ' items.
            ComboBox.Items.Clear()

            If oDT.Rows.Count > 0 Then
                For Each oDR In oDT.Rows
                    ComboBox.Items.Add(oDR.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = oDR("IDTipoProducto")
                Next
            End If

        End If

        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If

        If Not oDT Is Nothing Then
            oDT.Dispose()
            oDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same as the single-argument overload, except that with bNinguna a Ninguno entry takes index
    ''' 0, ahead of the typed rows.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList, ByVal bNinguna As Boolean)
        Dim oDS As DataSet
        Dim oDT As DataTable = Nothing
        Dim oDR As DataRow, oBD As Object

        oBD = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDTipoProducto, IDClaseTipoProducto, Nombre FROM TipoProducto"
        strSQL &= " ORDER BY IDTipoProducto"

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        _Err = oBD.Err
        _ErrorStr = oBD.ErrorStr

        If Not _Err Then

            oDT = oDS.Tables(0)

            ComboBox.Items.Clear()
            ' When bNinguna is set, this item has no value set, so ListItem.Value returns its text
            ' "Ninguno", not a number.
            If bNinguna Then ComboBox.Items.Add("Ninguno")

            If oDT.Rows.Count > 0 Then
                For Each oDR In oDT.Rows
                    ComboBox.Items.Add(oDR.Item("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = oDR("IDTipoProducto")
                Next
            End If

        End If

        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If

        If Not oDT Is Nothing Then
            oDT.Dispose()
            oDT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the count query for the chosen option; a value outside the enum leaves the result
    ''' Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As OpcionCuenta) As String
        Dim strSQL As String = Nothing

        Select Case OpcionCuenta
            Case LORSANIX.TipoProducto_Class.OpcionCuenta.CuentaPorLlave
                strSQL = "SELECT Count(*) AS nRegistros"
                strSQL &= " FROM TipoProducto"
                strSQL &= " WHERE IDTipoProducto = " & _IDTipoProducto.ToString
        End Select

        Return strSQL
    End Function

    ''' <summary>
    ''' Runs the count query and returns nRegistros from the first row. It returns 0 when the query
    ''' fails or returns no rows. The count is held as an Integer before widening to the Double
    ''' result.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Dim nRegistro As Integer = 0
        Dim oDS As DataSet
        Dim oDT As DataTable = Nothing

        Dim oBD As Object = TipoDB("strConnSQL")

        Dim strSQL As String = Nothing
        strSQL &= _CreaCuentaCondicion(OpcionCuenta)

        oDS = oBD.SeleccionaDB(strSQL, "TipoProducto")

        ' Err and ErrorStr are copied from the database object on both paths.
        _Err = oBD.err
        _ErrorStr = oBD.errorstr
        If Not oBD.err Then
            oDT = oDS.Tables(0)

            If oDT.Rows.Count > 0 Then
                ' A NULL count goes through IIf as Nothing, which converts to 0 for the Integer.
                nRegistro = IIf(oDT.Rows(0).IsNull("nRegistros"), Nothing, oDT.Rows(0).Item("nRegistros"))
            End If
        End If

        If Not oDS Is Nothing Then
            oDS.Dispose()
            oDS = Nothing
        End If

        If Not oDT Is Nothing Then
            oDT.Dispose()
            oDT = Nothing
        End If

        Return nRegistro
    End Function

    ''' <summary>
    ''' The public members below forward to the private implementations without adding behavior.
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

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        Return _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    ''' <summary>
    ''' Passes a comma-separated list of searchable names to the inherited _ComboBusqueda. The alias
    ''' variant lists only the two names in TipoBusquedaAlias.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            _ComboBusqueda("IDTipoProducto, Nombre, IDClaseTipoProducto, ClaseTipoProducto", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoProducto,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList, ByVal bNinguna As Boolean)
        _CargaComboDB(ComboBox, bNinguna)
    End Sub

    ''' <summary>
    ''' Looks up a type name by ID through a temporary instance. It returns Nothing whenever the
    ''' lookup sets Err, including when no row matches. A Long outside the Integer range raises an
    ''' overflow when assigned to IDTipoProducto.
    ''' </summary>
    Public Shared Function readIndex(ByVal _TipoProducto As Long) As String
        Dim oObject As New TipoProducto_Class
        Dim strTipoProducto As String

        oObject.IDTipoProducto = _TipoProducto
        oObject.SeleccionaProceso()
        If Not oObject.Err Then
            strTipoProducto = oObject.Nombre
        Else
            strTipoProducto = Nothing
        End If
        Return strTipoProducto
    End Function

    ''' <summary>
    ''' Only CuentaPorLlave is defined, so a result above 0 means a row with the current ID exists.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function

End Class
