' Reads and writes rows of the Nave table, keyed by the pair IDBodega and IDNave, by building SQL
' text and running it through the database object returned by TipoDB("strConnSQL"). The properties
' are both the inputs that each query reads and the outputs that _SeleccionaProceso fills, so
' callers set the key before calling. After every database call, Err and ErrorStr are copied from
' that object, so callers check Err after each call. Each public method only forwards to its
' private underscore counterpart, and readIndex wraps the key lookup in one shared call.
Option Explicit On

Imports System
Imports System.Data
Imports System.Web.UI.WebControls

Imports Microsoft.VisualBasic

Public Class Nave_Class : Inherits EntidadGenerica_Class

#Region "Declaraciones"
    'Enumeraciones  
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDNave = 2
        Nombre = 3
    End Enum

    ''' <summary>
    ''' Used when bAlias is set; positions 0 and 1 match the short list "IDNave,Nombre".
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDNave = 0
        Nombre = 1
    End Enum

    'Propiedades de la entidad Nave
    Private _IDBodega As Integer
    ''' <summary>
    ''' Together with _IDBodega this forms the composite key used by every insert, delete, update
    ''' and key lookup.
    ''' </summary>
    Private _IDNave As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Only _SeleccionaProceso sets this, from the join with Bodega, which is why NombreBodega has
    ''' no setter.
    ''' </summary>
    Private _NombreBodega As String
#End Region

#Region "Propiedades"
    Public Property IDBodega As Integer
        Get
            Return _IDBodega
        End Get
        Set(value As Integer)
            _IDBodega = value
        End Set
    End Property

    Public Property IDNave As Integer
        Get
            Return _IDNave
        End Get
        Set(value As Integer)
            _IDNave = value
        End Set
    End Property

    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            _Nombre = value
        End Set
    End Property

    Public ReadOnly Property NombreBodega As String
        Get
            Return _NombreBodega
        End Get
    End Property

#End Region

