' Stores and reads rows of the CreaKardexAjuste table, keyed by warehouse, company and transaction
' type IDs, by building SQL text from the class's properties and handing it to the database object
' returned by TipoDB("strConnSQL"). Each public method delegates to a private worker that builds
' one statement and runs it through the caller's command when Comando has been set, or on its own
' otherwise. Every worker then copies the database object's Err and ErrorStr into _Err and
' _ErrorStr, so callers set the key properties, call the operation and then check those fields.
' SeleccionaProceso also fills the read-only name properties from the joined tables.
Imports System.Text.RegularExpressions

Public Class CreaKardexAjuste_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Opaque context object passed unchanged to EjecutaDB and SeleccionaDB when _EsTransaccion is
    ''' true.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes true the first time Comando is assigned, even if the value is Nothing, and nothing
    ''' here sets it back to false.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoTransaccion As Integer
    Private _Tipo As String
    ''' <summary>
    ''' These three name fields are filled only by _SeleccionaProceso from the joined Bodega,
    ''' Compania and TipoTransaccion rows.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoTransaccion As String
#Region "Declaraciones"

    ''' <summary>
    ''' Values run from 0 to 4 in this order, and _ComboSeleccion uses them to turn a combo index
    ''' into a CampoBusca name.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoTransaccion
        TipoTransaccion
        Tipo
    End Enum


#End Region


#Region "Propiedades"

    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(value As Object)
            _Comando = value
            ' After this, every operation uses the overloads that take Comando.
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(value As Long)
            _IDBodega = value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(value As Long)
            _IDCompania = value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(value As Integer)
            _IDTipoTransaccion = value
        End Set
    End Property
    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            _Tipo = value
        End Set
    End Property
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property
    Public ReadOnly Property NombreCompania() As String
        Get
            Return _NombreCompania
        End Get
    End Property
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property
#End Region

