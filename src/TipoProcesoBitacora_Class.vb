' Maps the TipoProcesoBitacora table to an object with an integer key, a name and an active flag,
' building each SQL statement as text and running it through the connection object that the
' inherited TipoDB returns. Insert, update, delete and key lookup all act on whatever values the
' properties hold at call time, so callers set IDTipoProcesoBitacora (and the other fields) before
' calling. Every data method copies the connection's Err and ErrorStr into the inherited error
' fields, which callers check afterwards. Listing and search read the inherited sort and search
' fields, and the combo helpers turn dropdown positions into column names.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Public Class TipoProcesoBitacora_Class
    Inherits EntidadGenerica_Class
    Private _IDTipoProcesoBitacora As Integer
    Public Property IDTipoProcesoBitacora() As Integer
        Get
            Return _IDTipoProcesoBitacora
        End Get
        Set(ByVal Value As Integer)
            _IDTipoProcesoBitacora = Value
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
    ''' Active flag is kept as text and always written as a quoted string literal.
    ''' </summary>
    Private _Activo As String
    Public Property Activo() As String
        Get
            Return _Activo
        End Get
        Set(ByVal Value As String)
            _Activo = Value
        End Set
    End Property
    ''' <summary>
    ''' Positions 0, 1 and 2 are the indexes a search dropdown hands to ComboSeleccion, in the same
    ''' order as the column list that ComboBusqueda loads.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoProcesoBitacora
        Nombre
        Activo
    End Enum
    ''' <summary>
    ''' Alias variant lists only two columns, matching the shorter list that ComboBusqueda loads
    ''' when bAlias is set.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDTipoProcesoBitacora
        Nombre
    End Enum
    Private Sub _Agrega()
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "INSERT INTO TipoProcesoBitacora(IDTipoProcesoBitacora,Nombre,Activo)"
        ' The integer key goes in unquoted while both text fields have single quotes doubled, so a
        ' name such as O'Brien is stored as 'O''Brien'.
        StrSQL += " VALUES (" & IDTipoProcesoBitacora.ToString
        StrSQL += ",'" & Replace(Nombre, "'", "''")
        StrSQL += "','" & Replace(Activo, "'", "''") & "')"
        ConnSQL.EjecutaDB(StrSQL)
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "DELETE FROM TipoProcesoBitacora"
        StrSQL += " WHERE IDTipoProcesoBitacora = " & IDTipoProcesoBitacora.ToString
        ConnSQL.EjecutaDB(StrSQL)
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "UPDATE TipoProcesoBitacora "
        StrSQL += " SET Nombre = '" & Replace(Nombre, "'", "''") & "',"
        StrSQL += " Activo = '" & Replace(Activo, "'", "''") & "'"
        StrSQL += " WHERE IDTipoProcesoBitacora = " & IDTipoProcesoBitacora.ToString
        ConnSQL.EjecutaDB(StrSQL)
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
    End Sub
    ''' <summary>
    ''' Accepts the sort only when the column is one of the three real columns (or Identificador,
    ''' which exists only when the alias is selected) and the direction is ASC or DESC, ignoring
    ''' case and surrounding spaces.
    ''' </summary>
    Private Function _OrdenValido(ByVal bAlias As Boolean) As Boolean
        Dim Campo As String = CStr(CampoOrdena).Trim()
        Dim Tipo As String = CStr(TipoOrdena).Trim()
        Dim CampoValido As Boolean = String.Equals(Campo, "IDTipoProcesoBitacora", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(Campo, "Nombre", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(Campo, "Activo", StringComparison.OrdinalIgnoreCase) _
            OrElse (bAlias AndAlso String.Equals(Campo, "Identificador", StringComparison.OrdinalIgnoreCase))
        Dim TipoValido As Boolean = String.Equals(Tipo, "ASC", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(Tipo, "DESC", StringComparison.OrdinalIgnoreCase)
        Return CampoValido AndAlso TipoValido
    End Function
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "SELECT IDTipoProcesoBitacora"
        If bAlias Then
            StrSQL += " AS Identificador"
        End If
        StrSQL += " ,Nombre, Activo"
        StrSQL += " FROM TipoProcesoBitacora"
        ' Or evaluates both empty checks, but OrElse then skips _OrdenValido whenever either is
        ' empty, so CStr().Trim never runs on an empty sort field; comparing a string to Nothing
        ' is also true for "".
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(bAlias) Then
            StrSQL += " ORDER BY IDTipoProcesoBitacora"
        Else
            ' Only text that passed the whitelist reaches this line, e.g. CampoOrdena "nombre" and
            ' TipoOrdena "desc" give ORDER BY nombre desc, while "Nombre;x" falls back to the key
            ' order.
            StrSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        _Selecciona = ConnSQL.SeleccionaDB(StrSQL, "TipoProcesoBitacora")
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

    End Function
    Private Function _SeleccionaLlave() As DataSet
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "SELECT IDTipoProcesoBitacora, Nombre, Activo FROM TipoProcesoBitacora"
        StrSQL += " WHERE IDTipoProcesoBitacora = " & IDTipoProcesoBitacora.ToString
        _SeleccionaLlave = ConnSQL.SeleccionaDB(StrSQL, "TipoProcesoBitacora")
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "SELECT IDTipoProcesoBitacora"
        If bAlias Then
            StrSQL += " AS Identificador"
        End If
        StrSQL += " ,Nombre, Activo"
        StrSQL += " FROM TipoProcesoBitacora "
        ' The case labels match what _ComboSeleccion returns without alias; any other CampoBusca
        ' adds no WHERE clause, so every row comes back.
        Select Case CampoBusca
            Case "TipoProcesoBitacora"
                ' Val keeps only the leading number, so "12abc" searches for 12 and "abc" searches
                ' for 0.
                StrSQL += " WHERE IDTipoProcesoBitacora = " & Val(ValorBusca)
            Case "Nombre"
                ' Prefix match: ValorBusca "Ana" becomes LIKE 'Ana%'.
                StrSQL += " WHERE Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Activo"
                StrSQL += " WHERE Activo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not _OrdenValido(bAlias) Then
            StrSQL += " ORDER BY IDTipoProcesoBitacora"
        Else
            StrSQL += " ORDER BY " & CampoOrdena & " " & TipoOrdena
        End If
        _SeleccionaBusca = ConnSQL.SeleccionaDB(StrSQL, "TipoProcesoBitacora")
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()
        ' Loads the row for the current key and copies it back into the properties, turning a
        ' missing row into an error of its own.
        Dim dsTipoProcesoBitacora As DataSet = _SeleccionaLlave()
        Dim dtTipoProcesoBitacora As DataTable
        If Not _Err Then
            dtTipoProcesoBitacora = dsTipoProcesoBitacora.Tables(0)
            If dtTipoProcesoBitacora.Rows.Count > 0 Then
                IDTipoProcesoBitacora = CInt(dtTipoProcesoBitacora.Rows(0).Item("IDTipoProcesoBitacora"))
                Nombre = CStr(dtTipoProcesoBitacora.Rows(0).Item("Nombre"))
                Activo = CStr(dtTipoProcesoBitacora.Rows(0).Item("Activo"))
            Else
                ' An empty result is flagged as an error so that callers such as readIndex can
                ' tell "not found" from a loaded record.
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoProcesoBitacora para el IDTipoProcesoBitacora " + IDTipoProcesoBitacora.ToString
            End If
        End If
        If Not dsTipoProcesoBitacora Is Nothing Then
            dsTipoProcesoBitacora.Dispose()
            dsTipoProcesoBitacora = Nothing
        End If
        ' The table variable stays Nothing when the query failed, so this guard skips the dispose
        ' in that case.
        If Not dtTipoProcesoBitacora Is Nothing Then
            dtTipoProcesoBitacora.Dispose()
            dtTipoProcesoBitacora = Nothing
        End If
    End Sub

    Private Function _Maximo() As Long
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String
        Dim Maximo As Long
        StrSQL = "SELECT Max(IDTipoProcesoBitacora) FROM TipoProcesoBitacora"
        ' Val turns the single value into a number, so a result of 7 yields 7 and a non-numeric or
        ' empty result yields 0.
        Maximo = Val(ConnSQL.CampoDB(StrSQL))
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
        _Maximo = Maximo
    End Function
    ''' <summary>
    ''' Converts a dropdown index into the CampoBusca value that _SeleccionaBusca expects; an index
    ''' with no matching case returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoProcesoBitacora
                    _ComboSeleccion = "TipoProcesoBitacora"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.Activo
                    _ComboSeleccion = "Activo"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoProcesoBitacora
                    _ComboSeleccion = "IDTipoProcesoBitacora"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function
    ''' <summary>
    ''' Fills the list with names as text and keys as values, e.g. row (3, "Carga") becomes an item
    ''' showing Carga with value "3".
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim ConnSQL As Object = TipoDB("strConnSQL")
        Dim StrSQL As String = "SELECT IDTipoProcesoBitacora, Nombre FROM TipoProcesoBitacora"
        StrSQL += " ORDER BY IDTipoProcesoBitacora"
        Dim dsTipoProcesoBitacora As DataSet = ConnSQL.SeleccionaDB(StrSQL, "TipoProcesoBitacora")
        _Err = ConnSQL.Err
        _ErrorStr = ConnSQL.ErrorStr
        Dim dtTipoProcesoBitacora As DataTable
        Dim row As DataRow
        If Not _Err Then
            dtTipoProcesoBitacora = dsTipoProcesoBitacora.Tables(0)
            ' Items are cleared only after a successful query, so on a database error the list
            ' keeps its old items.
            ComboBox.Items.Clear()
            If dtTipoProcesoBitacora.Rows.Count > 0 Then
                For Each row In dtTipoProcesoBitacora.Rows
                    ComboBox.Items.Add(row("Nombre"))
                    ' The value is set on the item just added, which is the last one in the
                    ' collection.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(row("IDTipoProcesoBitacora"))
                Next row
            End If
        End If
        If Not dsTipoProcesoBitacora Is Nothing Then
            dsTipoProcesoBitacora.Dispose()
            dsTipoProcesoBitacora = Nothing
        End If
        If Not dtTipoProcesoBitacora Is Nothing Then
            dtTipoProcesoBitacora.Dispose()
            dtTipoProcesoBitacora = Nothing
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
    ''' The comma-separated list must stay in the same order as TipoBusqueda or TipoBusquedaAlias,
    ''' because ComboSeleccion maps positions back to columns using those enums.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            ' cargamos la enumeración...
            _ComboBusqueda("IDTipoProcesoBitacora, Nombre, Activo", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoProcesoBitacora,Nombre", ddlBusqueda)
        End If
    End Sub
    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function
    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Looks up a name by key with a throwaway instance and returns Nothing when the query fails or
    ''' no row exists.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String
        Dim Proceso As New TipoProcesoBitacora_Class()
        ' The Long key is narrowed to Integer here, so a value beyond the Integer range raises an
        ' OverflowException before any query runs.
        Proceso.IDTipoProcesoBitacora = _ID
        Proceso.SeleccionaProceso()
        If Not Proceso.Err Then
            Return Proceso.Nombre
        Else
            Return Nothing
        End If
    End Function
End Class
