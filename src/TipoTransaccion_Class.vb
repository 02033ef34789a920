' Maps the TipoTransaccion table to an object that inserts, updates, deletes and queries rows and
' fills web drop-down lists. Every database method gets a helper from TipoDB("strConnSQL"), runs
' SQL built from the current property values, and copies the helper's Err and ErrorStr into _Err
' and _ErrorStr, so callers check the outcome after each call. Queries join ClaseTipoTransaccion
' to add the class name, and the search and list queries end with ordering from _Ordena or a
' default by IDTipoTransaccion. The public methods forward to private ones, and SeleccionaProceso
' fills the properties from the row whose key is already set in IDTipoTransaccion.
Imports System.Text.RegularExpressions

Public Class TipoTransaccion_Class
    Inherits EntidadGenerica_Class

#Region "Declaraciones"

    Private _IDTipoTransaccion As Integer
    Private _IDClaseTipoTransaccion As Integer
    Private _Nombre As String
    Private _NombreClase As String

    ''' <summary>
    ''' Comma-separated class IDs used only by _SeleccionaBuscaGeneral; each entry is reduced to an
    ''' integer by _ListaEnteros before it reaches the IN clause.
    ''' </summary>
    Private _ListaClaseTipoTransaccion As String

#End Region

#Region "Propiedades"
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property

    Public Property IDClaseTipoTransaccion() As Integer
        Get
            Return _IDClaseTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDClaseTipoTransaccion = Value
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

    ''' <summary>
    ''' Has no setter; it is filled only when _SeleccionaProceso reads the joined row, so it stays
    ''' empty until then.
    ''' </summary>
    Public ReadOnly Property NombreClase() As String
        Get
            Return _NombreClase
        End Get
    End Property

    Public Property ListaClaseTipoTransaccion() As String
        Get
            Return _ListaClaseTipoTransaccion
        End Get
        Set(ByVal Value As String)
            _ListaClaseTipoTransaccion = Value
        End Set
    End Property

#End Region