#Region "Funciones Generadas"

    Private Sub _Agrega()
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String

        ' The numeric IDs are written as bare literals through ToString, and only Tipo is quoted,
        ' with each single quote doubled: E'S becomes 'E''S'.
        strSQL = "INSERT INTO CreaKardexAjuste (IDBodega,IDCompania,IDTipoTransaccion,Tipo)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString & ","
        strSQL += IDCompania.ToString & ","
        strSQL += IDTipoTransaccion.ToString & ",'"
        strSQL += Replace(Tipo, "'", "''") & "')"

        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        ' The error state is overwritten after every call, so only the result of the latest
        ' statement is kept.
        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Sub _Elimina()
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String

        ' The row is matched on all three key columns, so all three properties must hold the
        ' target key; a default 0 matches only rows stored with 0.
        strSQL = "DELETE FROM CreaKardexAjuste"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Sub _Modifica()
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String

        ' Only Tipo is updated, because the three ID columns form the key used in the WHERE
        ' clause.
        strSQL = "UPDATE CreaKardexAjuste"
        strSQL += " SET Tipo = '" & Replace(Tipo, "'", "''") & "'"
        strSQL += " WHERE IDBodega = " & IDBodega.ToString
        strSQL += " AND IDCompania = " & IDCompania.ToString
        strSQL += " AND IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            objDB.EjecutaDB(strSQL, Comando)
        Else
            objDB.EjecutaDB(strSQL)
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
    End Sub
    Private Function _Selecciona() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        Dim objDS As DataSet

        ' Because the joins are inner joins, a row whose warehouse, company or transaction type
        ' has no match in its table is left out.
        strSQL = "SELECT CKA.IDBodega, B.Nombre AS NombreBodega, CKA.IDCompania, C.Nombre AS NombreCompania, CKA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKA.Tipo"
        strSQL += " FROM CreaKardexAjuste AS CKA INNER JOIN"
        strSQL += " Bodega AS B ON CKA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CKA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' WHERE 1 = 1 lets each optional filter below be added with AND without checking whether
        ' it is the first one.
        strSQL += " WHERE 1 = 1"
        ' An IDCompania of 0 means no company filter, so every company's rows are returned.
        If IDCompania <> 0 Then strSQL += " AND CKA.IDCompania = " & IDCompania.ToString
        strSQL += _OrdenSQL("CKA.IDBodega,CKA.IDCompania,CKA.IDTipoTransaccion")
        If _EsTransaccion Then
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste", Comando)
        Else
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    Private Function _SeleccionaLlave() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        Dim objDS As DataSet

        strSQL = "SELECT CKA.IDBodega, B.Nombre AS NombreBodega, CKA.IDCompania, C.Nombre AS NombreCompania, CKA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKA.Tipo"
        strSQL += " FROM CreaKardexAjuste AS CKA INNER JOIN"
        strSQL += " Bodega AS B ON CKA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CKA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' This is an exact key lookup: unlike Selecciona, a 0 here is matched literally and is not
        ' treated as "any".
        strSQL += " WHERE CKA.IDBodega = " & IDBodega.ToString
        strSQL += " AND CKA.IDCompania = " & IDCompania.ToString
        strSQL += " AND CKA.IDTipoTransaccion = " & IDTipoTransaccion.ToString
        If _EsTransaccion Then
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste", Comando)
        Else
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    Private Function _SeleccionaBusca() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        Dim objDS As DataSet

        strSQL = "SELECT CKA.IDBodega, B.Nombre AS NombreBodega, CKA.IDCompania, C.Nombre AS NombreCompania, CKA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKA.Tipo"
        strSQL += " FROM CreaKardexAjuste AS CKA INNER JOIN"
        strSQL += " Bodega AS B ON CKA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CKA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL += " WHERE 1 = 1"
        If IDCompania <> 0 Then strSQL += " AND CKA.IDCompania = " & IDCompania.ToString
        ' An empty or unknown CampoBusca adds no search filter, so only the optional company
        ' filter applies.
        Select Case CampoBusca
            Case "IDBodega"
                ' Val turns the search text into a number, so "12abc" gives 12 and plain text
                ' gives 0, and the result is always a numeric literal.
                strSQL += " AND CKA.IDBodega= " & Val(ValorBusca).ToString
            Case "Bodega"
                ' This is a prefix match: a ValorBusca of "Cen" becomes LIKE 'Cen%'. Only quotes
                ' are doubled, so % and _ typed by the user still act as wildcards.
                strSQL += " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "IDTipoTransaccion"
                strSQL += " AND CKA.IDTipoTransaccion = " & Val(ValorBusca).ToString
            Case "TipoTransaccion"
                strSQL += " AND TT.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Tipo"
                strSQL += " AND CKA.Tipo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL += _OrdenSQL("CKA.IDBodega,CKA.IDCompania,CKA.IDTipoTransaccion")
        If _EsTransaccion Then
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste", Comando)
        Else
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function
    Private Sub _SeleccionaProceso()
        ' Loads one record by its full key and copies it into this object's properties.
        Dim obj As DataSet = _SeleccionaLlave()
        If Not _Err Then
            ' Tables(0) is read only when SeleccionaDB reported no error.
            With obj.Tables(0)
                If .Rows.Count > 0 Then
                    ' The values are assigned through the properties, so the key properties then
                    ' hold the values as stored in the table.
                    IDBodega = .Rows(0)("IDBodega")
                    _NombreBodega = .Rows(0)("NombreBodega")
                    IDCompania = .Rows(0)("IDCompania")
                    _NombreCompania = .Rows(0)("NombreCompania")
                    IDTipoTransaccion = .Rows(0)("IDTipoTransaccion")
                    _NombreTipoTransaccion = .Rows(0)("NombreTipoTransaccion")
                    Tipo = .Rows(0)("Tipo")
                Else
                    ' A key with no matching row is reported as an error, and the message names
                    ' all three IDs so the caller can tell which key was missing.
                    _Err = True
                    _ErrorStr = "Falta información en la entidad CreaKardexAjuste para el IDBodega " & IDBodega.ToString & " IDCompania " & IDCompania.ToString & " IDTipoTransaccion " & IDTipoTransaccion.ToString
                End If
            End With
        End If
    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objDB As Object = TipoDB("strConnSQL")

        Dim strSQL As String
        Dim objDS As DataSet

        strSQL = "SELECT CKA.IDBodega, B.Nombre AS NombreBodega, CKA.IDCompania, C.Nombre AS NombreCompania, CKA.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion,CKA.Tipo"
        strSQL += " FROM CreaKardexAjuste AS CKA INNER JOIN"
        strSQL += " Bodega AS B ON CKA.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON CKA.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoTransaccion AS TT ON CKA.IDTipoTransaccion = TT.IDTipoTransaccion"
        strSQL += " WHERE 1 = 1"

        ' Each ID filters the rows only when it is nonzero, so leaving both at 0 lists the whole
        ' table.
        If IDBodega <> 0 Then
            strSQL += " AND CKA.IDBodega = " & IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL += " AND CKA.IDCompania = " & IDCompania.ToString
        End If
        ' When either sort value is empty, the default key order is used directly; otherwise
        ' _OrdenSQL still falls back to it if the values fail its checks.
        If CampoOrdena = "" Or TipoOrdena = "" Then
            strSQL += " ORDER BY CKA.IDBodega,CKA.IDCompania,CKA.IDTipoTransaccion"
        Else
            strSQL += _OrdenSQL("CKA.IDBodega,CKA.IDCompania,CKA.IDTipoTransaccion")
        End If
        If _EsTransaccion Then
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste", Comando)
        Else
            objDS = objDB.SeleccionaDB(strSQL, "CreaKardexAjuste")
        End If

        _Err = objDB.Err
        _ErrorStr = objDB.ErrorStr
        Return objDS
    End Function

