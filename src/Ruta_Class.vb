' Maps rows of the Ruta table, joined to TipoRuta for the type name, onto an entity object and
' runs its insert, update, delete, listing and search statements. Each data method gets a database
' helper from TipoDB("strConnSQL"), builds the SQL text by concatenation, runs it, and then copies
' the helper's Err and ErrorStr into _Err and _ErrorStr, so callers check Err after every call.
' Callers must set IDRuta, and for writes also IDTipoRuta and Nombre, before calling Agrega,
' Modifica, Elimina, SeleccionaLlave or SeleccionaProceso, because those statements read the
' private fields. Listing and search also read the settings CampoBusca, ValorBusca, CampoOrdena
' and TipoOrdena, and each public method passes straight through to its private counterpart.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls

Public Class Ruta_Class

    Inherits EntidadGenerica_Class

#Region " Variables privadas de la instancia "

    ''' <summary>
    ''' Key used in the WHERE clause of delete, update and key lookup; _Agrega inserts it exactly as
    ''' set, since no identifier is generated here.
    ''' </summary>
    Private _IDRuta As Integer
    Private _IDTipoRuta As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Filled only by _SeleccionaProceso from the joined TipoRuta.Nombre column, so it stays empty
    ''' until a load succeeds.
    ''' </summary>
    Private _NombreTipo As String

    ''' <summary>
    ''' Ordinals 0 to 3 are the positions of the search options; _ComboSeleccion turns a position
    ''' into the CampoBusca name that _SeleccionaBusca matches.
    ''' </summary>
    Private Enum TipoBusqueda
        IDRuta
        Nombre
        IDTipoRuta
        TipoRuta
    End Enum
    ''' <summary>
    ''' Reduced set of search options used when bAlias is True; position 0 is IDRuta and position 1
    ''' is Nombre.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDRuta
        Nombre
    End Enum
#End Region

#Region " Propiedades publicas "

    Public Property IDRuta() As Integer

        Get
            IDRuta = _IDRuta
        End Get
        Set(ByVal Value As Integer)
            _IDRuta = Value
        End Set

    End Property
    Public Property IDTipoRuta() As Integer

        Get
            IDTipoRuta = _IDTipoRuta
        End Get
        Set(ByVal Value As Integer)
            _IDTipoRuta = Value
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
    Public ReadOnly Property NombreTipo() As String

        Get
            NombreTipo = _NombreTipo
        End Get

    End Property
#End Region

#Region " Funciones privadas de la instancia "


    Private Sub _Agrega()

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "INSERT INTO Ruta(IDRuta, IDTipoRuta, Nombre)"
        ' Doubling single quotes keeps the name a literal, so O'Brien is sent as 'O''Brien'; both
        ' integers go in through ToString.
        strSQL = strSQL & " VALUES (" & _IDRuta.ToString & "," & _IDTipoRuta.ToString & ",'" & Replace(_Nombre, "'", "''") & "')"

        Call objDB.EjecutaDB(strSQL)
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Elimina()

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "DELETE FROM Ruta"
        ' Removes only the row whose key equals the current _IDRuta; a key that matches nothing
        ' deletes nothing.
        strSQL = strSQL & " WHERE IDRuta = " & _IDRuta.ToString

        Call objDB.EjecutaDB(strSQL)
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Modifica()

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "UPDATE Ruta "
        ' IDRuta is used only to find the row and is never changed, so the key stays fixed across
        ' an update.
        strSQL = strSQL & " SET IDTipoRuta = " & _IDTipoRuta.ToString & ","
        strSQL = strSQL & " Nombre = '" & Replace(_Nombre, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDRuta = " & _IDRuta.ToString

        Call objDB.EjecutaDB(strSQL)
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDRuta"
        ' With bAlias the first column comes back as Identificador instead of IDRuta; the other
        ' columns keep their names.
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        ' Both tables have a Nombre column, so the type name is renamed NombreTipo; the inner join
        ' leaves out routes whose IDTipoRuta has no TipoRuta row.
        strSQL = strSQL & " ,R.Nombre, R.IDTipoRuta, T.Nombre AS NombreTipo"
        strSQL = strSQL & " FROM Ruta AS R INNER JOIN TipoRuta AS T ON R.IDTipoRuta = T.IDTipoRuta"
        strSQL = strSQL & _Ordena()

        _Selecciona = objDB.SeleccionaDB(strSQL, "Ruta")
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr

    End Function

    Private Function _Ordena() As String

        Dim strCampo As String = Trim(CStr(CampoOrdena))
        Dim strTipo As String = Trim(CStr(TipoOrdena))

        ' The sort field is placed into ORDER BY as raw text, so only a word or a bracketed name,
        ' optionally qualified once, is accepted: "R.Nombre" and "[Nombre Tipo]" pass, while
        ' "Nombre;x" falls back to IDRuta.
        If Not Regex.IsMatch(strCampo, "^(\w+|\[[^\[\]]+\])(\.(\w+|\[[^\[\]]+\]))?$") Then
            strCampo = "IDRuta"
        End If
        ' The direction must be empty, ASC or DESC in any letter case; anything else is blanked,
        ' which leaves the database's default ascending order.
        If Not (strTipo = "" OrElse String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)) Then
            strTipo = ""
        End If

        ' Example: field R.Nombre with direction desc gives " ORDER BY R.Nombre desc"; with an
        ' empty direction only a trailing space is added.
        _Ordena = " ORDER BY " & strCampo & " " & strTipo
    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDRuta, R.Nombre, R.IDTipoRuta, T.Nombre AS NombreTipo"
        strSQL = strSQL & " FROM Ruta AS R INNER JOIN TipoRuta AS T ON R.IDTipoRuta = T.IDTipoRuta"
        strSQL = strSQL & " WHERE IDRuta = " & _IDRuta.ToString

        _SeleccionaLlave = objDB.SeleccionaDB(strSQL, "Ruta")
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDRuta"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,R.Nombre, R.IDTipoRuta, T.Nombre AS NombreTipo"
        strSQL = strSQL & " FROM Ruta AS R INNER JOIN TipoRuta AS T ON R.IDTipoRuta = T.IDTipoRuta"
        ' 1 = 1 lets each filter start with " AND"; a CampoBusca that matches no Case adds no
        ' filter, so every joined row is returned.
        strSQL = strSQL & " WHERE 1 = 1"

        Select Case CampoBusca
            Case "IDRuta"
                ' Val keeps only the leading number, so "12abc" becomes 12 and non-numeric text
                ' becomes 0; Str then writes " 12", so only a number reaches the SQL.
                strSQL = strSQL & " AND IDRuta = " & Str(Val(ValorBusca))
            Case "Nombre"
                ' Prefix match: the value "Nor" becomes LIKE 'Nor%'; quotes are doubled, but % and
                ' _ typed by the user still act as wildcards.
                strSQL = strSQL & " AND R.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoRuta"
                strSQL = strSQL & " AND R.IDTipoRuta = " & Str(Val(ValorBusca))
            Case "TipoRuta"
                strSQL = strSQL & " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        strSQL = strSQL & _Ordena()

        _SeleccionaBusca = objDB.SeleccionaDB(strSQL, "Ruta")
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()

        Dim objDS As DataSet
        Dim objTable As DataTable

        ' Loads the row for the current _IDRuta and copies its columns into the fields, including
        ' the otherwise read-only NombreTipo.
        objDS = _SeleccionaLlave()
        If Not _Err Then

            objTable = objDS.Tables(0)
            ' An empty result is reported as an error whose text includes the requested ID, so the
            ' caller sees Err True instead of stale field values.
            If objTable.Rows.Count > 0 Then
                _IDRuta = objTable.Rows(0).Item("IDRuta")
                _Nombre = objTable.Rows(0).Item("Nombre")
                _IDTipoRuta = objTable.Rows(0).Item("IDTipoRuta")
                _NombreTipo = objTable.Rows(0).Item("NombreTipo")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Ruta para el IDRuta " & _IDRuta.ToString
            End If
        End If

        ' The values have already been copied into the fields, so the DataSet and table are
        ' released once the load is done.
        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If

        If Not objTable Is Nothing Then
            objTable.Dispose()
            objTable = Nothing
        End If
    End Sub


    Private Function _Maximo() As Long

        Dim objDB As Object
        Dim strSQL As String

        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT Max(IDRuta) FROM Ruta"

        ' Val(CStr(...)) turns the scalar result into a number and keeps only its leading numeric
        ' part.
        _Maximo = Val(CStr(objDB.CampoDB(strSQL)))
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

    End Function
    ''' <summary>
    ''' Example: bAlias True with position 1 gives "Nombre"; a position outside the chosen enum
    ''' matches no Case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDRuta
                    _ComboSeleccion = "IDRuta"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.IDTipoRuta
                    _ComboSeleccion = "IDTipoRuta"
                Case TipoBusqueda.TipoRuta
                    _ComboSeleccion = "TipoRuta"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDRuta
                    _ComboSeleccion = "IDRuta"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Fills the dropdown with Nombre as the text and IDRuta as the value, in IDRuta order; the
    ''' items are cleared only after a successful query, so on error the old items remain.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As DropDownList)

        Dim objDB As Object
        Dim strSQL As String
        Dim objDS As DataSet
        Dim objTable As DataTable
        Dim objRow As DataRow


        'obtiene el tipo de driver para definir la sintaxis sql
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDRuta, IDTipoRuta, Nombre FROM Ruta"
        strSQL = strSQL & " ORDER BY IDRuta"

        objDS = objDB.SeleccionaDB(strSQL, "Ruta")
        _Err = objDB.Err()
        _ErrorStr = objDB.ErrorStr
        If Not _Err Then

            'se abre la tabla temporal
            objTable = objDS.Tables(0)
            ComboBox.Items.Clear()

            If objTable.Rows.Count > 0 Then
                For Each objRow In objTable.Rows()
                    ComboBox.Items.Add(objRow.Item("Nombre"))
                    ' The value is set on the item just added, which is always the last one in the
                    ' list.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = objRow.Item("IDRuta")
                Next

            End If
        End If

        If Not objDS Is Nothing Then
            objDS.Dispose()
            objDS = Nothing
        End If

        If Not objTable Is Nothing Then
            objTable.Dispose()
            objTable = Nothing
        End If

    End Sub

#End Region

#Region " Funciones publicas de la instancia "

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

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)

        If Not bAlias Then
            ' The names are listed in the same order as the TipoBusqueda and TipoBusquedaAlias
            ' ordinals, so ComboSeleccion can map a selected position back to its name.
            Call _ComboBusqueda("IDRuta, Nombre, IDTipoRuta, TipoRuta", ddlBusqueda)
        Else
            Call _ComboBusqueda("IDRuta,Nombre", ddlBusqueda)
        End If
    End Sub


    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String

        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As DropDownList)

        Call _CargaComboDB(ComboBox)
    End Sub
#End Region

#Region " Funciones publicas compartidas "
    ''' <summary>
    ''' Builds a throwaway instance, loads it by key, and returns the route name, or Nothing when
    ''' the load failed or no row matched.
    ''' </summary>
    Public Shared Function readIndex(ByVal _IDRuta As Integer) As String
        Dim objSeleccion As Ruta_Class

        objSeleccion = New Ruta_Class
        objSeleccion.IDRuta = _IDRuta
        objSeleccion.SeleccionaProceso()
        If Not objSeleccion.Err Then
            readIndex = objSeleccion.Nombre
        Else
            readIndex = Nothing
        End If

    End Function
#End Region

End Class
