' Maps one row of the Area table, identified by the composite key IDBodega, IDNave and IDArea,
' onto properties, and builds the SQL text that inserts, updates, deletes and queries those rows.
' Every database routine gets a connection object from TipoDB("strConnSQL"), runs its statement,
' and then copies that object's Err and ErrorStr into the inherited _Err and _ErrorStr. Callers
' therefore check Err after each call. Queries join Bodega and Nave so that their names come back
' with each area. SeleccionaProceso loads one row back into the properties. The combo helpers feed
' dropdown lists and turn a selected index into a search field name.
Option Explicit On

Public Class Area_Class
    Inherits EntidadGenerica_Class

    Private _IDBodega As Integer
    Private _IDNave As Integer
    Private _IDArea As Integer
    Private _Nombre As String
    ''' <summary>
    ''' Filled only by _SeleccionaProceso, from the joined Bodega row; it is exposed read-only.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreNave As String

    ''' <summary>
    ''' The member order fixes the index that _ComboSeleccion maps to a field name, starting at 0,
    ''' so 3 maps to "Nave". It must match the order of the list passed to _ComboBusqueda.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDNave
        Nave
        IDArea
        Nombre
    End Enum

    Private Enum TipoBusquedaAlias
        IDArea
        Nombre
    End Enum

    ''' <summary>
    ''' Checks the inherited CampoOrdena and TipoOrdena before CampoOrdena is pasted into an ORDER
    ''' BY clause. TipoOrdena may be empty, ASC or DESC in any case. CampoOrdena must be a comma
    ''' list of optionally bracketed and alias-qualified names, each with an optional direction.
    ''' "A.Nombre DESC, IDArea" passes, while an empty CampoOrdena fails because \w+ needs at least
    ''' one character.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strDireccion As String = Trim(TipoOrdena & "")
        If strDireccion <> "" AndAlso Not String.Equals(strDireccion, "ASC", StringComparison.OrdinalIgnoreCase) _
            AndAlso Not String.Equals(strDireccion, "DESC", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        Return System.Text.RegularExpressions.Regex.IsMatch(CampoOrdena & "", _
            "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Public Sub New()
    End Sub

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property

    Public Property IDNave() As Integer
        Get
            Return _IDNave
        End Get
        Set(ByVal Value As Integer)
            _IDNave = Value
        End Set
    End Property

    Public Property IDArea() As Integer
        Get
            Return _IDArea
        End Get
        Set(ByVal Value As Integer)
            _IDArea = Value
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

    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreNave() As String
        Get
            Return _NombreNave
        End Get
    End Property

    ''' <summary>
    ''' The caller supplies IDArea as well; nothing here computes it. Single quotes in Nombre are
    ''' doubled, so O'Neil becomes 'O''Neil'.
    ''' </summary>
    Private Sub _Agrega()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "INSERT INTO Area(IDBodega, IDNave, IDArea, Nombre)"
        strSQL = strSQL & " VALUES (" _
                & IDBodega.ToString() & "," _
                & IDNave.ToString() & "," _
                & IDArea.ToString() & ",'" _
                & Replace(Nombre, "'", "''") & "')"
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' The delete is limited by all three key parts, so at most the matching area of that warehouse
    ''' and bay is removed.
    ''' </summary>
    Private Sub _Elimina()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "DELETE FROM Area"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString()
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString()
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Only Nombre changes; the three key properties select the row.
    ''' </summary>
    Private Sub _Modifica()
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "UPDATE Area"
        strSQL = strSQL & " SET Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString()
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString()
        db.EjecutaDB(strSQL)
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Sub

    ''' <summary>
    ''' Each of the three IDs filters only when it is nonzero, so with all three at 0 every area is
    ''' returned. With bAlias set, the IDArea column comes back named Identificador instead.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDNave, N.Nombre AS NombreNave, A.IDArea"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,A.Nombre"
        strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND A.IDBodega = " & IDBodega.ToString()
        End If
        If IDNave <> 0 Then
            strSQL = strSQL & " AND A.IDNave = " & IDNave.ToString()
        End If
        If IDArea <> 0 Then
            strSQL = strSQL & " AND A.IDArea = " & IDArea.ToString()
        End If
        ' Comparing a String with Nothing treats Nothing as "", so here both CampoOrdena and
        ' TipoOrdena must be non-empty as well as valid. Otherwise the fixed key order is used.
        If CampoOrdena <> Nothing And TipoOrdena <> Nothing And _OrdenValido() Then
            strSQL = strSQL & " ORDER BY " & CampoOrdena
            ' TipoOrdena is appended only when CampoOrdena does not already end in a direction.
            ' "A.Nombre" with ASC gives "ORDER BY A.Nombre ASC", while "A.Nombre DESC" is kept as
            ' is.
            If Not System.Text.RegularExpressions.Regex.IsMatch(CampoOrdena & "", "(\w|\])\s+(ASC|DESC)\s*$", _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                strSQL = strSQL & " " & TipoOrdena
            End If
        Else
            strSQL = strSQL & " ORDER BY A.IDBodega, A.IDNave, IDArea"
        End If
        _Selecciona = db.SeleccionaDB(strSQL, "Area")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Filters on all three key values even when they are 0, so it expects a full key and returns
    ''' at most the rows for that key.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDNave, N.Nombre AS NombreNave, IDArea, A.Nombre"
        strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave"
        strSQL = strSQL & " WHERE A.IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND A.IDNave = " & IDNave.ToString()
        strSQL = strSQL & " AND IDArea = " & IDArea.ToString()
        _SeleccionaLlave = db.SeleccionaDB(strSQL, "Area")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Like _Selecciona, but it also applies the inherited CampoBusca and ValorBusca as one extra
    ''' condition. An unrecognised CampoBusca adds no condition.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim db As Object
        Dim strSQL As String
        db = TipoDB("strConnSQL")
        strSQL = "SELECT A.IDBodega, B.Nombre AS NombreBodega, A.IDNave, N.Nombre AS NombreNave, IDArea"
        If bAlias Then
            strSQL = strSQL & " AS Identificador"
        End If
        strSQL = strSQL & " ,A.Nombre"
        strSQL = strSQL & " FROM Bodega AS B INNER JOIN"
        strSQL = strSQL & " Nave AS N ON B.IDBodega = N.IDBodega INNER JOIN"
        strSQL = strSQL & " Area AS A ON N.IDBodega = A.IDBodega AND N.IDNave = A.IDNave"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND A.IDBodega = " & IDBodega.ToString()
        End If
        If IDNave <> 0 Then
            strSQL = strSQL & " AND A.IDNave = " & IDNave.ToString()
        End If
        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads leading digits and yields 0 for text that does not start with a
                ' number, so "12abc" filters on 12 and "" filters on 0.
                strSQL = strSQL & " AND A.IDBodega = " & CLng(Val(ValorBusca))
            Case "Bodega"
                ' Name searches are prefix matches: "Al" becomes LIKE 'Al%'.
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDNave"
                strSQL = strSQL & " AND A.IDNave = " & CLng(Val(ValorBusca))
            Case "Nave"
                strSQL = strSQL & " AND N.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDArea"
                strSQL = strSQL & " AND IDArea = " & CLng(Val(ValorBusca))
            Case "Nombre"
                strSQL = strSQL & " AND A.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select
        ' Unlike _Selecciona, only _OrdenValido is checked here, so an empty TipoOrdena still
        ' allows a custom order.
        If _OrdenValido() Then
            strSQL = strSQL & " ORDER BY " & CampoOrdena
            If Not System.Text.RegularExpressions.Regex.IsMatch(CampoOrdena & "", "(\w|\])\s+(ASC|DESC)\s*$", _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                strSQL = strSQL & " " & TipoOrdena
            End If
        Else
            strSQL = strSQL & " ORDER BY A.IDBodega, A.IDNave, IDArea"
        End If
        _SeleccionaBusca = db.SeleccionaDB(strSQL, "Area")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Loads one area into the properties. With a full key it uses the exact query; otherwise it
    ''' takes the first row of the filtered list in its current order. The IDs are written back from
    ''' that row, so a partial key gets completed. For example, IDBodega 2 with the other IDs at 0
    ''' loads the lowest bay and area of warehouse 2 under the default order.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim dsConsulta As DataSet
        Dim dtConsulta As DataTable
        If IDBodega <> 0 And IDNave <> 0 And IDArea <> 0 Then
            dsConsulta = _SeleccionaLlave()
        Else
            dsConsulta = _Selecciona(False)
        End If
        ' When the query fails, the error already set by the query is kept and the properties stay
        ' unchanged.
        If Not _Err Then
            dtConsulta = dsConsulta.Tables(0)
            If dtConsulta.Rows.Count > 0 Then
                IDBodega = CInt(dtConsulta.Rows(0)("IDBodega"))
                _NombreBodega = CStr(dtConsulta.Rows(0)("NombreBodega"))
                IDNave = CInt(dtConsulta.Rows(0)("IDNave"))
                _NombreNave = CStr(dtConsulta.Rows(0)("NombreNave"))
                IDArea = CInt(dtConsulta.Rows(0)("IDArea"))
                Nombre = CStr(dtConsulta.Rows(0)("Nombre"))
            Else
                ' An empty result counts as an error so that callers such as readIndex can tell it
                ' apart from a hit.
                _Err = True
                _ErrorStr = "Falta información en la entidad Area para el IDBodega " & IDBodega.ToString() & " y para el IDNave " & IDNave.ToString() & " y para el IDArea " & IDArea.ToString()
            End If
        End If
        ' The cleanup runs on both paths; dtConsulta is still Nothing when the query failed.
        If Not dsConsulta Is Nothing Then
            dsConsulta.Dispose()
            dsConsulta = Nothing
        End If
        If Not dtConsulta Is Nothing Then
            dtConsulta.Dispose()
            dtConsulta = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the highest IDArea within the current IDBodega and IDNave. Val turns a non-numeric
    ''' or empty result into 0, so "7" gives 7.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim db As Object
        Dim strSQL As String
        Dim strMaximo As String
        db = TipoDB("strConnSQL")
        strSQL = "SELECT Max(IDArea) FROM Area"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString()
        strMaximo = db.CampoDB(strSQL)
        _Maximo = CLng(Val(strMaximo))
        _Err = db.Err
        _ErrorStr = db.ErrorStr
    End Function

    ''' <summary>
    ''' Turns a dropdown index back into the field name that _SeleccionaBusca expects in CampoBusca.
    ''' Without alias, 4 maps to "IDArea"; with alias, 0 maps to "IDArea" and 1 to "Nombre". An
    ''' index with no case leaves the result as Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case CShort(TipoBusqueda.IDBodega)
                    _ComboSeleccion = "IDBodega"
                Case CShort(TipoBusqueda.Bodega)
                    _ComboSeleccion = "Bodega"
                Case CShort(TipoBusqueda.IDNave)
                    _ComboSeleccion = "IDNave"
                Case CShort(TipoBusqueda.Nave)
                    _ComboSeleccion = "Nave"
                Case CShort(TipoBusqueda.IDArea)
                    _ComboSeleccion = "IDArea"
                Case CShort(TipoBusqueda.Nombre)
                    _ComboSeleccion = "Nombre"
            End Select
        Else
            Select Case Seleccion
                Case CShort(TipoBusquedaAlias.IDArea)
                    _ComboSeleccion = "IDArea"
                Case CShort(TipoBusquedaAlias.Nombre)
                    _ComboSeleccion = "Nombre"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Fills the list with the areas of the current warehouse and bay. Each item shows Nombre and
    ''' carries IDArea as its value. Items are cleared only when the query succeeds, so on error the
    ''' old entries remain.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim db As Object
        Dim strSQL As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        db = TipoDB("strConnSQL")
        strSQL = "SELECT IDBodega, IDNave, IDArea, Nombre FROM Area"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString()
        strSQL = strSQL & " AND IDNave = " & IDNave.ToString()
        strSQL = strSQL & " ORDER BY IDBodega, IDNave, IDArea"
        ds = db.SeleccionaDB(strSQL, "Area")
        _Err = db.Err
        _ErrorStr = db.ErrorStr
        If Not _Err Then
            dt = ds.Tables(0)
            ComboBox.Items.Clear()
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    ComboBox.Items.Add(dr("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(dr("IDArea"))
                Next
            End If
        End If
        If Not ds Is Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If Not dt Is Nothing Then
            dt.Dispose()
            dt = Nothing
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
        Selecciona = _Selecciona(bAlias)
    End Function

    Public Function SeleccionaLlave() As DataSet
        SeleccionaLlave = _SeleccionaLlave()
    End Function

    Public Function SeleccionaBusca(Optional ByVal bAlias As Boolean = False) As DataSet
        SeleccionaBusca = _SeleccionaBusca(bAlias)
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function

    ''' <summary>
    ''' These lists name the fields in the order of TipoBusqueda and TipoBusquedaAlias, which keeps
    ''' the selected index in line with ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDBodega, Bodega, IDNave, Nave, IDArea, Nombre", ddlBusqueda)
        Else
            _ComboBusqueda("IDArea,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        ComboSeleccion = _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Returns the Nombre of the area with the given key, or Nothing when the load fails or finds
    ''' no row. It works on a fresh instance, so it does not touch any caller's state. CInt throws
    ''' OverflowException for values outside the Integer range.
    ''' </summary>
    Public Overloads Shared Function readIndex(_IDBodega As Long, _IDNave As Long, _IDArea As Long) As String
        Dim objClass = New Area_Class()
        objClass.IDBodega = CInt(_IDBodega)
        objClass.IDNave = CInt(_IDNave)
        objClass.IDArea = CInt(_IDArea)

        objClass.SeleccionaProceso()
        If Not objClass.Err Then
            Return objClass.Nombre
        End If
        Return Nothing
    End Function
End Class