#Region "Metodos"

    Private Sub _Agrega()

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim strInsert As String
        strInsert = "INSERT INTO TipoTransaccion(IDTipoTransaccion, IDClaseTipoTransaccion, Nombre)"
        ' Single quotes in Nombre are doubled so the text stays inside its SQL literal, for
        ' example a'b is written as 'a''b'.
        strInsert = strInsert & " VALUES (" & IDTipoTransaccion.ToString & "," & IDClaseTipoTransaccion.ToString & ",'" & Replace(Nombre, "'", "''") & "')"
        cmdTmp.EjecutaDB(strInsert)
        ' cmdTmp is declared as Object, so EjecutaDB, Err and ErrorStr are resolved late, at run
        ' time.
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
    End Sub

    Private Sub _Elimina()


        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim strDelete As String


        strDelete = "DELETE FROM TipoTransaccion"
        ' Only IDTipoTransaccion selects the row, so it must be set before the call.
        strDelete = strDelete & " WHERE IDTipoTransaccion = " & IDTipoTransaccion.ToString
        cmdTmp.EjecutaDB(strDelete)
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
    End Sub

    Private Sub _Modifica()

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim strUpdate As String


        strUpdate = "UPDATE TipoTransaccion "
        strUpdate = strUpdate & " SET IDClaseTipoTransaccion = " & IDClaseTipoTransaccion.ToString & ","
        strUpdate = strUpdate & " Nombre = '" & Replace(Nombre, "'", "''") & "'"
        ' The key cannot be changed here; it only picks the row whose class and name are
        ' rewritten.
        strUpdate = strUpdate & " WHERE IDTipoTransaccion = " & IDTipoTransaccion.ToString
        cmdTmp.EjecutaDB(strUpdate)
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String



        ' The first column is not qualified by a table alias, and with bAlias it is renamed, for
        ' example it reads back as Identificador instead of IDTipoTransaccion.
        strSelect = "SELECT IDTipoTransaccion"
        'si necesita alias
        If bAlias = True Then strSelect = strSelect & " AS Identificador"
        strSelect = strSelect & " , T.Nombre, T.IDClaseTipoTransaccion, C.Nombre AS NombreClase"
        strSelect = strSelect & " FROM TipoTransaccion AS T INNER JOIN ClaseTipoTransaccion AS C ON T.IDClaseTipoTransaccion = C.IDClaseTipoTransaccion"
        ' Returns every type with no filter; rows whose class has no match in ClaseTipoTransaccion
        ' are dropped by the inner join.
        strSelect = strSelect & _Ordena()
        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
        'devuelve el registro
        _Selecciona = rdoTmp
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String

        strSelect = "SELECT  T.IDTipoTransaccion, T.Nombre, T.IDClaseTipoTransaccion, C.Nombre AS NombreClase"
        strSelect = strSelect & " FROM TipoTransaccion AS T INNER JOIN ClaseTipoTransaccion AS C ON T.IDClaseTipoTransaccion = C.IDClaseTipoTransaccion"
        ' Returns zero or one row for the key already stored in IDTipoTransaccion;
        ' _SeleccionaProceso depends on this.
        strSelect = strSelect & " WHERE IDTipoTransaccion = " & IDTipoTransaccion.ToString
        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
        'devuelve el registro
        _SeleccionaLlave = rdoTmp
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String


        strSelect = "SELECT IDTipoTransaccion"
        'si necesita alias
        If bAlias = True Then strSelect = strSelect & " AS Identificador"
        strSelect = strSelect & " , T.Nombre, T.IDClaseTipoTransaccion, C.Nombre AS NombreClase"
        strSelect = strSelect & " FROM TipoTransaccion AS T INNER JOIN ClaseTipoTransaccion AS C ON T.IDClaseTipoTransaccion = C.IDClaseTipoTransaccion"
        ' 1 = 1 lets each optional filter be appended with AND without checking whether it is the
        ' first.
        strSelect = strSelect & " WHERE 1 = 1"

        ' CampoBusca picks at most one filter, with ValorBusca as its value; any other field name
        ' adds no filter and all rows come back.
        Select Case CampoBusca
            Case "IDTipoTransaccion"
                ' Val keeps only a leading number, so "12abc" filters on 12 and "abc" on 0.
                strSelect = strSelect & " AND IDTipoTransaccion = " & Val(ValorBusca)
            Case "Nombre"
                ' The trailing % makes this a prefix match: ValorBusca "Ven" finds names starting
                ' with Ven.
                strSelect = strSelect & " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseTipoTransaccion"
                strSelect = strSelect & " AND T.IDClaseTipoTransaccion = " & Val(ValorBusca)
            Case "ClaseTipoTransaccion"
                strSelect = strSelect & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSelect = strSelect & _Ordena()
        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
        'devuelve el registro
        _SeleccionaBusca = rdoTmp
    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String


        strSelect = "SELECT T.IDTipoTransaccion, T.Nombre, T.IDClaseTipoTransaccion, C.Nombre AS NombreClase"
        strSelect = strSelect & " FROM TipoTransaccion AS T INNER JOIN ClaseTipoTransaccion AS C ON T.IDClaseTipoTransaccion = C.IDClaseTipoTransaccion"
        strSelect = strSelect & " WHERE 1 = 1"

        'Sólo mandarlo si se captura
        If IDTipoTransaccion <> 0 Then
            strSelect = strSelect & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If
        If IDClaseTipoTransaccion <> 0 Then
            strSelect = strSelect & " AND C.IDClaseTipoTransaccion = " & IDClaseTipoTransaccion.ToString()
        End If

        Select Case CampoBusca
            Case "IDTipoTransaccion"
                strSelect = strSelect & " AND IDTipoTransaccion = " & Val(ValorBusca)
            Case "Nombre"
                strSelect = strSelect & " AND T.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseTipoTransaccion"
                strSelect = strSelect & " AND T.IDClaseTipoTransaccion = " & Val(ValorBusca)
            Case "ClaseTipoTransaccion"
                strSelect = strSelect & " AND C.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' With either sort setting missing, rows are ordered by key; otherwise _Ordena checks the
        ' requested order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSelect = strSelect & " ORDER BY IDTipoTransaccion"
        Else

            strSelect = strSelect & _Ordena()
        End If
        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
        _SeleccionaBusca = rdoTmp
    End Function

    Private Sub _SeleccionaProceso()

        Dim rdoTmp As DataSet
        Dim tblTmp As DataTable
        ' Fills the properties from the row selected by the current IDTipoTransaccion; nothing is
        ' assigned when the query fails or finds no row.
        rdoTmp = _SeleccionaLlave()
        If Not _Err Then
            tblTmp = rdoTmp.Tables(0)

            ' An empty result is reported as an error with the requested key in the message, so
            ' callers can treat a missing key as a failure.
            If tblTmp.Rows.Count > 0 Then
                IDTipoTransaccion = CInt(tblTmp.Rows(0).Item("IDTipoTransaccion"))
                Nombre = CStr(tblTmp.Rows(0).Item("Nombre"))
                IDClaseTipoTransaccion = CInt(tblTmp.Rows(0).Item("IDClaseTipoTransaccion"))
                _NombreClase = CStr(tblTmp.Rows(0).Item("NombreClase"))
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad TipoTransaccion para el IDTipoTransaccion " & IDTipoTransaccion.ToString
            End If
        End If
        'cerrar el registro
        If Not rdoTmp Is Nothing Then
            rdoTmp.Dispose()
            rdoTmp = Nothing
        End If
        If Not tblTmp Is Nothing Then
            tblTmp.Dispose()
            tblTmp = Nothing
        End If


    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String


        ' Unlike _SeleccionaBusca, this takes its filters only from the properties, including the
        ' list of class IDs, and ignores CampoBusca.
        strSelect = "SELECT T.IDTipoTransaccion, T.Nombre, C.IDClaseTipoTransaccion, C.Nombre AS NombreClase"
        strSelect = strSelect & " FROM TipoTransaccion AS T INNER JOIN ClaseTipoTransaccion AS C ON T.IDClaseTipoTransaccion = C.IDClaseTipoTransaccion"
        strSelect = strSelect & " WHERE 1 = 1"

        'Sólo mandarlo si se captura
        If IDTipoTransaccion <> 0 Then
            strSelect = strSelect & " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        End If
        If IDClaseTipoTransaccion <> 0 Then
            strSelect = strSelect & " AND C.IDClaseTipoTransaccion = " & IDClaseTipoTransaccion.ToString
        End If

        ' An empty string compares equal to Nothing for strings in Visual Basic, so an empty list
        ' also skips the IN filter.
        If ListaClaseTipoTransaccion <> Nothing Then
            strSelect = strSelect & " AND C.IDClaseTipoTransaccion IN (" & _ListaEnteros(ListaClaseTipoTransaccion) & ")"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSelect = strSelect & " ORDER BY IDTipoTransaccion"
        Else
            strSelect = strSelect & _Ordena()
        End If
        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
        _SeleccionaBuscaGeneral = rdoTmp
    End Function

    Private Function _Ordena() As String
        ' Concatenating with "" turns a missing CampoOrdena or TipoOrdena into an empty string
        ' before matching.
        Dim campo As String = "" & CampoOrdena
        Dim tipo As String = "" & TipoOrdena
        ' The field part must be one or more comma-separated names made of word characters, dots
        ' or brackets, each with an optional ASC or DESC; the type part may only be blank, ASC or
        ' DESC. For example "Nombre DESC, T.IDTipoTransaccion" with "" passes, but "Nombre; x"
        ' fails.
        If Regex.IsMatch(campo, "^\s*[\w.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) _
            AndAlso Regex.IsMatch(tipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase) Then
            Return " ORDER BY " & campo & " " & tipo
        End If
        ' Any order text that does not match falls back to ordering by key rather than being sent
        ' to the database.
        Return " ORDER BY IDTipoTransaccion"
    End Function

    Private Function _ListaEnteros(ByVal Lista As String) As String
        Dim partes As New System.Collections.Generic.List(Of String)
        Dim valor As Integer
        ' Each entry is trimmed and kept only if it parses as an Integer, then written back from
        ' the parsed value: "1, 2,x,3" gives "1,2,3".
        For Each parte As String In Lista.Split(","c)
            If Integer.TryParse(parte.Trim(), valor) Then partes.Add(valor.ToString())
        Next
        ' With no valid entries the clause becomes IN (NULL), which matches no row, so an
        ' all-invalid list returns nothing instead of every row.
        If partes.Count = 0 Then Return "NULL"
        Return String.Join(",", partes.ToArray())
    End Function

    Private Function _Maximo() As Long
        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim strSelect As String


        strSelect = "SELECT Max(IDTipoTransaccion) FROM TipoTransaccion"

        ' The scalar from CampoDB goes through CStr and Val to produce the Long result.
        _Maximo = Val(CStr(cmdTmp.CampoDB(strSelect)))
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr
    End Function

    ''' <summary>
    ''' These values 0 to 3 index the search fields; ComboBusqueda lists the same names in this
    ''' order, so both must change together.
    ''' </summary>
    Private Enum TipoBusqueda
        IDTipoTransaccion = 0
        Nombre = 1
        IDClaseTipoTransaccion = 2
        ClaseTipoTransaccion = 3
    End Enum

    ''' <summary>
    ''' The alias search offers only the first two fields, matching the two-field list ComboBusqueda
    ''' sends when bAlias is True.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDTipoTransaccion = 0
        Nombre = 1
    End Enum

    ''' <summary>
    ''' Turns a search-list index into the field name that _SeleccionaBusca expects in CampoBusca;
    ''' an index with no case returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDTipoTransaccion
                    _ComboSeleccion = "IDTipoTransaccion"
                Case TipoBusqueda.IDClaseTipoTransaccion
                    _ComboSeleccion = "IDClaseTipoTransaccion"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.ClaseTipoTransaccion
                    _ComboSeleccion = "ClaseTipoTransaccion"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDTipoTransaccion
                    _ComboSeleccion = "IDTipoTransaccion"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function

    ''' <summary>
    ''' Fills the given list with every type ordered by key, showing Nombre and carrying
    ''' IDTipoTransaccion as each item's Value.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)

        Dim cmdTmp As Object = TipoDB("strConnSQL")
        Dim rdoTmp As DataSet
        Dim strSelect As String
        Dim tblTmp As DataTable
        Dim drTmp As DataRow

        strSelect = "SELECT IDTipoTransaccion, IDClaseTipoTransaccion, Nombre FROM TipoTransaccion"
        strSelect = strSelect & " ORDER BY IDTipoTransaccion"

        rdoTmp = cmdTmp.SeleccionaDB(strSelect, "TipoTransaccion")
        _Err = cmdTmp.Err
        _ErrorStr = cmdTmp.ErrorStr

        'si no hubo error
        If Not _Err Then
            tblTmp = rdoTmp.Tables(0)
            'limpia el combo
            ComboBox.Items.Clear()
            'Caso donde si devuelve datos
            If tblTmp.Rows.Count > 0 Then
                'por cada registro
                For Each drTmp In tblTmp.Rows
                    'agrega un item a la lista
                    ComboBox.Items.Add(drTmp("Nombre"))

                    'le asigna la clave primaria para cuando lo seleccionen
                    ComboBox.Items.Item(ComboBox.Items.Count - 1).Value = CStr(drTmp("IDTipoTransaccion"))
                Next
            End If
        End If
        'Cerrar el registro
        If Not rdoTmp Is Nothing Then
            rdoTmp.Dispose()
            rdoTmp = Nothing
        End If
        If Not tblTmp Is Nothing Then
            tblTmp.Dispose()
            tblTmp = Nothing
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

    ''' <summary>
    ''' Passing an Integer picks this overload over the Boolean one; the class ID stays stored in
    ''' IDClaseTipoTransaccion and is used by later searches on this instance.
    ''' </summary>
    Public Function SeleccionaBusca(ByVal ClaseTipoTransaccion As Integer) As DataSet
        IDClaseTipoTransaccion = ClaseTipoTransaccion
        Return _SeleccionaBusca()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function


    Public Function Maximo() As Long
        Return _Maximo()
    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            ' The field order here matches TipoBusqueda, so index 2 is IDClaseTipoTransaccion both
            ' here and in _ComboSeleccion.
            _ComboBusqueda("IDTipoTransaccion, Nombre, IDClaseTipoTransaccion, ClaseTipoTransaccion", ddlBusqueda)
        Else
            _ComboBusqueda("IDTipoTransaccion,Nombre", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

    ''' <summary>
    ''' Looks up the name for a key with a new instance; it returns Nothing when the query fails or
    ''' no row has that key.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long) As String
        Dim objOb As New TipoTransaccion_Class
        ' The Long is narrowed to Integer here, so a key outside the Integer range raises an
        ' overflow.
        objOb.IDTipoTransaccion = _ID
        objOb.SeleccionaProceso()
        If Not objOb.Err Then
            readIndex = objOb.Nombre
        Else
            readIndex = Nothing
        End If
    End Function

#End Region


End Class
