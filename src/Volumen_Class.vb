' Maps rows of the Volumen table to an id plus four measurements, building SQL text for insert,
' delete, update and several selects, and running it through the database object that
' TipoDB("strConnSQL") returns. After each query, the database object's Err and ErrorStr are
' copied into _Err and _ErrorStr, so callers check those after every call. Public members only
' forward to the private ones. SeleccionaProceso loads the row for the IDVolumen already set on
' the object. Search and sort read CampoBusca, ValorBusca, CampoOrdena and TipoOrdena, which are
' narrowed to known column names and numeric text before they reach the SQL.
Imports System.Web.UI.WebControls

Public Class Volumen_Class
    Inherits EntidadGenerica_Class

    Private _IDVolumen As Integer
    Private _LadoFrontal As Double
    Private _Altura As Double
    Private _Profundidad As Double
    Private _Volumen As Double

    Public Property IDVolumen() As Integer
        Get
            Return _IDVolumen
        End Get
        Set(ByVal value As Integer)
            _IDVolumen = value
        End Set
    End Property

    ''' <summary>
    ''' Values are rounded to nDECIMALES both when stored and when read. If nDECIMALES were 2,
    ''' setting 1.236 would store 1.24, and the SQL statements would write 1.24.
    ''' </summary>
    Public Property LadoFrontal() As Double
        Get
            Return Math.Round(_LadoFrontal, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _LadoFrontal = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Altura() As Double
        Get
            Return Math.Round(_Altura, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Altura = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Profundidad() As Double
        Get
            Return Math.Round(_Profundidad, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Profundidad = Math.Round(value, nDECIMALES)
        End Set
    End Property

    Public Property Volumen() As Double
        Get
            Return Math.Round(_Volumen, nDECIMALES)
        End Get
        Set(ByVal value As Double)
            _Volumen = Math.Round(value, nDECIMALES)
        End Set
    End Property

    ''' <summary>
    ''' The id is not generated here: whatever IDVolumen holds is written as the key, so the caller
    ''' must assign it before calling Agrega.
    ''' </summary>
    Private Sub _Agrega()
        Dim DB As Object, strSQL As String
        DB = TipoDB("strConnSQL")
        strSQL = "INSERT INTO Volumen(IDVolumen, LadoFrontal, Altura, Profundidad, Volumen)"
        ' InvariantCulture writes the decimal separator as a period. Under a culture that uses a
        ' comma, 1.5 would become 1,5, which adds an extra value to the VALUES list.
        strSQL += " VALUES (" & IDVolumen.ToString & "," & LadoFrontal.ToString(Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += Altura.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Profundidad.ToString(Globalization.CultureInfo.InvariantCulture) & "," & Volumen.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim DB As Object, strSQL As String
        DB = TipoDB("strConnSQL")
        strSQL = "DELETE FROM Volumen"
        ' Only the row whose key equals IDVolumen is targeted. If no row matches, nothing is
        ' deleted, and _Err reflects only what the database object reports.
        strSQL += " WHERE IDVolumen = " & IDVolumen.ToString
        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim DB As Object, strSQL As String
        DB = TipoDB("strConnSQL")
        strSQL = "UPDATE Volumen"
        ' All four measurements are overwritten from the current property values, so load the row
        ' first to change just one of them.
        strSQL += " SET LadoFrontal = " & LadoFrontal.ToString(Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += " Altura = " & Altura.ToString(Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += " Profundidad = " & Profundidad.ToString(Globalization.CultureInfo.InvariantCulture) & ","
        strSQL += " Volumen = " & Volumen.ToString(Globalization.CultureInfo.InvariantCulture)
        strSQL += " WHERE IDVolumen = " & IDVolumen.ToString
        DB.EjecutaDB(strSQL)
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim DB As Object, strSQL As String
        Dim Resultado As DataSet
        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDVolumen, LadoFrontal, Altura, Profundidad, Volumen"
        strSQL += " FROM Volumen"
        ' The sort column and direction come from _ClausulaOrden, never straight from user text.
        strSQL += _ClausulaOrden()
        Resultado = DB.SeleccionaDB(strSQL, "Volumen")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Resultado
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim DB As Object, strSQL As String
        Dim Resultado As DataSet
        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDVolumen, LadoFrontal, Altura, Profundidad, Volumen FROM Volumen"
        strSQL += " WHERE IDVolumen = " & IDVolumen.ToString
        Resultado = DB.SeleccionaDB(strSQL, "Volumen")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Resultado
    End Function

    ''' <summary>
    ''' Numeric text is reparsed as a Double and rewritten in invariant form, so "12" gives 12. Any
    ''' other text gives NULL, and a column = NULL comparison matches no rows in standard SQL, so
    ''' the search comes back empty.
    ''' </summary>
    Private Function _ValorBuscaSeguro() As String
        If IsNumeric(ValorBusca) Then
            Return CDbl(ValorBusca).ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' CampoOrdena is trimmed and compared case-insensitively against the five column names, and
    ''' the canonical spelling is used; anything else falls back to IDVolumen. For example, " altura
    ''' " with "desc" yields " ORDER BY Altura DESC". An unknown direction yields an empty
    ''' direction, which leaves the database's default ascending order.
    ''' </summary>
    Private Function _ClausulaOrden() As String
        Dim Campo As String = "IDVolumen"
        For Each Nombre As String In New String() {"IDVolumen", "LadoFrontal", "Altura", "Profundidad", "Volumen"}
            If String.Equals(Trim(CampoOrdena), Nombre, StringComparison.OrdinalIgnoreCase) Then Campo = Nombre
        Next
        Dim Tipo As String = UCase(Trim(TipoOrdena))
        If Tipo <> "ASC" AndAlso Tipo <> "DESC" Then Tipo = ""
        Return " ORDER BY " & Campo & " " & Tipo
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim DB As Object, strSQL As String
        Dim Resultado As DataSet
        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDVolumen, LadoFrontal, Altura, Profundidad, Volumen"
        strSQL += " FROM Volumen "
        ' When CampoBusca matches none of these names exactly, no WHERE is added and every row is
        ' returned in the chosen order.
        Select Case CampoBusca
            Case "IDVolumen"
                strSQL += " WHERE IDVolumen = " & _ValorBuscaSeguro()
            Case "LadoFrontal"
                strSQL += " WHERE LadoFrontal = " & _ValorBuscaSeguro()
            Case "Altura"
                strSQL += " WHERE Altura = " & _ValorBuscaSeguro()
            Case "Profundidad"
                strSQL += " WHERE Profundidad = " & _ValorBuscaSeguro()
            Case "Volumen"
                strSQL += " WHERE Volumen = " & _ValorBuscaSeguro()
        End Select
        strSQL += _ClausulaOrden()
        Resultado = DB.SeleccionaDB(strSQL, "Volumen")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Resultado
    End Function

    ''' <summary>
    ''' Fills the properties from the first row found for the current IDVolumen, rounding each value
    ''' through the setters. When no row exists, _Err is set and a message naming the id is stored,
    ''' so callers treat "not found" like any other failure.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Resultado As DataSet
        Dim Tabla As DataTable
        Resultado = _SeleccionaLlave()
        If Not _Err Then
            Tabla = Resultado.Tables(0)
            If Tabla.Rows.Count > 0 Then
                IDVolumen = Tabla.Rows(0).Item("IDVolumen")
                LadoFrontal = Tabla.Rows(0).Item("LadoFrontal")
                Altura = Tabla.Rows(0).Item("Altura")
                Profundidad = Tabla.Rows(0).Item("Profundidad")
                Volumen = Tabla.Rows(0).Item("Volumen")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad IDVolumen para el IDVolumen " & IDVolumen.ToString
            End If
        End If
        ' The DataSet and the table are released on every path, including when the lookup failed.
        If Not Resultado Is Nothing Then
            Resultado.Dispose()
            Resultado = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim DB As Object, strSQL As String
        Dim Resultado As Long
        DB = TipoDB("strConnSQL")
        strSQL = "SELECT Max(IDVolumen) FROM Volumen"
        ' Val parses the leading number of the returned text, so "42" becomes 42.
        Resultado = Val(CStr(DB.CampoDB(strSQL)))
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        Return Resultado
    End Function

    ''' <summary>
    ''' Indexes 0 to 4 follow the same column order as the list in ComboBusqueda. An index outside
    ''' that range leaves Retorno unassigned and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim Retorno As String
        Select Case Seleccion
            Case 0
                Retorno = "IDVolumen"
            Case 1
                Retorno = "LadoFrontal"
            Case 2
                Retorno = "Altura"
            Case 3
                Retorno = "Profundidad"
            Case 4
                Retorno = "Volumen"
        End Select
        Return Retorno
    End Function

    ''' <summary>
    ''' Fills the list with LadoFrontal as each item's text and IDVolumen as its value, ordered by
    ''' id.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim DB As Object, strSQL As String
        Dim Resultado As DataSet
        Dim Tabla As DataTable
        DB = TipoDB("strConnSQL")
        strSQL = "SELECT IDVolumen, LadoFrontal, Altura, Profundidad, Volumen FROM Volumen"
        strSQL += " ORDER BY IDVolumen"
        Resultado = DB.SeleccionaDB(strSQL, "Volumen")
        _Err = DB.Err
        _ErrorStr = DB.ErrorStr
        If Not _Err Then
            Tabla = Resultado.Tables(0)
            ' The list is cleared only after a successful query, so on error it keeps its previous
            ' items.
            ComboBox.Items.Clear()
            If Tabla.Rows.Count > 0 Then
                For Each fila As DataRow In Tabla.Rows
                    ComboBox.Items.Add(fila.Item("LadoFrontal"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = fila.Item("IDVolumen")
                Next
            End If
        End If
        If Not Resultado Is Nothing Then
            Resultado.Dispose()
            Resultado = Nothing
        End If
        If Not Tabla Is Nothing Then
            Tabla.Dispose()
            Tabla = Nothing
        End If
    End Sub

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

    Public Function SeleccionaLlave() As DataSet
        Return _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca() As DataSet
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Keep this column order matched to the indexes in _ComboSeleccion and to TipoBusqueda.
        _ComboBusqueda("IDVolumen, LadoFrontal, Altura, Profundidad, Volumen", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Members take the values 0 to 4 in the same order as the indexes _ComboSeleccion maps to
    ''' column names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDVolumen
        LadoFrontal
        Altura
        Profundidad
        Volumen
    End Enum
End Class
