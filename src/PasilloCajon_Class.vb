' Maps rows of the PasilloCajon table, keyed by IDBodega, IDAreaCajon and IDPasilloCajon, onto an
' object and back. The key and Nombre properties feed insert, update and delete statements, and
' the select methods join Bodega and AreaCajon to add their names. Each statement is built as
' text: string values pass through _SQLTexto, caller-chosen sort columns pass through _SQLOrden,
' and the text runs on the object returned by TipoDB("strConnSQL"). After every database call,
' that object's Err and ErrorStr are copied into the inherited _Err and _ErrorStr, so callers read
' those for the outcome. SeleccionaProceso loads one row back into the properties, and the combo
' helpers fill drop-down lists from the same data.
Imports System.Data
Imports System
Imports System.Collections.Generic
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.UI.WebControls


Public Class PasilloCajon_Class
    Inherits EntidadGenerica_Class

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region

#Region "Métodos Propiedades"

    ''' <summary>
    ''' Positions in the short search list used when bAlias is True; _ComboSeleccion maps these
    ''' numbers onto TipoBusqueda names so that _SeleccionaBusca recognises them.
    ''' </summary>
    Private Enum TipoBusquedaAlias As Integer
        IDPasilloCajon = 0
        Nombre = 1
    End Enum

    ''' <summary>
    ''' Search fields in the order ComboBusqueda lists them; _SeleccionaBusca compares CampoBusca
    ''' against these member names as strings, not against the numbers.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDBodega = 0
        Bodega = 1
        IDAreaCajon = 2
        AreaCajon = 3
        IDPasilloCajon = 4
        Nombre = 5
    End Enum

    Private _IDBodega As Integer
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get

        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Private _IDAreaCajon As Integer
    Public Property IDAreaCajon() As Integer
        Get
            Return _IDAreaCajon
        End Get

        Set(ByVal Value As Integer)
            _IDAreaCajon = Value
        End Set
    End Property

    ''' <summary>
    ''' The third key part is text, so every statement quotes it, while the two integer keys are
    ''' written unquoted.
    ''' </summary>
    Private _IDPasilloCajon As String
    Public Property IDPasilloCajon() As String
        Get
            Return _IDPasilloCajon
        End Get

        Set(ByVal Value As String)
            _IDPasilloCajon = Value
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
    ''' Filled only by _SeleccionaProceso from the joined Bodega row; it stays Nothing until a
    ''' successful load.
    ''' </summary>
    Private _NombreBodega As String
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the joined AreaCajon row.
    ''' </summary>
    Private _NombreAreaCajon As String
    Public ReadOnly Property NombreAreaCajon() As String
        Get
            Return _NombreAreaCajon
        End Get
    End Property

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, for example A'B
    ''' becomes A''B.
    ''' </summary>
    Private Shared Function _SQLTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Builds an ORDER BY list by splitting on commas and dots and bracketing each part; existing
    ''' brackets are stripped and inner ] doubled. For example "P.Nombre, IDBodega" with "desc"
    ''' gives "[P].[Nombre], [IDBodega] DESC". Any Tipo other than DESC, ignoring case, yields ASC,
    ''' and a Nothing Campo is treated as empty.
    ''' </summary>
    Private Shared Function _SQLOrden(ByVal Campo As String, ByVal Tipo As String) As String
        Dim Columnas As New List(Of String)
        For Each Columna As String In If(Campo, "").Split(","c)
            Dim Partes As New List(Of String)
            For Each Parte As String In Columna.Trim().Split("."c)
                Partes.Add("[" & Parte.Trim().Trim("["c, "]"c).Replace("]", "]]") & "]")
            Next
            Columnas.Add(String.Join(".", Partes))
        Next
        Dim Sentido As String = If(String.Equals(Trim(Tipo), "DESC", StringComparison.OrdinalIgnoreCase), "DESC", "ASC")
        Return String.Join(", ", Columnas) & " " & Sentido
    End Function

    Private Sub _Agrega()
        Dim db As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' All four columns are written, including both name-free integer keys; the referenced
        ' Bodega and AreaCajon rows are not checked here.
        StrSQL = "INSERT INTO PasilloCajon("
        StrSQL = StrSQL & "IDBodega, IDAreaCajon, IDPasilloCajon, Nombre)"
        StrSQL = StrSQL & " VALUES ("
        StrSQL = StrSQL & Me.IDBodega.ToString & ","
        StrSQL = StrSQL & Me.IDAreaCajon.ToString & ",'"
        StrSQL = StrSQL & _SQLTexto(Me.IDPasilloCajon) & "',"
        StrSQL = StrSQL & "'" & _SQLTexto(Me.Nombre) & "')"

        db.EjecutaDB(StrSQL)

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    Private Sub _Elimina()
        Dim db As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Deletes by the full composite key, so exactly the row whose three key values match is
        ' targeted; zero values are still written into the WHERE clause.
        StrSQL = "DELETE FROM PasilloCajon"
        StrSQL = StrSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSQL = StrSQL & " AND IDAreaCajon = " & Me.IDAreaCajon.ToString
        StrSQL = StrSQL & " AND IDPasilloCajon = '" & _SQLTexto(Me.IDPasilloCajon) & "'"

        db.EjecutaDB(StrSQL)

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    Private Sub _Modifica()
        Dim db As Object = TipoDB("strConnSQL")
        Dim StrSQL As String

        ' Only Nombre changes; the three key properties locate the row and cannot be altered
        ' through this method.
        StrSQL = "UPDATE PasilloCajon"
        StrSQL = StrSQL & " SET Nombre = " & "'" & _SQLTexto(Me.Nombre) & "'"
        StrSQL = StrSQL & " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSQL = StrSQL & " AND IDAreaCajon = " & Me.IDAreaCajon.ToString
        StrSQL = StrSQL & " AND IDPasilloCajon = '" & _SQLTexto(Me.IDPasilloCajon) & "'"

        db.EjecutaDB(StrSQL)

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

    End Sub

    ''' <summary>
    ''' Lists aisles with their warehouse and area names, filtered by whichever key properties are
    ''' set. With bAlias the IDPasilloCajon column is renamed Identificador.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim db As Object = TipoDB("strConnSQL") 'objeto de conexion a BD
        Dim StrSQL As String

        StrSQL = "SELECT P.IDBodega, B.Nombre AS NombreBodega,"
        StrSQL += " P.IDAreaCajon, A.Nombre AS NombreAreaCajon, IDPasilloCajon"
        If bAlias Then StrSQL += " AS Identificador"
        StrSQL += " ,P.Nombre"
        StrSQL += " FROM Bodega AS B"
        StrSQL += " INNER JOIN AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        StrSQL += " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon"
        ' The always-true condition lets every optional filter below start with AND.
        StrSQL += " WHERE 1 = 1"
        ' Zero in an integer key and Nothing in IDPasilloCajon mean no filter; in VB string
        ' comparison an empty string also counts as Nothing.
        If Me.IDBodega <> 0 Then StrSQL += " AND P.IDBodega = " & Me.IDBodega.ToString
        If Me.IDAreaCajon <> 0 Then StrSQL += " AND P.IDAreaCajon = " & Me.IDAreaCajon.ToString
        If Me.IDPasilloCajon <> Nothing Then StrSQL += " AND P.IDPasilloCajon = '" & _SQLTexto(Me.IDPasilloCajon) & "'"

        ' The caller's sort is used only when both column and direction are set; otherwise rows
        ' come in key order.
        If Me.CampoOrdena <> Nothing And Me.TipoOrdena <> Nothing Then
            StrSQL = StrSQL & " ORDER BY " & _SQLOrden(Me.CampoOrdena, Me.TipoOrdena)
        Else
            StrSQL += " ORDER BY P.IDBodega, P.IDAreaCajon, IDPasilloCajon"
        End If

        Dim rDataSet As DataSet = db.SeleccionaDB(StrSQL, "PasilloCajon")

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return rDataSet
    End Function

    ''' <summary>
    ''' Looks up one row by all three key values, applying them even when zero or empty, unlike
    ''' _Selecciona.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object = TipoDB("strConnSQL") 'objeto de conexion a BD
        Dim StrSQL As String

        StrSQL = "SELECT P.IDBodega, B.Nombre AS NombreBodega,"
        StrSQL += " P.IDAreaCajon, A.Nombre AS NombreAreaCajon, IDPasilloCajon, P.Nombre"
        StrSQL += " FROM Bodega AS B INNER JOIN AreaCajon AS A ON B.IDBodega = A.IDBodega"
        StrSQL += " INNER JOIN PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon"
        StrSQL += " WHERE P.IDBodega = " & Me.IDBodega.ToString
        StrSQL += " AND P.IDAreaCajon = " & Me.IDAreaCajon.ToString
        StrSQL += " AND IDPasilloCajon = '" & _SQLTexto(Me.IDPasilloCajon) & "'"

        Dim oDataSet As DataSet = db.SeleccionaDB(StrSQL, "PasilloCajon")

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return oDataSet
    End Function

    ''' <summary>
    ''' Like _Selecciona, but adds one search condition chosen by CampoBusca and always orders by
    ''' CampoOrdena and TipoOrdena.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim db As Object = TipoDB("strConnSQL") 'objeto de conexion a BD
        Dim StrSQL As String

        StrSQL = "SELECT  P.IDBodega, B.Nombre AS NombreBodega, P.IDAreaCajon, A.Nombre AS NombreAreaCajon, P.IDPasilloCajon"
        If bAlias Then StrSQL += " AS    Identificador"
        StrSQL += " ,P.Nombre"
        StrSQL += " FROM Bodega AS B INNER JOIN AreaCajon AS A ON B.IDBodega = A.IDBodega INNER JOIN"
        StrSQL += " PasilloCajon AS P ON A.IDBodega = P.IDBodega AND A.IDAreaCajon = P.IDAreaCajon"
        StrSQL += " WHERE 1 = 1"
        If Me.IDBodega <> 0 Then StrSQL += " AND P.IDBodega = " & Me.IDBodega.ToString
        If Me.IDAreaCajon <> 0 Then StrSQL += " AND P.IDAreaCajon = " & Me.IDAreaCajon.ToString

        ' A CampoBusca matching no TipoBusqueda name adds no condition. ID fields go through Val,
        ' so "12abc" filters on 12 and non-numeric text on 0. Text fields use a prefix match:
        ' ValorBusca "Pa" becomes LIKE 'Pa%'. A key filter from the properties and the same search
        ' field may both apply, ANDed together.
        Select Case Me.CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                StrSQL += " AND P.IDBodega = " & Val(Me.ValorBusca).ToString
            Case TipoBusqueda.Bodega.ToString
                StrSQL += " AND B.Nombre LIKE '" & _SQLTexto(Me.ValorBusca) & "%'"
            Case TipoBusqueda.IDAreaCajon.ToString
                StrSQL += " AND P.IDAreaCajon = " & Val(Me.ValorBusca).ToString
            Case TipoBusqueda.AreaCajon.ToString
                StrSQL += " AND A.Nombre LIKE '" & _SQLTexto(Me.ValorBusca) & "%'"
            Case TipoBusqueda.IDPasilloCajon.ToString
                StrSQL += " AND IDPasilloCajon LIKE '" & _SQLTexto(Me.ValorBusca) & "%'"
            Case TipoBusqueda.Nombre.ToString
                StrSQL += " AND P.Nombre LIKE '" & _SQLTexto(Me.ValorBusca) & "%'"
        End Select

        StrSQL = StrSQL & " ORDER BY " & _SQLOrden(Me.CampoOrdena, Me.TipoOrdena)

        Dim rDataSet As DataSet = db.SeleccionaDB(StrSQL, "PasilloCajon")

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        Return rDataSet
    End Function

    ''' <summary>
    ''' Uses the exact key lookup only when all three keys are set. Otherwise it falls back to
    ''' _Selecciona(False); passing False keeps the column named IDPasilloCajon so the row read
    ''' below finds it.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDataSet As DataSet
        If Me.IDBodega <> Nothing And Me.IDAreaCajon <> Nothing And Me.IDPasilloCajon <> Nothing Then
            oDataSet = Me._SeleccionaLlave()
        Else
            oDataSet = Me._Selecciona(False)
        End If

        Dim oDataTable As DataTable = Nothing
        ' When the query failed, the table stays Nothing and the properties keep their old values.
        If Me._Err = False Then
            oDataTable = oDataSet.Tables(0)

            ' Only the first row is loaded, so with a partial key the first match in key order
            ' wins and overwrites the key properties.
            If oDataTable.Rows.Count > 0 Then
                Me.IDBodega = oDataTable.Rows(0)("IDBodega")
                Me._NombreBodega = oDataTable.Rows(0)("NombreBodega")
                Me.IDAreaCajon = oDataTable.Rows(0)("IDAreaCajon")
                Me._NombreAreaCajon = oDataTable.Rows(0)("NombreAreaCajon")
                Me.IDPasilloCajon = oDataTable.Rows(0)("IDPasilloCajon")
                Me.Nombre = oDataTable.Rows(0)("Nombre")
            Else
                Me._Err = True
                Me._ErrorStr = "Falta información en la entidad PasilloCajon" &
                               " para el IDBodega " & Me.IDBodega.ToString &
                               " y para el IDAreaCajon " & Me.IDAreaCajon.ToString &
                               " y para el IDPasilloCajon " & Me.IDPasilloCajon
            End If
        End If

        If Not oDataSet Is Nothing Then oDataSet.Dispose()
        oDataSet = Nothing

        If Not oDataTable Is Nothing Then oDataTable.Dispose()
        oDataTable = Nothing

    End Sub

    ''' <summary>
    ''' Turns a list position into the search-field name that _SeleccionaBusca expects; a position
    ''' with no match returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        _ComboSeleccion = Nothing

        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega : _ComboSeleccion = TipoBusqueda.IDBodega.ToString
                Case TipoBusqueda.Bodega : _ComboSeleccion = TipoBusqueda.Bodega.ToString
                Case TipoBusqueda.IDAreaCajon : _ComboSeleccion = TipoBusqueda.IDAreaCajon.ToString
                Case TipoBusqueda.AreaCajon : _ComboSeleccion = TipoBusqueda.AreaCajon.ToString
                Case TipoBusqueda.IDPasilloCajon : _ComboSeleccion = TipoBusqueda.IDPasilloCajon.ToString
                Case TipoBusqueda.Nombre : _ComboSeleccion = TipoBusqueda.Nombre.ToString
            End Select
        Else
            Select Case Seleccion
                ' Alias positions 0 and 1 map to TipoBusqueda names, not TipoBusquedaAlias ones,
                ' because _SeleccionaBusca only compares against TipoBusqueda.
                Case TipoBusquedaAlias.IDPasilloCajon : _ComboSeleccion = TipoBusqueda.IDPasilloCajon.ToString
                Case TipoBusquedaAlias.Nombre : _ComboSeleccion = TipoBusqueda.Nombre.ToString
            End Select
        End If
    End Function

    ''' <summary>
    ''' Fills the list with the aisles of the current warehouse and area, showing Nombre with
    ''' IDPasilloCajon as each item's value.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim db As Object = TipoDB("strConnSQL")
        Dim rDataSet As DataSet 'Conjunto de tablas
        Dim rDataTable As DataTable 'Tabla
        Dim rDataRow As DataRow 'Renglón
        Dim StrSQL As String

        StrSQL = "SELECT IDBodega, IDAreaCajon, IDPasilloCajon, Nombre FROM PasilloCajon"
        ' Both filters are always applied, so unset keys become "= 0" and match only rows stored
        ' with zero.
        StrSQL += " WHERE IDBodega = " & Me.IDBodega.ToString
        StrSQL += " AND IDAreaCajon = " & Me.IDAreaCajon.ToString
        StrSQL += " ORDER BY IDBodega, IDAreaCajon, IDPasilloCajon"

        rDataSet = db.SeleccionaDB(StrSQL, "PasilloCajon")

        Me._Err = db.Err
        Me._ErrorStr = db.ErrorStr

        ' The list is cleared only after a successful query, so on failure its previous items
        ' remain.
        If Me._Err = False Then
            rDataTable = rDataSet.Tables(0)
            ComboBox.Items.Clear()

            If rDataTable.Rows.Count > 0 Then
                For Each rDataRow In rDataTable.Rows
                    ComboBox.Items.Add(rDataRow("Nombre"))
                    ' The value is set on the item just added, found as the last one in the list.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = rDataRow("IDPasilloCajon")
                Next
            End If
        End If

        If Not rDataSet Is Nothing Then rDataSet.Dispose()
        rDataSet = Nothing

        If Not rDataTable Is Nothing Then rDataTable.Dispose()
        rDataTable = Nothing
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

    ''' <summary>
    ''' Passes the search-field names as one comma-separated string, in the same order as the enum
    ''' values that ComboSeleccion accepts.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda(TipoBusqueda.IDBodega.ToString _
                        & ", " & TipoBusqueda.Bodega.ToString _
                        & ", " & TipoBusqueda.IDAreaCajon.ToString _
                        & ", " & TipoBusqueda.AreaCajon.ToString _
                        & ", " & TipoBusqueda.IDPasilloCajon.ToString _
                        & ", " & TipoBusqueda.Nombre.ToString _
                        , ddlBusqueda)
        Else
            _ComboBusqueda(TipoBusquedaAlias.IDPasilloCajon.ToString _
                        & "," & TipoBusquedaAlias.Nombre.ToString _
                        , ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Returns the Nombre for a full key, or Nothing when the load fails or finds no row. The Long
    ''' arguments are narrowed into Integer properties, so values outside the Integer range raise an
    ''' overflow.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDAreaCajon As Long, ByVal _IDPasilloCajon As String) As String
        Dim PasilloCajon As New PasilloCajon_Class

        PasilloCajon.IDBodega = _IDBodega
        PasilloCajon.IDAreaCajon = _IDAreaCajon
        PasilloCajon.IDPasilloCajon = _IDPasilloCajon

        ' With all three keys set, this runs the exact key lookup, so a match means that row's
        ' name is returned.
        PasilloCajon.SeleccionaProceso()

        If (PasilloCajon.Err = 0) Then
            readIndex = PasilloCajon.Nombre
        Else
            readIndex = Nothing
        End If
    End Function
#End Region

End Class