#End Region

#Region "Funciones Especificas"
    ''' <summary>
    ''' Accepts CampoOrdena only as a comma-separated list of names made of word characters, dots
    ''' and brackets, and TipoOrdena only as empty, ASC or DESC in any case; anything else gives the
    ''' default order. For example, "B.Nombre" with "desc" gives " ORDER BY B.Nombre desc", while
    ''' "Nombre DESC" in CampoOrdena fails the first pattern and the default is returned.
    ''' </summary>
    Private Function _OrdenSQL(OrdenDefecto As String) As String
        ' If(…, "") turns Nothing into an empty string before Trim, and an empty field name then
        ' fails the pattern because it needs at least one character.
        Dim strCampo As String = If(CampoOrdena, "").Trim()
        Dim strTipo As String = If(TipoOrdena, "").Trim()
        If Not Regex.IsMatch(strCampo, "^[\w\.\[\]]+(\s*,\s*[\w\.\[\]]+)*$") OrElse Not Regex.IsMatch(strTipo, "^(?i:ASC|DESC)?$") Then
            Return " ORDER BY " & OrdenDefecto
        End If
        Return " ORDER BY " & strCampo & " " & strTipo
    End Function
    ''' <summary>
    ''' Maps indexes 0 to 4 to the CampoBusca names that _SeleccionaBusca recognizes; any other
    ''' value leaves the return value unset, so the function returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                _ComboSeleccion = "IDBodega"
            Case TipoBusqueda.Bodega
                _ComboSeleccion = "Bodega"
            Case TipoBusqueda.IDTipoTransaccion
                _ComboSeleccion = "IDTipoTransaccion"
            Case TipoBusqueda.TipoTransaccion
                _ComboSeleccion = "TipoTransaccion"
            Case TipoBusqueda.Tipo
                _ComboSeleccion = "Tipo"
        End Select
    End Function

#End Region

#Region "Subs y Funciones"

    ''' <summary>
    ''' The public members are thin wrappers, so any behavior change belongs in the private workers
    ''' above.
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
    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' The five names are listed in the same order as TipoBusqueda, so the position of the
        ' chosen entry can be passed to ComboSeleccion.
        _ComboBusqueda("IDBodega, Bodega, IDTipoTransaccion, NombreTipoTransaccion, Tipo", ddlBusqueda)
    End Sub
    Public Function ComboSeleccion(Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function
#End Region

End Class
