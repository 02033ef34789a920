''' <summary>
''' Maps rows of the Impresora table, keyed by the pair IDBodega plus IDImpresora, to properties and
''' builds the SQL to add, delete, update, list, search and load them. Each data method gets a
''' database object from TipoDB("strConnSQL"), runs a concatenated SQL string through it and copies
''' its Err and ErrorStr into the inherited _Err and _ErrorStr, so callers must check _Err after
''' every call. Listing and searching first validate the inherited sort settings CampoOrdena and
''' TipoOrdena. SeleccionaProceso loads the properties from a key set beforehand, and the public
''' members only forward to the private ones.
''' </summary>
Public Class Impresora_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Search fields for the non-alias mode; their names, taken with Enum.GetName, are the strings
    ''' _SeleccionaBusca compares CampoBusca against, so renaming a member changes which search
    ''' matches.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega                    'Fuente de Informacion
        Bodega                      'Fuente de Informacion
        IDImpresora                 'Campo llave de la Tabla
        Nombre                      'Identificador en El sistema
        Puerto                      'Dato del catalogo
        DireccionIP              'Dato del catalogo
    End Enum
    ''' <summary>
    ''' Reduced field list for alias mode; its implicit values 0 and 1 overlap TipoBusqueda.IDBodega
    ''' and Bodega, which is why _ComboSeleccion picks the enum by the bAlias flag.
    ''' </summary>
    Private Enum TipoBusquedaAlias
        IDImpresora
        Nombre
    End Enum
    Private _IDBodega As Integer
    Private _IDImpresora As Integer
    Private _Nombre As String
    Private _Puerto As String
    Private _DireccionIP As String
    ''' <summary>
    ''' Set only by _SeleccionaProceso from the joined Bodega row, hence NombreBodega has no setter.
    ''' </summary>
    Private _NombreBodega As String

    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal value As Integer)
            _IDBodega = value
        End Set
    End Property

  
    Public Property IDImpresora() As Integer
        Get
            Return _IDImpresora
        End Get
        Set(ByVal value As Integer)
            _IDImpresora = value
        End Set
    End Property


 
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
        End Set
    End Property


  
    Public Property Puerto() As String
        Get
            Return _Puerto
        End Get
        Set(ByVal value As String)
            _Puerto = value
        End Set
    End Property

  
    Public Property DireccionIP() As String
        Get
            Return _DireccionIP
        End Get
        Set(ByVal value As String)
            _DireccionIP = value
        End Set
    End Property


  
    Public ReadOnly Property NombreBodega() As String
        Get
            Return _NombreBodega
        End Get
    End Property

    Private Sub _Agrega()
        ' Both key parts are inserted exactly as the caller set them; no ID is generated here, and
        ' Maximo gives the current highest IDImpresora in the warehouse from which a caller can
        ' derive the next one.
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "INSERT INTO Impresora (IDBodega,IDImpresora,Nombre,Puerto,DireccionIP)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & IDBodega.ToString & ","
        strSQL = strSQL & IDImpresora.ToString & ",'"
        ' Single quotes are doubled so the value stays inside its SQL literal, e.g. a name Lab's
        ' is written as 'Lab''s'.
        strSQL = strSQL & Replace(Nombre, "'", "''") & "','"
        strSQL = strSQL & Replace(Puerto, "'", "''") & "','"
        strSQL = strSQL & Replace(DireccionIP, "'", "''") & "')"
        oDB.EjecutaDB(strSQL)
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "DELETE FROM Impresora"
        ' A row is identified only by the pair, so both IDBodega and IDImpresora must be set
        ' before deleting.
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDImpresora = " & IDImpresora.ToString
        oDB.EjecutaDB(strSQL)
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    ''' <summary>
    ''' Only the descriptive columns change; the key pair appears only in the WHERE clause, so a
    ''' printer cannot be moved to another warehouse through this method.
    ''' </summary>
    Private Sub _Modifica()
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "UPDATE Impresora SET "
        strSQL = strSQL & " Nombre = '" & Replace(Nombre, "'", "''") & "',"
        strSQL = strSQL & " Puerto = '" & Replace(Puerto, "'", "''") & "',"
        strSQL = strSQL & " DireccionIP = '" & Replace(DireccionIP, "'", "''") & "'"

        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDImpresora = " & IDImpresora.ToString
        oDB.EjecutaDB(strSQL)
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Sub

    ''' <summary>
    ''' CampoOrdena and TipoOrdena are appended raw into ORDER BY, so they are checked here,
    ''' case-insensitively. Convert.ToString turns Nothing into an empty string, which fails the
    ''' field pattern because at least one identifier is required, while an empty direction passes.
    ''' </summary>
    Private Function _OrdenValido() As Boolean
        Dim strCampo As String = Convert.ToString(CampoOrdena)
        Dim strTipo As String = Convert.ToString(TipoOrdena)
        ' One sort item: word characters, dots and brackets, optionally followed by ASC or DESC.
        ' With the outer pattern, "I.Nombre DESC, [Puerto]" passes, while "Nombre + 1" fails on
        ' the space and plus sign.
        Dim strIdent As String = "[\w\.\[\]]+(\s+(ASC|DESC))?"
        If Not System.Text.RegularExpressions.Regex.IsMatch(strCampo, "^\s*" & strIdent & "(\s*,\s*" & strIdent & ")*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then Return False
        Return System.Text.RegularExpressions.Regex.IsMatch(strTipo, "^\s*(ASC|DESC)?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    Private Function _Selecciona(ByVal bAlias As Boolean) As DataSet
        ' On an invalid sort, Nothing is returned with _Err set, so callers must check _Err before
        ' using the DataSet.
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido"
            Return Nothing
        End If
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT I.IDBodega, B.Nombre AS NombreBodega, IDImpresora"
        ' With bAlias the printer ID column comes back as Identificador instead of IDImpresora,
        ' and consumers must read it by that name.
        If bAlias Then strSQL = strSQL & " AS Identificador"
        strSQL = strSQL & " ,I.Nombre, Puerto, DireccionIP"
        strSQL = strSQL & " FROM Impresora AS I INNER JOIN Bodega AS B ON I.IDBodega = B.IDBodega"
        ' WHERE 1 = 1 lets every optional filter below be appended uniformly with AND.
        strSQL = strSQL & " WHERE 1 = 1"
        ' IDBodega 0 means no warehouse filter, so printers of all warehouses are listed.
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND I.IDBodega = " & IDBodega.ToString
        End If
        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        _Selecciona = oDB.SeleccionaDB(strSQL, "Impresora")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Function

    ''' <summary>
    ''' Loads the row for the exact key pair; there is no IDBodega 0 shortcut and no sort, so
    ''' _OrdenValido is not needed. Because of the inner join, a printer whose warehouse has no
    ''' Bodega row is not returned.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT I.IDBodega, B.Nombre AS NombreBodega, IDImpresora, I.Nombre, Puerto, DireccionIP"
        strSQL = strSQL & " FROM Impresora AS I INNER JOIN Bodega AS B ON I.IDBodega = B.IDBodega"
        strSQL = strSQL & " WHERE I.IDBodega = " & IDBodega.ToString
        strSQL = strSQL & " AND IDImpresora = " & IDImpresora.ToString
        _SeleccionaLlave = oDB.SeleccionaDB(strSQL, "Impresora")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Function

    ''' <summary>
    ''' Same query as _Selecciona plus at most one filter chosen by CampoBusca and ValorBusca.
    ''' </summary>
    Private Function _SeleccionaBusca(ByVal bAlias As Boolean) As DataSet
        If Not _OrdenValido() Then
            _Err = True
            _ErrorStr = "Criterio de ordenamiento no válido"
            Return Nothing
        End If
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT I.IDBodega, B.Nombre AS NombreBodega, IDImpresora"
        If bAlias Then strSQL = strSQL & " AS Identificador"
        strSQL = strSQL & " ,I.Nombre, Puerto, DireccionIP"
        strSQL = strSQL & " FROM Impresora AS I INNER JOIN Bodega AS B ON I.IDBodega = B.IDBodega"
        strSQL = strSQL & " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL = strSQL & " AND I.IDBodega = " & IDBodega.ToString
        End If
        ' A CampoBusca that matches no enum name, such as an empty string, adds no filter, and the
        ' result equals that of Selecciona.
        Select Case CampoBusca
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDBodega)
                ' Val keeps only the leading number of ValorBusca, so "12abc" gives 12 and text
                ' without digits gives 0; invariant culture keeps the decimal point from becoming
                ' a comma. If IDBodega is also non-zero, both conditions must hold.
                strSQL = strSQL & " AND I.IDBodega = " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Bodega)
                ' Text fields use prefix matching: ValorBusca "Cen" becomes LIKE 'Cen%'. Any % or
                ' _ typed in ValorBusca still act as LIKE wildcards.
                strSQL = strSQL & " AND B.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDImpresora)
                strSQL = strSQL & " AND IDImpresora= " & Val(ValorBusca).ToString(System.Globalization.CultureInfo.InvariantCulture)
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nombre)
                strSQL = strSQL & " AND I.Nombre LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Puerto)
                strSQL = strSQL & " AND Puerto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.DireccionIP)
                strSQL = strSQL & " AND DireccionIP LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        strSQL = strSQL & " ORDER BY " & CampoOrdena & " " & TipoOrdena
        _SeleccionaBusca = oDB.SeleccionaDB(strSQL, "Impresora")
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Function

    Private Sub _SeleccionaProceso()
        ' IDBodega and IDImpresora must be set before this call; the other properties are
        ' overwritten from the matching row.
        Dim DsLlave As DataSet = _SeleccionaLlave()
        Dim oDt As DataTable

        If Not _Err Then

            oDt = DsLlave.Tables(0)
            ' No row means the key does not exist or its warehouse is missing from Bodega; this is
            ' reported through _Err, and the properties keep their previous values.
            If oDt.Rows.Count > 0 Then
                ' Each Item value is converted implicitly to the property type, so these columns
                ' are expected to be non-NULL.
                IDBodega = oDt.Rows(0).Item("IDBodega")
                _NombreBodega = oDt.Rows(0).Item("NombreBodega")
                IDImpresora = oDt.Rows(0).Item("IDImpresora")
                Nombre = oDt.Rows(0).Item("Nombre")
                Puerto = oDt.Rows(0).Item("Puerto")
                DireccionIP = oDt.Rows(0).Item("DireccionIP")
            Else
                _Err = True
                _ErrorStr = "Falta información en la entidad Origen para el IDImpresora " & IDImpresora.ToString
            End If
        End If
        If Not DsLlave Is Nothing Then
            DsLlave.Dispose()
            DsLlave = Nothing
        End If
        If Not oDt Is Nothing Then
            oDt.Dispose()
            oDt = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Highest printer ID within the current warehouse only. If CampoDB returns empty or
    ''' non-numeric text, Val turns it into 0.
    ''' </summary>
    Private Function _Maximo() As Long
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT Max(IDImpresora) FROM Impresora"
        strSQL = strSQL & " WHERE IDBodega = " & IDBodega.ToString
        _Maximo = Val(oDB.CampoDB(strSQL))
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
    End Function

    ''' <summary>
    ''' Maps a numeric combo index to a field name, using TipoBusquedaAlias when bAlias is True; an
    ''' index outside the chosen enum leaves the result Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer, Optional ByVal bAlias As Boolean = False) As String
        If Not bAlias Then
            Select Case Seleccion
                Case TipoBusqueda.IDBodega
                    _ComboSeleccion = "IDBodega"
                Case TipoBusqueda.Bodega
                    _ComboSeleccion = "Bodega"
                Case TipoBusqueda.IDImpresora
                    _ComboSeleccion = "IDImpresora"
                Case TipoBusqueda.Nombre
                    _ComboSeleccion = "Nombre"
                Case TipoBusqueda.Puerto
                    _ComboSeleccion = "Puerto"
                Case TipoBusqueda.DireccionIP
                    _ComboSeleccion = "DireccionIP"
            End Select
        Else
            Select Case Seleccion
                Case TipoBusquedaAlias.IDImpresora
                    _ComboSeleccion = "IDEstacion"
                Case TipoBusquedaAlias.Nombre
                    _ComboSeleccion = "Nombre"
            End Select
        End If
    End Function


    ''' <summary>
    ''' Refills the drop-down with this warehouse's printers in ID order, using the name as both the
    ''' shown text and the item value. The list is cleared only when the query succeeds, so after an
    ''' error the previous items remain.
    ''' </summary>
    Private Sub _CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim oDB As Object = TipoDB("strConnSQL")
        ' The NOLOCK table hint reads without waiting on locks, so the list can include rows from
        ' uncommitted transactions.
        Dim strSQL As String = "SELECT IDImpresora, Nombre FROM Impresora(NOLOCK)"
        strSQL = strSQL & " WHERE IDBodega=" & IDBodega.ToString()
        strSQL = strSQL & " ORDER BY IDImpresora"
        Dim Ds As DataSet = oDB.SeleccionaDB(strSQL, "Impresora")
        Dim Dt As DataTable
        Dim Dr As DataRow
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
        If Not _Err Then
            Dt = Ds.Tables(0)
            ComboBox.Items.Clear()
            If Dt.Rows.Count > 0 Then
                For Each Dr In Dt.Rows
                    ComboBox.Items.Add(Dr("Nombre"))
                    ' Add places the new item last, so Count - 1 addresses it in order to set its
                    ' value.
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(Dr("Nombre"))
                Next
            End If
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Differs from _CargaComboDB only in the item value, which is IDImpresora as text (e.g. "3")
    ''' and can be parsed back into the key.
    ''' </summary>
    Private Sub _CargaComboConID(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        Dim oDB As Object = TipoDB("strConnSQL")
        Dim strSQL As String = "SELECT IDImpresora, Nombre FROM Impresora(NOLOCK)"
        strSQL = strSQL & " WHERE IDBodega=" & IDBodega.ToString()
        strSQL = strSQL & " ORDER BY IDImpresora"
        Dim Ds As DataSet = oDB.SeleccionaDB(strSQL, "Impresora")
        Dim Dt As DataTable
        Dim Dr As DataRow
        _Err = oDB.Err
        _ErrorStr = oDB.ErrorStr
        If Not _Err Then
            Dt = Ds.Tables(0)
            ComboBox.Items.Clear()
            If Dt.Rows.Count > 0 Then
                For Each Dr In Dt.Rows
                    ComboBox.Items.Add(Dr("Nombre"))
                    ComboBox.Items(ComboBox.Items.Count - 1).Value = CStr(Dr("IDImpresora"))
                Next
            End If
        End If
        If Not Ds Is Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If
        If Not Dt Is Nothing Then
            Dt.Dispose()
            Dt = Nothing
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

    ''' <summary>
    ''' bAlias defaults to False, which keeps the IDImpresora column name.
    ''' </summary>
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
    ''' Builds a comma-separated list of search field names for the inherited _ComboBusqueda. The
    ''' non-alias list uses ", " as separator, while the alias list uses "," with no space, giving
    ''' "IDImpresora,Nombre".
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object, Optional ByVal bAlias As Boolean = False)
        If Not bAlias Then
            Dim strTipoBusqueda As String = [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDBodega) & ", "
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Bodega) & ", "
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.IDImpresora) & ", "
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Nombre) & ", "
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.Puerto) & ", "
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusqueda), TipoBusqueda.DireccionIP)
            _ComboBusqueda(strTipoBusqueda, ddlBusqueda)
        Else
            Dim strTipoBusqueda As String = [Enum].GetName(GetType(TipoBusquedaAlias), TipoBusquedaAlias.IDImpresora) & ","
            strTipoBusqueda = strTipoBusqueda & [Enum].GetName(GetType(TipoBusquedaAlias), TipoBusquedaAlias.Nombre)
            _ComboBusqueda(strTipoBusqueda, ddlBusqueda)
        End If
    End Sub

    ''' <summary>
    ''' Always uses the non-alias mapping, so index 0 gives "IDBodega" and index 5 gives
    ''' "DireccionIP".
    ''' </summary>
    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion, False)
    End Function

    Public Sub CargaComboDB(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboDB(ComboBox)
    End Sub
    Public Sub CargaComboConID(ByRef ComboBox As System.Web.UI.WebControls.DropDownList)
        _CargaComboConID(ComboBox)
    End Sub
End Class