#Region "Procedimientos y Funciones de Entidad"

    ''' <summary>
    ''' No IDNave is generated here, so both key values must already be set; the current Maximo
    ''' result for the same IDBodega, plus one, is one way to choose a free number.
    ''' </summary>
    Private Sub _Agrega()
        Dim SQLInsert As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLInsert = "INSERT INTO Nave(IDBodega, IDNave, Nombre)"
        ' Single quotes in Nombre are doubled, so O'Hara is sent as 'O''Hara'.
        SQLInsert = SQLInsert & " VALUES (" & IDBodega.ToString & "," & IDNave.ToString & ",'" & Replace(Nombre, "'", "''") & "')"

        Call strKey.EjecutaDB(SQLInsert)
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

    End Sub

    ''' <summary>
    ''' Both key parts are required, so only the row for this exact warehouse and Nave number is
    ''' removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim SQLDelete As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLDelete = "DELETE FROM Nave"
        SQLDelete = SQLDelete & " WHERE IDBodega = " & IDBodega.ToString
        SQLDelete = SQLDelete & " AND IDNave = " & IDNave.ToString

        Call strKey.EjecutaDB(SQLDelete)
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

    End Sub

    ''' <summary>
    ''' Only Nombre changes; IDBodega and IDNave just locate the row, so this method can't move a
    ''' Nave to another key.
    ''' </summary>
    Private Sub _Modifica()
        Dim SQLUpdate As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLUpdate = "UPDATE Nave"
        SQLUpdate = SQLUpdate & " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
        SQLUpdate = SQLUpdate & " WHERE IDBodega = " & IDBodega.ToString
        SQLUpdate = SQLUpdate & " AND IDNave = " & IDNave.ToString

        Call strKey.EjecutaDB(SQLUpdate)
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

    End Sub

    ''' <summary>
    ''' IDBodega = 0 means no warehouse filter, which returns every Nave with its warehouse name.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim SQLSelect As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLSelect = "SELECT N.IDBodega, B.Nombre NombreBodega, IDNave"

        ' With bAlias the IDNave column comes back named Identificador instead.
        If bAlias Then
            SQLSelect = SQLSelect & " AS Identificador"
        End If
        SQLSelect = SQLSelect & " ,N.Nombre"
        SQLSelect = SQLSelect & " FROM Nave AS N INNER JOIN Bodega AS B ON N.IDBodega = B.IDBodega"
        ' The always-true condition lets each optional filter start with AND.
        SQLSelect = SQLSelect & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            SQLSelect = SQLSelect & " AND N.IDBodega = " & IDBodega.ToString
        End If

        ' CampoOrdena and TipoOrdena are pasted in as they are, so they must already hold a valid
        ' column and direction.
        SQLSelect = SQLSelect & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        _Selecciona = strKey.SeleccionaDB(SQLSelect, "Nave")
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

    End Function

    ''' <summary>
    ''' Unlike _Selecciona, a zero key is not a wildcard here; it is matched literally.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim SQLSelect As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLSelect = "SELECT N.IDBodega, B.Nombre AS NombreBodega, N.IDNave, N.Nombre"
        SQLSelect = SQLSelect & " FROM Nave AS N INNER JOIN Bodega AS B ON N.IDBodega = B.IDBodega "
        SQLSelect = SQLSelect & " WHERE N.IDBodega = " & IDBodega.ToString
        SQLSelect = SQLSelect & " AND IDNave = " & IDNave.ToString

        _SeleccionaLlave = strKey.SeleccionaDB(SQLSelect, "Nave")
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

    End Function

    ''' <summary>
    ''' Builds the same query as _Selecciona, plus at most one filter chosen by CampoBusca; an
    ''' unrecognised CampoBusca adds no filter.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim SQLSelect As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLSelect = "SELECT N.IDBodega, B.Nombre AS NombreBodega, N.IDNave"

        If bAlias Then
            SQLSelect = SQLSelect & " AS Identificador"
        End If
        SQLSelect = SQLSelect & " ,N.Nombre"
        SQLSelect = SQLSelect & " FROM Nave AS N INNER JOIN Bodega AS B ON N.IDBodega = B.IDBodega"
        SQLSelect = SQLSelect & " WHERE 1 = 1"

        If IDBodega <> 0 Then
            SQLSelect = SQLSelect & " AND N.IDBodega = " & IDBodega.ToString
        End If

        SQLSelect = SQLSelect & " AND N.IDBodega = B.IDBodega"
        Select Case CampoBusca
            Case "IDBodega"
                ' Val keeps the leading number, so "12abc" searches for 12 and non-numeric text
                ' searches for 0.
                SQLSelect = SQLSelect & " AND N.IDBodega = " & CStr(Val(ValorBusca))
            Case "Bodega"
                ' Text fields match by prefix: ValorBusca "Nor" finds names that start with "Nor".
                SQLSelect = SQLSelect & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDNave"
                SQLSelect = SQLSelect & " AND IDNave = " & CStr(Val(ValorBusca))
            Case "Nombre"
                SQLSelect = SQLSelect & " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        SQLSelect = SQLSelect & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        _SeleccionaBusca = strKey.SeleccionaDB(SQLSelect, "Nave")
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the row for the current key into the properties; if no row exists, Err is set and the
    ''' properties keep the values they had.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim réNave As DataSet = _SeleccionaLlave()
        Dim réTabla As DataTable

        If Not _Err Then
            réTabla = réNave.Tables(0)
            If réTabla.Rows.Count > 0 Then
                ' The first row is taken, since the key query can return at most one row per key
                ' pair.
                IDBodega = CInt(réTabla.Rows(0)("IDBodega"))
                _NombreBodega = CStr(réTabla.Rows(0)("NombreBodega"))
                IDNave = CInt(réTabla.Rows(0)("IDNave"))
                Nombre = CStr(réTabla.Rows(0)("Nombre"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Nave para el IDBodega " & IDBodega.ToString & " y para el IDNave " & IDNave.ToString
            End If
        End If

        If Not réNave Is Nothing Then
            réNave.Dispose()
            réNave = Nothing
        End If
        If Not réTabla Is Nothing Then
            réTabla.Dispose()
            réTabla = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns the largest IDNave under the current IDBodega; with rows 1, 2 and 5 it gives 5.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim SQLMaximo As String
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLMaximo = "SELECT Max(IDNave) FROM Nave"
        SQLMaximo = SQLMaximo & " WHERE IDBodega = " & IDBodega.ToString

        ' The field is converted to text and then read with Val, so a numeric string such as "7"
        ' becomes 7.
        _Maximo = CLng(Val(CStr(strKey.CampoDB(SQLMaximo))))
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr
    End Function

#End Region

#Region "Procedimienmtos y Funciones Adicionales"

    ''' <summary>
    ''' An index outside the enum's range matches no case, so the function returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega : _ComboSeleccion = "IDBodega"
                Case TipoBusqueda.Bodega : _ComboSeleccion = "Bodega"
                Case TipoBusqueda.IDNave : _ComboSeleccion = "IDNave"
                Case TipoBusqueda.Nombre : _ComboSeleccion = "Nombre"

            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDNave : _ComboSeleccion = "IDNave"
                Case TipoBusquedaAlias.Nombre : _ComboSeleccion = "Nombre"
            End Select

        End If
    End Function

    ''' <summary>
    ''' Lists only the Nave rows of the current IDBodega, showing Nombre and storing IDNave as the
    ''' item value.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)
        Dim SQLCombo As String
        Dim réNave As DataSet
        Dim réTabla As DataTable
        Dim réEntidad As DataRow
        Dim strKey As Object = TipoDB("strConnSQL")

        SQLCombo = "SELECT IDBodega, IDNave, Nombre FROM Nave"
        SQLCombo = SQLCombo & " WHERE IDBodega = " & IDBodega.ToString
        SQLCombo = SQLCombo & " ORDER BY IDBodega, IDNave"

        réNave = strKey.SeleccionaDB(SQLCombo, "Nave")
        _Err = strKey.Err
        _ErrorStr = strKey.ErrorStr

        ' The list is cleared only after a successful query, so on a database error it keeps its
        ' previous items.
        If Not _Err Then
            réTabla = réNave.Tables(0)
            ComboBox.Items.Clear()
            If réTabla.Rows.Count > 0 Then
                For Each réEntidad In réTabla.Rows
                    ComboBox.Items.Add(réEntidad("Nombre"))
                    ' Add sets Nombre as both text and value, so this line replaces the value of
                    ' the item just added with its IDNave.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(réEntidad("IDNave"))
                Next réEntidad
            End If
        End If

        If Not réNave Is Nothing Then
            réNave.Dispose()
            réNave = Nothing
        End If
        If Not réTabla Is Nothing Then
            réTabla.Dispose()
            réTabla = Nothing
        End If

    End Sub

