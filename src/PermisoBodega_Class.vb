' Reads and writes rows of the PermisoBodega table, which links a user (IDUsuario) to a Bodega
' (IDBodega), by building SQL text and running it through the data object returned by
' TipoDB("strConnSQL"). Each operation runs either on its own or on the caller's Comando, then
' copies that object's Err and ErrorStr into the inherited _Err and _ErrorStr, so callers check
' those after every call. IDUsuario and IDBodega must be set before adding, deleting, loading by
' key or counting by key. The inherited CampoOrdena, TipoOrdena, CampoBusca and ValorBusca steer
' the ordering and filtering of the list queries.
Imports System.Web.UI.WebControls

Public Class PermisoBodega_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Held as Object and handed unchanged to EjecutaDB or SeleccionaDB so statements join the
    ''' caller's command or transaction.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Only the Comando setter turns this on, and nothing turns it off, so once Comando is assigned
    ''' every later call passes it, even if Nothing was assigned.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDUsuario As String
    Private _IDBodega As Long
    Private _NombreUsuario As String
    Private _NombreBodega As String

    'Tal cual como están en la tabla en la BD
    Private Enum TipoBusqueda
        ''' <summary>
        ''' Values run from 0 to 5 in the same order as the column list that ComboBusqueda passes. A
        ''' dropdown index therefore maps back to a field name through _ComboSeleccion, and
        ''' reordering either list breaks that mapping.
        ''' </summary>
        IDUsuario
        Nombre
        ApellidoPaterno
        ApellidoMaterno
        IDBodega
        Bodega
    End Enum

    'Corresponde a lo que se muestra en pantalla 
    Private Enum TipoBusquedaAlias
        ''' <summary>
        ''' Here index 0 means IDBodega and 1 means Bodega, matching the short list ComboBusqueda
        ''' builds when bAlias is True.
        ''' </summary>
        IDBodega
        Bodega
    End Enum
    ''' <summary>
    ''' Selects the count built by _CreaCuentaCondicion: by the user and Bodega pair, or by the user
    ''' alone.
    ''' </summary>
    Public Enum OpcionCuenta
        CuentaPorLlave
        CuentaPorUsuario
    End Enum

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDUsuario() As String
        Get
            Return _IDUsuario
        End Get
        Set(ByVal value As String)
            _IDUsuario = value
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by SeleccionaProceso, as Nombre, ApellidoPaterno and ApellidoMaterno joined with
    ''' spaces.
    ''' </summary>
    Public ReadOnly Property NombreUsuario() As String
        Get
            Return _NombreUsuario
        End Get
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function _SQLTexto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Splits Campo on commas and each column on dots, brackets every part and doubles any "]". For
    ''' example, "PB.IDUsuario, Nombre" with "desc" gives "[PB].[IDUsuario],[Nombre] DESC". Any Tipo
    ''' other than DESC, in any letter case, gives ASC. In SQL the direction applies only to the
    ''' last column; earlier columns sort ascending.
    ''' </summary>
    Private Function _SQLOrden(ByVal Campo As String, ByVal Tipo As String) As String
        Dim Columnas() As String = Campo.Split(","c)
        For i As Integer = 0 To Columnas.Length - 1
            Dim Partes() As String = Columnas(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                Partes(j) = "[" & Partes(j).Trim().Replace("]", "]]") & "]"
            Next
            Columnas(i) = String.Join(".", Partes)
        Next
        Dim Direccion As String = "ASC"
        If String.Compare(Tipo.Trim(), "DESC", True) = 0 Then Direccion = "DESC"
        Return String.Join(",", Columnas) & " " & Direccion
    End Function

    ''' <summary>
    ''' IDUsuario is written as a quoted string and IDBodega as a bare number. An unset IDBodega is
    ''' inserted as 0.
    ''' </summary>
    Private Sub _Agrega()
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = " INSERT INTO PermisoBodega(IDUsuario,IDBodega)"
        SQL &= " VALUES ('"
        SQL &= _SQLTexto(IDUsuario) & "',"
        SQL &= IDBodega.ToString & ")"

        ' Uses the caller's Comando only after the Comando property has been assigned; otherwise
        ' the data object runs the statement by itself.
        If _EsTransaccion = True Then
            ObjData.EjecutaDB(SQL, Comando)
        Else
            ObjData.EjecutaDB(SQL)
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr
    End Sub

    ''' <summary>
    ''' Removes only the row matching both key values.
    ''' </summary>
    Private Sub _Elimina()
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String

        SQL = "DELETE FROM PermisoBodega"
        SQL &= " WHERE IDUsuario = '" & _SQLTexto(IDUsuario) & "'"
        SQL &= " AND IDBodega = " & IDBodega.ToString

        If _EsTransaccion = True Then
            ObjData.EjecutaDB(SQL, Comando)
        Else
            ObjData.EjecutaDB(SQL)
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr
    End Sub

    ''' <summary>
    ''' With bAlias, IDBodega is returned as Identificador and the Bodega name as Nombre, the shape
    ''' used by the short search list. Without it, the name comes back as NombreBodega.
    ''' </summary>
    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String
        Dim oDS As DataSet

        SQL = " SELECT PB.IDUsuario,U.Nombre as NombreUsuario,U.ApellidoPaterno,U.ApellidoMaterno,PB.IDBodega"
        If bAlias = True Then
            SQL &= " AS Identificador"
            SQL &= " ,B.Nombre as Nombre"
        Else
            SQL &= " ,B.Nombre as NombreBodega"
        End If
        SQL &= " FROM PermisoBodega AS PB INNER JOIN"
        SQL &= " Usuario AS U ON PB.IDUsuario = U.IDUsuario INNER JOIN"
        SQL &= " Bodega AS B ON PB.IDBodega = B.IDBodega"
        ' The always-true condition lets each optional filter be appended with a plain AND.
        SQL &= " WHERE 1 = 1"
        ' VB compares Nothing and an empty string as equal, so both leave the query unfiltered by
        ' user.
        If Me.IDUsuario <> Nothing Then SQL &= " AND PB.IDUsuario = '" & _SQLTexto(Me.IDUsuario) & "'"

        ' If either ordering value is missing, rows are ordered by the key pair.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            SQL &= " ORDER BY PB.IDUsuario,PB.IDBodega"
        Else
            SQL &= " ORDER BY " & _SQLOrden(CStr(CampoOrdena), CStr(TipoOrdena))
        End If

        If _EsTransaccion = True Then
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega", Comando)
        Else
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega")
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Both keys go into the WHERE clause, so at most the one matching pair is returned. An unset
    ''' IDBodega searches for 0.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String
        Dim oDS As DataSet

        SQL = " SELECT PB.IDUsuario,U.Nombre as NombreUsuario,U.ApellidoPaterno,U.ApellidoMaterno,"
        SQL &= " PB.IDBodega, B.Nombre as NombreBodega"
        SQL &= " FROM PermisoBodega AS PB INNER JOIN"
        SQL &= " Usuario AS U ON PB.IDUsuario = U.IDUsuario INNER JOIN"
        SQL &= " Bodega AS B ON PB.IDBodega = B.IDBodega"
        SQL &= " WHERE PB.IDUsuario = '" & _SQLTexto(IDUsuario) & "'"
        SQL &= " AND PB.IDBodega = " & IDBodega.ToString

        If _EsTransaccion = True Then
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega", Comando)
        Else
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega")
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Same columns and aliasing as _Selecciona, plus one prefix filter chosen by CampoBusca. Text
    ''' fields use LIKE with a trailing %, e.g. "Ma" on Nombre becomes U.Nombre LIKE 'Ma%'. A % or _
    ''' inside ValorBusca still acts as a wildcard.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String
        Dim oDS As DataSet

        SQL = " SELECT PB.IDUsuario,U.Nombre as NombreUsuario,U.ApellidoPaterno,U.ApellidoMaterno,PB.IDBodega"
        If bAlias = True Then
            SQL &= " AS Identificador"
            SQL &= " ,B.Nombre as Nombre"
        Else
            SQL &= " ,B.Nombre as NombreBodega"
        End If
        SQL &= " FROM PermisoBodega AS PB INNER JOIN"
        SQL &= " Usuario AS U ON PB.IDUsuario = U.IDUsuario INNER JOIN"
        SQL &= " Bodega AS B ON PB.IDBodega = B.IDBodega"
        SQL &= " WHERE 1 = 1"
        If Me.IDUsuario <> Nothing Then SQL &= " AND PB.IDUsuario = '" & _SQLTexto(Me.IDUsuario) & "'"

        ' These labels are the strings _ComboSeleccion returns. A CampoBusca matching none of them
        ' adds no filter.
        Select Case CampoBusca
            Case "IDUsuario"
                SQL &= " AND PB.IDUsuario LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "Nombre"
                SQL &= " AND U.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "ApellidoPaterno"
                SQL &= " AND U.ApellidoPaterno LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "ApellidoMaterno"
                SQL &= " AND U.ApellidoMaterno LIKE '" & _SQLTexto(ValorBusca) & "%'"
            Case "IDBodega"
                ' Val keeps only a leading number, so "12abc" filters on 12 and non-numeric text
                ' filters on 0.
                SQL &= " AND PB.IDBodega = " & Val(ValorBusca).ToString
            Case "Bodega"
                SQL &= " AND B.Nombre LIKE '" & _SQLTexto(ValorBusca) & "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            SQL &= " ORDER BY PB.IDUsuario,PB.IDBodega"
        Else
            SQL &= " ORDER BY " & _SQLOrden(CStr(CampoOrdena), CStr(TipoOrdena))
        End If

        If _EsTransaccion = True Then
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega", Comando)
        Else
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega")
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Loads the row for the current key pair into the fields. When the query succeeds but returns
    ''' no row, it sets _Err and a message naming both keys, and leaves the fields unchanged. On a
    ''' database error the fields also stay unchanged.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim oDS As DataSet
        Dim oDT As DataTable

        oDS = _SeleccionaLlave()

        If _Err = False Then
            oDT = oDS.Tables(0)

            If oDT.Rows.Count > 0 Then
                _IDUsuario = oDT.Rows(0)("IDUsuario")
                ' The display name is built from three columns separated by single spaces.
                _NombreUsuario = oDT.Rows(0)("NombreUsuario") & " " & oDT.Rows(0)("ApellidoPaterno") & " " & oDT.Rows(0)("ApellidoMaterno")
                _IDBodega = oDT.Rows(0)("IDBodega")
                _NombreBodega = oDT.Rows(0)("NombreBodega")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad PermisoBodega IDUsuario,IDBodega "
                _ErrorStr &= _IDUsuario & "," & _IDBodega.ToString
            End If
        End If

        If Not (oDS Is Nothing) Then oDS.Dispose()
        oDS = Nothing
        If Not (oDT Is Nothing) Then oDT.Dispose()
        oDT = Nothing
    End Sub

    ''' <summary>
    ''' Both filters are optional. IDBodega compared with Nothing means compared with 0, so 0 leaves
    ''' Bodega unfiltered. Names always use the non-alias column aliases.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim ObjData As Object = TipoDB("strConnSQL")
        Dim SQL As String
        Dim oDS As DataSet

        SQL = " SELECT PB.IDUsuario, U.Nombre AS NombreUsuario, U.ApellidoPaterno, U.ApellidoMaterno, PB.IDBodega, B.Nombre AS NombreBodega"
        SQL &= " FROM PermisoBodega AS PB INNER JOIN"
        SQL &= " Usuario AS U ON PB.IDUsuario = U.IDUsuario INNER JOIN"
        SQL &= " Bodega AS B ON PB.IDBodega = B.IDBodega"
        SQL &= " WHERE 1 = 1"
        If Me.IDUsuario <> Nothing Then SQL &= " AND PB.IDUsuario = '" & _SQLTexto(Me.IDUsuario) & "'"
        If Me.IDBodega <> Nothing Then SQL &= " AND PB.IDBodega = " & Me.IDBodega.ToString

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            SQL &= " ORDER BY PB.IDUsuario,PB.IDBodega"
        Else
            SQL &= " ORDER BY " & _SQLOrden(CStr(CampoOrdena), CStr(TipoOrdena))
        End If

        If _EsTransaccion = True Then
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega", Comando)
        Else
            oDS = ObjData.SeleccionaDB(SQL, "PermisoBodega")
        End If

        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr

        Return oDS
    End Function

    ''' <summary>
    ''' Turns a list index into the field label used by CampoBusca, e.g. 1 gives "Nombre" without
    ''' alias and "Bodega" with it. An index outside the enum falls through and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If bAlias = False Then
            Select Case Seleccion
                Case TipoBusqueda.IDUsuario
                    Return "IDUsuario"
                Case TipoBusqueda.Nombre
                    Return "Nombre"
                Case TipoBusqueda.ApellidoPaterno
                    Return "ApellidoPaterno"
                Case TipoBusqueda.ApellidoMaterno
                    Return "ApellidoMaterno"
                Case TipoBusqueda.IDBodega
                    Return "IDBodega"
                Case TipoBusqueda.Bodega
                    Return "Bodega"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDBodega
                    Return "IDBodega"
                Case TipoBusquedaAlias.Bodega
                    Return "Bodega"
            End Select
        End If
    End Function

    ''' <summary>
    ''' CuentaPorLlave counts rows for the exact pair, so a result above zero means the pair already
    ''' exists. CuentaPorUsuario counts every Bodega assigned to the user. Any other option returns
    ''' Nothing.
    ''' </summary>
    Private Function _CreaCuentaCondicion(ByVal OpcionCuenta As PermisoBodega_Class.OpcionCuenta, ByVal cadOuter As String) As String
        Select Case OpcionCuenta
            Case PermisoBodega_Class.OpcionCuenta.CuentaPorLlave
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM PermisoBodega"
                _CreaCuentaCondicion &= " WHERE IDUsuario = '" & _SQLTexto(IDUsuario) & "'"
                _CreaCuentaCondicion &= " AND IDBodega = " & IDBodega.ToString
            Case PermisoBodega_Class.OpcionCuenta.CuentaPorUsuario
                _CreaCuentaCondicion = "SELECT Count(*) AS nRegistros"
                _CreaCuentaCondicion &= " FROM PermisoBodega"
                _CreaCuentaCondicion &= " WHERE IDUsuario = '" & _SQLTexto(IDUsuario) & "'"
        End Select
    End Function

    ''' <summary>
    ''' Runs the count query and returns the first row's nRegistros. A NULL value, an empty result
    ''' or a failed query leaves the count at 0, and _Err reports which case happened. The Integer
    ''' count is returned widened to Double.
    ''' </summary>
    Private Function _CuentaPorCondicion(ByVal OpcionCuenta As PermisoBodega_Class.OpcionCuenta) As Double
        Dim nCuenta As Integer = 0
        Dim ObjData = TipoDB("strConnSQL")
        Dim cadOuter As String = CadenaOuter()
        Dim osql As String
        ' osql starts unassigned, and concatenating with Nothing yields just the built query.
        osql &= _CreaCuentaCondicion(OpcionCuenta, cadOuter)

        Dim oDS As DataSet
        Dim oDT As DataTable
        If _EsTransaccion = True Then
            oDS = ObjData.SeleccionaDB(osql, "PermisoBodega", Comando)
        Else
            oDS = ObjData.SeleccionaDB(osql, "PermisoBodega")
        End If
        _Err = ObjData.Err
        _ErrorStr = ObjData.ErrorStr
        If Not ObjData.err Then
            oDT = oDS.Tables(0)
            If oDT.Rows.Count > 0 Then nCuenta = IIf(oDT.Rows(0).IsNull("nRegistros"), Nothing, oDT.Rows(0)("nRegistros"))
        Else
            _Err = ObjData.Err
            _ErrorStr = ObjData.ErrorStr
        End If
        If Not (oDS Is Nothing) Then oDS.Dispose()
        oDS = Nothing
        If Not (oDT Is Nothing) Then oDT.Dispose()
        oDT = Nothing

        Return nCuenta
    End Function

    Public Sub Agrega()
        _Agrega()
    End Sub

    Public Sub Elimina()
        _Elimina()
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

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' The comma list given to the inherited _ComboBusqueda has the same order as TipoBusqueda or
    ''' TipoBusquedaAlias, so the selected index can be passed back to ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If bAlias = False Then
            _ComboBusqueda("IDUsuario,Nombre,ApellidoPaterno,ApellidoMaterno,IDBodega,Bodega", ddlBusqueda)
        Else
            _ComboBusqueda("IDBodega,Bodega", ddlBusqueda)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        Return _ComboSeleccion(Seleccion, bAlias)
    End Function

    ''' <summary>
    ''' Callers pick the count with OpcionCuenta and must set IDUsuario, plus IDBodega for
    ''' CuentaPorLlave, before calling.
    ''' </summary>
    Public Function CuentaPorCondicion(ByVal OpcionCuenta As PermisoBodega_Class.OpcionCuenta) As Double
        Return _CuentaPorCondicion(OpcionCuenta)
    End Function
End Class
