' Maps rows of the MotivoAjuste table, joined to ClaseMotivoAjuste for the class name, onto an
' entity with two keys (IDMotivoAjuste and IDClaseMotivoAjuste) and a Nombre. Each public method
' forwards to a private one. That method builds a SQL string from the current property values and
' the search/order settings (CampoBusca, ValorBusca, CampoOrdena, TipoOrdena), runs it through the
' object returned by TipoDB("strConnSQL"), and copies that object's Err and ErrorStr into _Err and
' _ErrorStr. Callers therefore set the keys or search values first, call the method, and then
' check Err before using the result.
Option Explicit On

Imports System.Web.HttpContext

Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Text.RegularExpressions
Public Class MotivoAjuste_Class
    Inherits LORSANIX.EntidadGenerica_Class
    Dim _IDMotivoAjuste As Integer
    Dim _IDClaseMotivoAjuste As Integer
    Dim _Nombre As String
    ''' <summary>
    ''' Only _SeleccionaProceso fills this field, from the joined class row, which is why the
    ''' matching property is read-only.
    ''' </summary>
    Dim _NombreClaseMotivoAjuste As String 'NOMBRE TABLA ClaseMotivoAjuste

    ''' <summary>
    ''' These names are the same strings that _SeleccionaBusca matches in CampoBusca and that
    ''' ComboBusqueda offers as search fields.
    ''' </summary>
    Private Enum TipoBusqueda
        IDMotivoAjuste
        Nombre
        IDClaseMotivoAjuste
        ClaseMotivoAjuste
    End Enum
    Private Enum TipoBusquedaAlias
        IDMotivoAjuste
        Nombre
    End Enum

    Public Property IDMotivoAjuste() As Integer
        Get
            IDMotivoAjuste = _IDMotivoAjuste
        End Get
        Set(ByVal value As Integer)
            _IDMotivoAjuste = value
        End Set
    End Property
    Public Property IDClaseMotivoAjuste() As Integer
        Get
            IDClaseMotivoAjuste = _IDClaseMotivoAjuste
        End Get
        Set(ByVal value As Integer)
            _IDClaseMotivoAjuste = value
        End Set
    End Property
    Public Property Nombre() As String
        Get
            Nombre = _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property

    Public ReadOnly Property NombreClaseMotivoAjuste() As String
        Get
            NombreClaseMotivoAjuste = _NombreClaseMotivoAjuste
        End Get
    End Property

    ''' <summary>
    ''' The ORDER BY text is built from the caller's settings only when they pass a pattern check;
    ''' otherwise the method falls back to ordering by IDMotivoAjuste.
    ''' </summary>
    Private Function _OrdenSQL() As String
        'Arma la cláusula ORDER BY a partir del campo y tipo de ordenamiento
        Dim strCampo As String = CStr(CampoOrdena)
        Dim strTipo As String = CStr(TipoOrdena)
        ' One item is a name, optionally dotted, optionally followed by ASC or DESC. For example
        ' "Nombre DESC, MA.IDClaseMotivoAjuste" passes, while "Nombre + 1" fails.
        Dim strIdent As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)*(\s+(ASC|DESC))?"
        ' The fallback is used when CampoOrdena is empty, when it is not a comma-separated list of
        ' such items, or when TipoOrdena is non-empty and is anything other than ASC or DESC.
        If String.IsNullOrEmpty(strCampo) _
            OrElse Not Regex.IsMatch(strCampo, "^\s*" & strIdent & "(\s*,\s*" & strIdent & ")*\s*$", RegexOptions.IgnoreCase) _
            OrElse (Not String.IsNullOrEmpty(strTipo) AndAlso Not Regex.IsMatch(strTipo, "^\s*(ASC|DESC)?\s*$", RegexOptions.IgnoreCase)) Then
            Return " ORDER BY IDMotivoAjuste"
        End If
        ' TipoOrdena is appended even when it is empty, which only leaves a trailing space; a
        ' direction inside CampoOrdena itself is also accepted.
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function

    Private Sub _Agrega()
        'Graba un registro en la BD
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        ' IDMotivoAjuste is written exactly as set on the object. The statement does not generate
        ' it, so the caller must supply a key that is not already taken.
        strSQL = "INSERT INTO MotivoAjuste(IDMotivoAjuste, IDClaseMotivoAjuste, Nombre)"
        strSQL = strSQL & " VALUES (" & CStr(IDMotivoAjuste.ToString)
        strSQL = strSQL & "," & CStr(IDClaseMotivoAjuste.ToString)
        ' Single quotes are doubled, so a Nombre of O'Brien is sent as 'O''Brien'.
        strSQL = strSQL & ",'" & Replace(Nombre, "'", "''") & "')"
        objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        'Elimina un registro de la BD
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "DELETE FROM MotivoAjuste"
        ' The row is matched on both keys, so a delete with the wrong IDClaseMotivoAjuste affects
        ' no row.
        strSQL = strSQL & " WHERE IDMotivoAjuste = " & CStr(IDMotivoAjuste.ToString)
        strSQL = strSQL & " AND IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)
        objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Sub _Modifica()
        'Actualiza un registro en la BD
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "UPDATE MotivoAjuste "
        ' The WHERE clause matches the same IDClaseMotivoAjuste that SET writes, so the stored
        ' class stays as it was and in effect only Nombre changes.
        strSQL = strSQL & " SET IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString) & ","
        strSQL = strSQL & " Nombre = '" & Replace(Nombre, "'", "''") & "'"
        strSQL = strSQL & " WHERE IDMotivoAjuste = " & CStr(IDMotivoAjuste.ToString)
        strSQL = strSQL & " AND IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)
        objDB.EjecutaDB(strSQL)
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        'Lee todos los registros de la tabla MotivoAjuste
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDMotivoAjuste"

        If bAlias = True Then
            ' With bAlias the key column comes back named Identificador instead of IDMotivoAjuste.
            strSQL += " Identificador"
        End If

        strSQL += " ,MA.Nombre, MA.IDClaseMotivoAjuste, CMA.Nombre NombreClaseMotivoAjuste"
        strSQL += " FROM MotivoAjuste MA, ClaseMotivoAjuste CMA"
        strSQL += " WHERE MA.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste"
        ' Rows whose IDMotivoAjuste is zero or negative are left out of this listing.
        strSQL += " AND MA.IDMotivoAjuste > 0"

        ' An IDClaseMotivoAjuste of 0 means no class filter, and every class is returned.
        If IDClaseMotivoAjuste.CompareTo(0) <> 0 Then

            strSQL = strSQL & " AND MA.IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)

        End If

        strSQL = strSQL & _OrdenSQL()
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return dtsTemp
    End Function

    Private Function _SeleccionaLlave() As DataSet
        'Lee un registro de la BD basado en su llave primaria
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDMotivoAjuste, MA.Nombre, MA.IDClaseMotivoAjuste, CMA.Nombre NombreClaseMotivoAjuste"
        strSQL += " FROM MotivoAjuste MA, ClaseMotivoAjuste CMA"
        strSQL += " WHERE MA.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste"
        strSQL = strSQL & " AND IDMotivoAjuste = " & CStr(IDMotivoAjuste.ToString)
        strSQL = strSQL & " AND CMA.IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return dtsTemp
    End Function

    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        'Lee registros de la BD basado en una condición
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDMotivoAjuste"

        If bAlias = True Then
            strSQL += " Identificador"
        End If

        strSQL += " ,MA.Nombre, MA.IDClaseMotivoAjuste, CMA.Nombre NombreClaseMotivoAjuste"
        strSQL += " FROM MotivoAjuste MA, ClaseMotivoAjuste CMA"
        strSQL += " WHERE MA.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste"
        strSQL += " AND MA.IDMotivoAjuste > 0"

        ' Any CampoBusca value other than these four adds no condition, so the query returns every
        ' row with IDMotivoAjuste > 0.
        Select Case CampoBusca
            Case "IDMotivoAjuste"
                ' Val reads the leading number of the text: "12abc" gives 12, and text with no
                ' digits gives 0, which matches no positive ID.
                strSQL = strSQL & " AND IDMotivoAjuste = " & Val(ValorBusca)
            Case "Nombre"
                ' This is a prefix search: "Dev" becomes LIKE 'Dev%', with single quotes doubled
                ' as in _Agrega.
                strSQL = strSQL & " AND MA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseMotivoAjuste"
                strSQL = strSQL & " AND MA.IDClaseMotivoAjuste = " & Val(ValorBusca)
            Case "ClaseMotivoAjuste"
                strSQL = strSQL & " AND CMA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL = strSQL & _OrdenSQL()
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return dtsTemp
    End Function

    Private Function _SeleccionaBusca() As DataSet
        'Lee registros de la BD basado en una condición
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDMotivoAjuste, MA.Nombre, MA.IDClaseMotivoAjuste, CMA.Nombre NombreClaseMotivoAjuste"
        strSQL += " FROM MotivoAjuste MA, ClaseMotivoAjuste CMA"
        strSQL += " WHERE MA.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste"
        strSQL += " AND MA.IDMotivoAjuste > 0"

        ' Unlike the overload that takes bAlias, this one also narrows the result by any non-zero
        ' key already set on the object, in addition to the CampoBusca filter.
        If IDMotivoAjuste.CompareTo(0) <> 0 Then
            strSQL = strSQL & " AND IDMotivoAjuste = " & CStr(IDMotivoAjuste.ToString)
        End If

        If IDClaseMotivoAjuste.CompareTo(0) <> 0 Then
            strSQL = strSQL & " AND MA.IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)
        End If

        Select Case CampoBusca
            Case "IDMotivoAjuste"
                strSQL = strSQL & " AND IDMotivoAjuste = " & Val(ValorBusca)
            Case "Nombre"
                strSQL = strSQL & " AND MA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDClaseMotivoAjuste"
                strSQL = strSQL & " AND MA.IDClaseMotivoAjuste = " & Val(ValorBusca)
            Case "ClaseMotivoAjuste"
                strSQL = strSQL & " AND CMA.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' When either ordering value is unset, the default order is used here without calling
        ' _OrdenSQL.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDMotivoAjuste"
        Else
            strSQL = strSQL & _OrdenSQL()
        End If
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return dtsTemp
    End Function

    Private Sub _SeleccionaProceso()
        'Lee un registro de la BD basado en su llave primaria
        Dim dtsTemp As DataSet = _SeleccionaLlave()
        Dim dtbTemp As DataTable
        If Not _Err Then
            dtbTemp = dtsTemp.Tables(0)
            ' Only the first row is used; both keys together identify one record.
            If dtbTemp.Rows.Count > 0 Then
                IDMotivoAjuste = CInt(dtbTemp.Rows(0)("IDMotivoAjuste"))
                Nombre = CStr(dtbTemp.Rows(0)("Nombre"))
                IDClaseMotivoAjuste = CInt(dtbTemp.Rows(0)("IDClaseMotivoAjuste"))
                _NombreClaseMotivoAjuste = CStr(dtbTemp.Rows(0)("NombreClaseMotivoAjuste"))
            Else
                ' An empty result is turned into an error, so callers such as readIndex can treat
                ' Err as "not found".
                _Err = True
                _ErrorStr = "Falta información en la entidad MotivoAjuste para el IDMotivoAjuste " & IDMotivoAjuste.ToString
            End If
        End If
        ' Both objects are released whether or not the read succeeded, after their values have
        ' been copied into the properties.
        If dtsTemp IsNot Nothing Then
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If
        If dtbTemp IsNot Nothing Then
            dtbTemp.Dispose()
            dtbTemp = Nothing
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        'Lee registros de la BD basado en una condición
        Dim strSQL As String
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT IDMotivoAjuste, MA.Nombre, MA.IDClaseMotivoAjuste, CMA.Nombre NombreClaseMotivoAjuste"
        strSQL += " FROM MotivoAjuste MA, ClaseMotivoAjuste CMA"
        strSQL += " WHERE MA.IDClaseMotivoAjuste = CMA.IDClaseMotivoAjuste"
        ' Unlike the other listings, this one does not skip IDs of zero or below, and with both
        ' keys at 0 it returns every joined row.
        If IDMotivoAjuste.CompareTo(0) <> 0 Then
            strSQL = strSQL & " AND IDMotivoAjuste = " & CStr(IDMotivoAjuste.ToString)
        End If
        If IDClaseMotivoAjuste.CompareTo(0) <> 0 Then
            strSQL = strSQL & " AND CMA.IDClaseMotivoAjuste = " & CStr(IDClaseMotivoAjuste.ToString)
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            strSQL = strSQL & " ORDER BY IDMotivoAjuste"
        Else
            strSQL = strSQL & _OrdenSQL()
        End If
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return dtsTemp
    End Function


    Private Function _Maximo() As Long
        'Regresa el código máximo
        Dim strSQL As String
        Dim lngMax As Long
        Dim objDB As Object
        objDB = TipoDB("strConnSQL")
        strSQL = "SELECT Max(IDMotivoAjuste) FROM MotivoAjuste"
        ' The value from CampoDB is converted to text and passed through Val, so non-numeric text
        ' becomes 0.
        lngMax = Val(CStr(objDB.CampoDB(strSQL)))

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return lngMax
    End Function

    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        'Cargar el combo

        Dim strSQL As String
        Dim objDB As Object
        Dim dtbTemp As DataTable
        objDB = TipoDB("strConnSQL")

        strSQL = "SELECT IDMotivoAjuste, Nombre FROM MotivoAjuste(NOLOCK)"

        ' Records of class 1 never appear in the drop-down, even when no class filter is set.
        strSQL = strSQL & " WHERE IDClaseMotivoAjuste<>1"

        If IDClaseMotivoAjuste.CompareTo(0) <> 0 Then
            strSQL = strSQL & " AND IDClaseMotivoAjuste=" & CStr(IDClaseMotivoAjuste.ToString)
        End If

        strSQL = strSQL & " ORDER BY Nombre"
        Dim dtsTemp As DataSet = objDB.SeleccionaDB(strSQL, "MotivoAjuste")
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr

        If Not _Err Then

            dtbTemp = dtsTemp.Tables(0)
            ' The list is cleared only after a successful query, so on error the control keeps its
            ' previous items.
            ComboBox.Items.Clear()

            If dtbTemp.Rows.Count > 0 Then

                Dim drwTemp As DataRow
                For Each drwTemp In dtbTemp.Rows
                    ComboBox.Items.Add(drwTemp("Nombre"))
                    ' The item value is also the Nombre, not the ID, so code reading the selected
                    ' value gets the name text.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(drwTemp("Nombre"))
                Next

            End If

        End If
        If dtsTemp IsNot Nothing Then
            dtsTemp.Dispose()
            dtsTemp = Nothing
        End If
        If dtbTemp IsNot Nothing Then
            dtbTemp.Dispose()
            dtbTemp = Nothing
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
    ''' <summary>
    ''' This overload takes its filters from the IDMotivoAjuste, IDClaseMotivoAjuste and
    ''' CampoBusca/ValorBusca already set on the object.
    ''' </summary>
    Public Function SeleccionaBusca(ByVal ClaseMotivoAjuste As Integer) As DataSet
        SeleccionaBusca = _SeleccionaBusca()
    End Function
    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub
    Public Function SeleccionaBuscaGeneral() As DataSet
        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()
    End Function
    Public Function Maximo() As Long
        Maximo = _Maximo()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            ' These lists match the CampoBusca cases in _SeleccionaBusca; the alias form offers
            ' only the two fields that the Identificador listing exposes.
            _ComboBusqueda("IDMotivoAjuste, Nombre, IDClaseMotivoAjuste, ClaseMotivoAjuste", ddlBusqueda)

        Else
            _ComboBusqueda("IDMotivoAjuste,Nombre", ddlBusqueda)
        End If
    End Sub


    ''' <summary>
    ''' The name for a key pair is read through a temporary instance, and Nothing is returned when
    ''' the row is missing or the query fails.
    ''' </summary>
    Public Shared Function readIndex(ByVal _ID As Long, ByVal _IDClase As Long) As String

        Dim MOTIVO As New MotivoAjuste_Class
        ' The Long arguments are narrowed to Integer on assignment, so values outside the Integer
        ' range raise an overflow exception here.
        MOTIVO.IDMotivoAjuste = _ID
        MOTIVO.IDClaseMotivoAjuste = _IDClase
        MOTIVO.SeleccionaProceso()

        ' Err is true both for a database error and for "no row found", because _SeleccionaProceso
        ' sets it in both cases.
        If Not MOTIVO.Err Then
            readIndex = MOTIVO.Nombre
        Else
            readIndex = Nothing
        End If

    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub

End Class