#End Region

#Region "Procedimientos y Funciones Públicas de Entidad"

    Public Sub Agrega()
        Call _Agrega()
    End Sub

    Public Sub Elimina()
        Call _Elimina()
    End Sub

    Public Sub Modifica()
        Call _Modifica()
    End Sub

    Public Function Selecciona(Optional ByVal bAlias As Boolean = False) As DataSet
        Selecciona = _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        Call _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

#End Region

#Region "Procedimientos y Funciones Públicas Adicionales"

    ''' <summary>
    ''' The order of the names must stay in step with TipoBusqueda and TipoBusquedaAlias so that
    ''' ComboSeleccion turns the chosen index back into the right field.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            Call _ComboBusqueda("IDBodega, Bodega, IDNave, Nombre", ddlBusqueda)
        Else
            Call _ComboBusqueda("IDNave,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)
        Call _CargaComboDB(ComboBox)
    End Sub

#End Region

    ''' <summary>
    ''' CInt narrows the Long arguments, so values outside the Integer range throw an overflow
    ''' error. Returns Nothing when the row is missing or the query fails.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDBodega As Long, ByVal _IDNave As Long) As String
        Dim c As New Nave_Class
        c.IDBodega = CInt(_IDBodega)
        c.IDNave = CInt(_IDNave)
        c.SeleccionaProceso()
        If Not c.Err Then
            Return c.Nombre
        End If
        Return Nothing
    End Function

End Class
