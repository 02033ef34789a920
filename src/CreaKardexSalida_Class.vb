''' <summary>
''' Reads and writes rows of the CreaKardexSalida table, each identified by four IDs (bodega,
''' compañía, tipo de salida, tipo de transacción) plus a text column Tipo, by building SQL text and
''' passing it to the helper from General_Module.TipoDB("strConnSQL"). After each call, the helper's
''' Err and ErrorStr are copied into _Err and _ErrorStr, so callers check _Err after every
''' operation. Once Comando is set, every later call hands that object to the helper instead of
''' using the plain overload. The select methods join Bodega, Compania, TipoSalida and
''' TipoTransaccion to add their names. SeleccionaProceso loads one keyed row back into the
''' properties, including the read-only names, and the public methods only forward to the private
''' ones.
''' </summary>
Public Class CreaKardexSalida_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Passed as the extra argument to EjecutaDB and SeleccionaDB whenever _EsTransaccion is true.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Starts False and is set only by the Comando setter; nothing here sets it back to False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As Long
    Private _IDTipoSalida As Integer
    Private _IDTipoTransaccion As Integer
    Private _Tipo As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoSalida As String
    Private _NombreTipoTransaccion As String

#Region "Constructor"
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal value As Object)
            ' The flag below is set even when value is Nothing, so assigning Nothing still sends
            ' every later call down the Comando path.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property
    ''' <summary>
    ''' IDBodega, IDCompania, IDTipoSalida and IDTipoTransaccion together form the WHERE key of
    ''' Elimina, Modifica and SeleccionaLlave, so all four must be set before those calls.
    ''' </summary>
    Public Property IDBodega() As Long
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Long)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Long)
            _IDCompania = Value
        End Set
    End Property
    Public Property IDTipoSalida() As Integer
        Get
            Return _IDTipoSalida
        End Get
        Set(ByVal Value As Integer)
            _IDTipoSalida = Value
        End Set
    End Property
    Public Property IDTipoTransaccion() As Integer
        Get
            Return _IDTipoTransaccion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoTransaccion = Value
        End Set
    End Property
    ''' <summary>
    ''' Tipo is the only column outside the key and the only one that Modifica writes.
    ''' </summary>
    Public Property Tipo() As String
        Get
            Return _Tipo
        End Get
        Set(ByVal Value As String)
            _Tipo = Value
        End Set
    End Property
    ''' <summary>
    ''' The four Nombre values are filled only by SeleccionaProceso; until it finds a row, they stay
    ''' Nothing.
    ''' </summary>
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
    Public ReadOnly Property NombreTipoSalida() As String
        Get
            Return _NombreTipoSalida
        End Get
    End Property
    Public ReadOnly Property NombreTipoTransaccion() As String
        Get
            Return _NombreTipoTransaccion
        End Get
    End Property
#End Region

#Region "Agrega"
    Private Sub _Agrega()
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String

        ' The numeric IDs go in unquoted through ToString, and Tipo is the only quoted value.
        Sql = "INSERT INTO CreaKardexSalida (IDBodega,IDCompania,IDTipoSalida,IDTipoTransaccion,Tipo)"
        Sql = Sql & " VALUES ("
        Sql = Sql & Me.IDBodega.ToString & ","
        Sql = Sql & Me.IDCompania.ToString & ","
        Sql = Sql & Me.IDTipoSalida.ToString & ","
        Sql = Sql & Me.IDTipoTransaccion.ToString & ",'"
        ' Doubling single quotes keeps Tipo inside its literal, e.g. O'Neil becomes 'O''Neil'.
        Sql = Sql & Replace(Me.Tipo, "'", "''") & "')"
        ' The same two-way choice appears in every data method, so a set Comando affects inserts,
        ' deletes, updates and selects alike.
        If _EsTransaccion Then
            TipoDB.EjecutaDB(Sql, Me.Comando)
        Else
            TipoDB.EjecutaDB(Sql)
        End If
        ' The helper's error state is copied, not raised, so a failed insert shows up only through
        ' _Err and _ErrorStr.
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

    End Sub
#End Region

#Region "Elimina"
    Private Sub _Elimina()
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String

        ' All four key columns are matched, so one call removes only rows sharing the whole key.
        Sql = "DELETE FROM CreaKardexSalida"
        Sql = Sql & " WHERE IDBodega = " & Me.IDBodega.ToString
        Sql = Sql & " AND IDCompania = " & Me.IDCompania.ToString
        Sql = Sql & " AND IDTipoSalida = " & Me.IDTipoSalida.ToString
        Sql = Sql & " AND IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString

        If _EsTransaccion Then
            TipoDB.EjecutaDB(Sql, Me.Comando)
        Else
            TipoDB.EjecutaDB(Sql)
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

    End Sub
#End Region

#Region "Modifica"
    Private Sub _Modifica()
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String

        Sql = "UPDATE CreaKardexSalida"
        ' The key columns appear only in WHERE, so they cannot be changed here; changing one of
        ' them takes Elimina followed by Agrega.
        Sql = Sql & " SET Tipo = '" & Replace(Me.Tipo, "'", "''") & "'"
        Sql = Sql & " WHERE IDBodega = " & Me.IDBodega.ToString
        Sql = Sql & " AND IDCompania = " & Me.IDCompania.ToString
        Sql = Sql & " AND IDTipoSalida = " & Me.IDTipoSalida.ToString
        Sql = Sql & " AND IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString

        If _EsTransaccion Then
            TipoDB.EjecutaDB(Sql, Me.Comando)
        Else
            TipoDB.EjecutaDB(Sql)
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

    End Sub
#End Region

#Region "Selecciona"
    ''' <summary>
    ''' Uses CampoOrdena and TipoOrdena only when both pass the patterns below, else falls back to
    ''' the four-key order. For example, "CKS.Tipo, [B].Nombre" with "desc" gives " ORDER BY
    ''' CKS.Tipo, [B].Nombre desc", while "Tipo DESC" as the field fails because of the inner space
    ''' and gets the default.
    ''' </summary>
    Private Function _OrdenaSql() As String
        Dim Campo As String = Convert.ToString(Me.CampoOrdena).Trim()
        Dim Direccion As String = Convert.ToString(Me.TipoOrdena).Trim()
        ' One name, bracketed or a plain letter/underscore word, optionally followed by one
        ' dot-qualified part such as CKS.IDBodega or [B].[Nombre].
        Dim Identificador As String = "(\[[^\]]+\]|[A-Za-z_]\w*)(\.(\[[^\]]+\]|[A-Za-z_]\w*))?"
        ' The field list allows comma-separated names with spaces around the commas, and the
        ' direction may be empty, ASC or DESC in any letter case.
        If System.Text.RegularExpressions.Regex.IsMatch(Campo, "^" & Identificador & "(\s*,\s*" & Identificador & ")*\z") _
            AndAlso System.Text.RegularExpressions.Regex.IsMatch(Direccion, "^(ASC|DESC)?\z", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Return " ORDER BY " & Campo & " " & Direccion
        End If
        Return " ORDER BY CKS.IDBodega,CKS.IDCompania,CKS.IDTipoSalida,CKS.IDTipoTransaccion"
    End Function

    ''' <summary>
    ''' Lists every row with its four joined names; an unmatched ID in any joined table drops the
    ''' row because all joins are INNER.
    ''' </summary>
    Private Function _Selecciona() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String
        Dim Ds As DataSet

        Sql = "SELECT CKS.IDBodega, B.Nombre AS NombreBodega, CKS.IDCompania, C.Nombre AS NombreCompania, CKS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, "
        Sql = Sql & " CKS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKS.Tipo"
        Sql = Sql & " FROM CreaKardexSalida AS CKS INNER JOIN"
        Sql = Sql & " Bodega AS B ON CKS.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON CKS.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " TipoSalida AS TI ON CKS.IDTipoSalida = TI.IDTipoSalida INNER JOIN"
        Sql = Sql & " TipoTransaccion AS TT ON CKS.IDTipoTransaccion = TT.IDTipoTransaccion"
        ' WHERE 1 = 1 lets each optional filter be appended as " AND ..." without tracking whether
        ' it is the first.
        Sql = Sql & " WHERE 1 = 1"


        ' An IDCompania of 0 means no company filter, so all companies are returned.
        If Me.IDCompania <> 0 Then
            Sql = Sql & " AND CKS.IDCompania = " & Me.IDCompania.ToString
        End If
        Sql = Sql & _OrdenaSql()
        If _EsTransaccion Then
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida", Me.Comando)
        Else
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida")
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

        Return Ds
    End Function
#End Region

#Region "Selecciona Llave"
    ''' <summary>
    ''' Filters on all four key values exactly, including zeros, and adds no ORDER BY;
    ''' SeleccionaProceso reads only the first row of the result.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String
        Dim Ds As DataSet

        Sql = "SELECT  CKS.IDBodega, B.Nombre AS NombreBodega, CKS.IDCompania, C.Nombre AS NombreCompania, CKS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, "
        Sql = Sql & " CKS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKS.Tipo"
        Sql = Sql & " FROM CreaKardexSalida AS CKS INNER JOIN"
        Sql = Sql & " Bodega AS B ON CKS.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON CKS.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " TipoSalida AS TI ON CKS.IDTipoSalida = TI.IDTipoSalida INNER JOIN"
        Sql = Sql & " TipoTransaccion AS TT ON CKS.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql = Sql & " WHERE CKS.IDBodega = " & Me.IDBodega.ToString
        Sql = Sql & " AND CKS.IDCompania = " & Me.IDCompania.ToString
        Sql = Sql & " AND CKS.IDTipoSalida = " & Me.IDTipoSalida.ToString
        Sql = Sql & " AND CKS.IDTipoTransaccion = " & Me.IDTipoTransaccion.ToString

        If _EsTransaccion Then
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida", Me.Comando)
        Else
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida")
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

        Return Ds
    End Function
#End Region

#Region "Selecciona Busca"
    ''' <summary>
    ''' CampoBusca is compared against these names as text, and the numeric values are the indexes
    ''' that ComboSeleccion turns back into names.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega = 0
        Bodega = 1
        IDTipoSalida = 2
        TipoSalida = 3
        IDTipoTransaccion = 4
        TipoTransaccion = 5
        Tipo = 6
    End Enum
    Private Function _SeleccionaBusca() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String
        Dim Ds As DataSet

        Sql = "SELECT CKS.IDBodega, B.Nombre AS NombreBodega, CKS.IDCompania, C.Nombre AS NombreCompania, CKS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, "
        Sql = Sql & " CKS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKS.Tipo"
        Sql = Sql & " FROM CreaKardexSalida AS CKS INNER JOIN"
        Sql = Sql & " Bodega AS B ON CKS.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON CKS.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " TipoSalida AS TI ON CKS.IDTipoSalida = TI.IDTipoSalida INNER JOIN"
        Sql = Sql & " TipoTransaccion AS TT ON CKS.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql = Sql & " WHERE 1 = 1"

        If Me.IDCompania <> 0 Then
            Sql = Sql & " AND CKS.IDCompania = " & Me.IDCompania.ToString
        End If
        ' A CampoBusca that matches no name adds no search filter, leaving only the optional
        ' company filter.
        Select Case Me.CampoBusca
            Case TipoBusqueda.IDBodega.ToString
                ' Val reads the leading number and CLng rounds it, so "12abc" searches for 12 and
                ' "abc" for 0.
                Sql = Sql & " AND CKS.IDBodega= " & CLng(Val(Me.ValorBusca)).ToString
            Case TipoBusqueda.Bodega.ToString
                ' Name searches are prefix matches: ValorBusca "Cen" becomes B.Nombre LIKE 'Cen%',
                ' with quotes doubled as in Agrega.
                Sql = Sql & " AND B.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDTipoSalida.ToString
                Sql = Sql & " AND CKS.IDTipoSalida = " & CLng(Val(Me.ValorBusca)).ToString
            Case TipoBusqueda.TipoSalida.ToString
                Sql = Sql & " AND TI.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.IDTipoTransaccion.ToString
                Sql = Sql & " AND CKS.IDTipoTransaccion = " & CLng(Val(Me.ValorBusca)).ToString
            Case TipoBusqueda.TipoTransaccion.ToString
                Sql = Sql & " AND TT.Nombre LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
            Case TipoBusqueda.Tipo.ToString
                Sql = Sql & " AND Tipo LIKE '" & Replace(Me.ValorBusca, "'", "''") & "%'"
        End Select

        Sql = Sql & _OrdenaSql()
        If _EsTransaccion Then
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida", Me.Comando)
        Else
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida")
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

        Return Ds
    End Function
#End Region

#Region "SeleccionaProceso"
    ''' <summary>
    ''' Needs the four key properties set beforehand, since the lookup uses them. On a hit it
    ''' overwrites every property from the first row; on no rows it sets _Err itself with a message
    ''' naming the key.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim Ds As DataSet
        Dim Dt As DataTable
        Ds = _SeleccionaLlave()
        ' When the query itself failed, Ds is not read and the helper's error is left as reported.
        If Not _Err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                Me.IDBodega = Dt.Rows(0).Item("IDBodega")
                Me._NombreBodega = Dt.Rows(0).Item("NombreBodega")
                Me.IDCompania = Dt.Rows(0).Item("IDCompania")
                Me._NombreCompania = Dt.Rows(0).Item("NombreCompania")
                Me.IDTipoSalida = Dt.Rows(0).Item("IDTipoSalida")
                Me._NombreTipoSalida = Dt.Rows(0).Item("NombreTipoSalida")
                Me.IDTipoTransaccion = Dt.Rows(0).Item("IDTipoTransaccion")
                Me._NombreTipoTransaccion = Dt.Rows(0).Item("NombreTipoTransaccion")
                Me.Tipo = Dt.Rows(0).Item("Tipo")
            Else
                ' The properties keep the values that were searched for, so the message shows the
                ' exact key that was missing.
                _Err = True : _ErrorStr = "Falta información en la entidad CreaKardexSalida para el IDBodega " & Me.IDBodega.ToString _
                & " IDCompania " & Me.IDCompania.ToString & " TipoSalida " & Me.IDTipoSalida.ToString & " IDTipoTransaccion " & Me.IDTipoTransaccion.ToString

            End If
        End If
    End Sub
#End Region

#Region "SeleccionaBusquedaGeneral"

    ''' <summary>
    ''' Like Selecciona, but also filters on IDBodega when it is nonzero, so 0 in either ID widens
    ''' the search.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim TipoDB As Object = General_Module.TipoDB("strConnSQL")
        Dim Sql As String
        Dim Ds As DataSet

        Sql = "SELECT   CKS.IDBodega, B.Nombre AS NombreBodega, CKS.IDCompania, C.Nombre AS NombreCompania, CKS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, "
        Sql = Sql & " CKS.IDTipoTransaccion, TT.Nombre AS NombreTipoTransaccion, CKS.Tipo"
        Sql = Sql & " FROM CreaKardexSalida AS CKS INNER JOIN"
        Sql = Sql & " Bodega AS B ON CKS.IDBodega = B.IDBodega INNER JOIN"
        Sql = Sql & " Compania AS C ON CKS.IDCompania = C.IDCompania INNER JOIN"
        Sql = Sql & " TipoSalida AS TI ON CKS.IDTipoSalida = TI.IDTipoSalida INNER JOIN"
        Sql = Sql & " TipoTransaccion AS TT ON CKS.IDTipoTransaccion = TT.IDTipoTransaccion"
        Sql = Sql & " WHERE 1 = 1"


        If Me.IDBodega <> 0 Then
            Sql = Sql & " AND CKS.IDBodega = " & Me.IDBodega.ToString
        End If
        If Me.IDCompania <> 0 Then
            Sql = Sql & " AND CKS.IDCompania = " & Me.IDCompania.ToString
        End If
        ' Both ordering values must be present; if either is Nothing, the default order is used,
        ' unlike _OrdenaSql, which accepts an empty direction on its own.
        If Me.CampoOrdena = Nothing Or Me.TipoOrdena = Nothing Then
            Sql = Sql & " ORDER BY CKS.IDBodega,CKS.IDCompania,CKS.IDTipoSalida,CKS.IDTipoTransaccion"
        Else
            Sql = Sql & _OrdenaSql()
        End If
        If _EsTransaccion Then
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida", Me.Comando)
        Else
            Ds = TipoDB.SeleccionaDB(Sql, "CreaKardexSalida")
        End If
        _Err = TipoDB.Err : _ErrorStr = TipoDB.ErrorStr

        Return Ds
    End Function

#End Region

#Region "Combo Seleccion"
    ''' <summary>
    ''' Turns an index from the search combo into the text that SeleccionaBusca expects in
    ''' CampoBusca; an index outside 0 to 6 matches no Case and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Select Case Seleccion
            Case TipoBusqueda.IDBodega : Return TipoBusqueda.IDBodega.ToString
            Case TipoBusqueda.Bodega : Return TipoBusqueda.Bodega.ToString
            Case TipoBusqueda.IDTipoSalida : Return TipoBusqueda.IDTipoSalida.ToString
            Case TipoBusqueda.TipoSalida : Return TipoBusqueda.TipoSalida.ToString
            Case TipoBusqueda.IDTipoTransaccion : Return TipoBusqueda.IDTipoTransaccion.ToString
            Case TipoBusqueda.TipoTransaccion : Return TipoBusqueda.TipoTransaccion.ToString
            Case TipoBusqueda.Tipo : Return TipoBusqueda.Tipo.ToString
        End Select
    End Function
#End Region

#Region "Sub Funciones"

    ''' <summary>
    ''' The public members add nothing to the private ones; the key and filter properties must be
    ''' set before calling them.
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
        ' The list has seven entries in the same order as the TipoBusqueda values 0 to 6.
        _ComboBusqueda("IDBodega, Bodega, IDTipoSalida, NombreTipoSalida, IDTipoTransaccion, NombreTipoTransaccion,Tipo", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' For example, ComboSeleccion(3) returns "TipoSalida", which SeleccionaBusca matches to a
    ''' prefix search on TI.Nombre.
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

#End Region
End Class
