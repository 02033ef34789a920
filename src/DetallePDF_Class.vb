' Maps rows of the DetallePDF table, keyed by IDPDF and IDDetallePDF, to properties and builds the
' SQL that inserts, updates, deletes and reads those rows. Each data method gets a late-bound
' helper from TipoDB("strConnSQL") and sends it a SQL string built by concatenation. It then
' copies the helper's Err and ErrorStr into _Err and _ErrorStr, so callers must check those after
' every call. Once Comando has been set, each statement runs through it instead of on its own.
' Listing queries take their ORDER BY from _OrdenaSQL, and SeleccionaProceso reads one keyed row
' back into the properties.
Imports Microsoft.VisualBasic

Public Class DetallePDF_Class
    Inherits EntidadGenerica_Class

    'Propiedades que requieren funcion Get - Set

    Private _Comando As Object
    ''' <summary>
    ''' Becomes True only in the Comando setter and is never set back to False here, so once a
    ''' command is assigned every later call on this instance runs through it.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDPDF As Integer
    Private _IDDetallePDF As Integer
    Private _Campo As String
    Private _Objeto As String
    Private _Fuente As String
    Private _Tamano As Integer
    Private _Xi As Integer
    Private _Xf As Integer
    Private _Yi As Integer
    Private _Yf As Integer
    Private _Valor As String
    Private _IDTipoCodigo As String
    Private _DetalleNum As Integer
    Private _IDBodega As Integer
    Private _IDCompania As Integer
    Private _Salto As String
    Private _Detalle As String

    ''' <summary>
    ''' Positions of the search columns in the list that ComboBusqueda passes on; ComboSeleccion
    ''' turns a selected position back into a column name, so the order here and in that list must
    ''' stay the same.
    ''' </summary>
    Private Enum TipoBusqueda As Integer
        IDPDF = 0
        Campo = 1
        Objeto = 2
        Valor = 3
    End Enum

    'Propiedades que requieren funcion Get - Set
    ''' <summary>
    ''' Comando utilizado para hacer transacciones SQL
    ''' </summary>
    Public Property Comando() As Object
        Get
            Return _Comando
        End Get
        Set(ByVal Value As Object)
            ' Assigning any value, Nothing included, switches the instance into transaction mode.
            _Comando = Value
            _EsTransaccion = True
        End Set
    End Property
    Public Property IDPDF() As Integer
        Get
            Return _IDPDF
        End Get
        Set(ByVal Value As Integer)
            _IDPDF = Value
        End Set
    End Property
    Public Property IDDetallePDF() As Integer
        Get
            Return _IDDetallePDF
        End Get
        Set(ByVal Value As Integer)
            _IDDetallePDF = Value
        End Set
    End Property
    Public Property Campo() As String
        Get
            Return _Campo
        End Get
        Set(ByVal Value As String)
            _Campo = Value
        End Set
    End Property
    Public Property Objeto() As String
        Get
            Return _Objeto
        End Get
        Set(ByVal Value As String)
            _Objeto = Value
        End Set
    End Property
    Public Property Fuente() As String
        Get
            Return _Fuente
        End Get
        Set(ByVal Value As String)
            _Fuente = Value
        End Set
    End Property
    Public Property Tamano() As Integer
        Get
            Return _Tamano
        End Get
        Set(ByVal Value As Integer)
            _Tamano = Value
        End Set
    End Property
    Public Property Detalle() As String
        Get
            Return _Detalle
        End Get
        Set(ByVal Value As String)
            _Detalle = Value
        End Set
    End Property
    Public Property Xi() As Integer
        Get
            Return _Xi
        End Get
        Set(ByVal Value As Integer)
            _Xi = Value
        End Set
    End Property
    Public Property Xf() As Integer
        Get
            Return _Xf
        End Get
        Set(ByVal Value As Integer)
            _Xf = Value
        End Set
    End Property
    Public Property Yi() As Integer
        Get
            Return _Yi
        End Get
        Set(ByVal Value As Integer)
            _Yi = Value
        End Set
    End Property
    Public Property Yf() As Integer
        Get
            Return _Yf
        End Get
        Set(ByVal Value As Integer)
            _Yf = Value
        End Set
    End Property
    Public Property Valor() As String
        Get
            Return _Valor
        End Get
        Set(ByVal Value As String)
            _Valor = Value
        End Set
    End Property
    Public Property IDTipoCodigo() As String
        Get
            Return _IDTipoCodigo
        End Get
        Set(ByVal Value As String)
            _IDTipoCodigo = Value
        End Set
    End Property
    Public Property DetalleNum() As Integer
        Get
            Return _DetalleNum
        End Get
        Set(ByVal Value As Integer)
            _DetalleNum = Value
        End Set
    End Property
    Public Property IDBodega() As Integer
        Get
            Return _IDBodega
        End Get
        Set(ByVal Value As Integer)
            _IDBodega = Value
        End Set
    End Property
    Public Property IDCompania() As Integer
        Get
            Return _IDCompania
        End Get
        Set(ByVal Value As Integer)
            _IDCompania = Value
        End Set
    End Property
    Public Property Salto() As String
        Get
            Return _Salto
        End Get
        Set(ByVal Value As String)
            _Salto = Value
        End Set
    End Property

    'Funciones a desarrollar

    Private Function _OrdenaSQL(ByVal OrdenDefecto As String) As String

        ' Only these names can reach the ORDER BY clause. The match ignores case, and the text
        ' returned is the entry from this array, not the caller's string. The column is spelled
        ' Tamaño, so a request for "Tamano" matches nothing and falls back to the default order.
        Dim Columnas() As String = {"IDPDF", "IDDetallePDF", "Campo", "Objeto", "Fuente", "Tamaño", "Xi", "Xf", "Yi", "Yf", "Valor", "IDTipoCodigo", "DetalleNum", "IDBodega", "IDCompania", "Salto"}

        ' If either sort setting is unset, the default order passed in is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Return " ORDER BY " & OrdenDefecto
        End If

        Dim Solicitada As String = CStr(CampoOrdena).Trim()
        Dim Columna As String = Array.Find(Columnas, Function(c) String.Equals(c, Solicitada, StringComparison.OrdinalIgnoreCase))
        Dim Direccion As String = CStr(TipoOrdena).Trim().ToUpperInvariant()

        ' Example: CampoOrdena " xi " and TipoOrdena "desc" give " ORDER BY Xi DESC"; TipoOrdena
        ' "down" or an unknown column gives " ORDER BY " followed by OrdenDefecto.
        If Columna Is Nothing Or (Direccion <> "ASC" And Direccion <> "DESC") Then
            Return " ORDER BY " & OrdenDefecto
        End If

        Return " ORDER BY " & Columna & " " & Direccion

    End Function

    Private Sub _Agrega()
        Dim dbTrans As Object
        Dim strSQL As String

        ' TipoDB returns an Object, so EjecutaDB, Err and ErrorStr are resolved at run time, and a
        ' misspelled member fails only when this line path executes.
        dbTrans = TipoDB("strConnSQL")

        ' The column list and the VALUES appended below must stay in the same order.
        strSQL = "INSERT INTO DetallePDF (IDPDF,IDDetallePDF,Campo,Objeto,Fuente,Tamaño,Xi,Xf,Yi,Yf,Valor,IDTipoCodigo,DetalleNum,IDBodega,IDCompania,Salto)"
        strSQL += " VALUES ("
        strSQL += IDPDF.ToString & ","
        strSQL += IDDetallePDF.ToString & ","
        ' String fields that are Nothing or empty become NULL, because VB compares Nothing to a
        ' string as "". Otherwise each single quote is doubled, so a'b is written as 'a''b'.
        strSQL += IIf(Campo = Nothing, "NULL", "'" & Replace(Campo, "'", "''") & "'") + ","
        strSQL += IIf(Objeto = Nothing, "NULL", "'" & Replace(Objeto, "'", "''") & "'") + ","
        strSQL += IIf(Fuente = Nothing, "NULL", "'" & Replace(Fuente, "'", "''") & "'") + ","
        ' Numeric fields holding 0 are stored as NULL, so 0 itself cannot be saved as a value; any
        ' other value is sent as quoted text, for example Tamano 12 becomes '12'.
        strSQL += IIf(Tamano = 0, "NULL", "'" & Tamano.ToString & "'") + ","
        strSQL += IIf(Xi = 0, "NULL", "'" & Xi.ToString & "'") + ","
        strSQL += IIf(Xf = 0, "NULL", "'" & Xf.ToString & "'") + ","
        strSQL += IIf(Yi = 0, "NULL", "'" & Yi.ToString & "'") + ","
        strSQL += IIf(Yf = 0, "NULL", "'" & Yf.ToString & "'") + ","
        strSQL += IIf(Valor = Nothing, "NULL", "'" & Replace(Valor, "'", "''") & "'") + ","
        strSQL += IIf(IDTipoCodigo = Nothing, "NULL", "'" & Replace(IDTipoCodigo, "'", "''") & "'") + ","
        strSQL += IIf(DetalleNum = 0, "NULL", "'" & DetalleNum.ToString & "'") + ","
        strSQL += IIf(IDBodega = 0, "NULL", "'" & IDBodega.ToString & "'") + ","
        strSQL += IIf(IDCompania = 0, "NULL", "'" & IDCompania.ToString & "'") + ","
        strSQL += IIf(Salto = Nothing, "NULL", "'" & Replace(Salto, "'", "''") & "'") + ")"

        ' With a command assigned, the statement joins its transaction; otherwise the helper runs
        ' it alone.
        If _EsTransaccion Then
            dbTrans.EjecutaDB(strSQL, Comando)
        Else
            dbTrans.EjecutaDB(strSQL)
        End If

        ' Copied right after execution so the state reflects this statement only; the next call of
        ' any data method overwrites it.
        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Sub

    Private Sub _Elimina()
        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        ' Removes the rows matching both key parts, using IDPDF and IDDetallePDF exactly as they
        ' are set, 0 included.
        strSQL = "DELETE FROM DetallePDF"
        strSQL += " WHERE IDPDF = " & IDPDF.ToString
        strSQL += " AND IDDetallePDF = " & IDDetallePDF.ToString

        If _EsTransaccion Then
            dbTrans.EjecutaDB(strSQL, Comando)
        Else
            dbTrans.EjecutaDB(strSQL)
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Sub

    Private Sub _Modifica()
        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        strSQL = "UPDATE DetallePDF SET "
        ' Uses the same NULL and quoting rules as _Agrega. The key columns, IDBodega and
        ' IDCompania are not in the SET list, so an update leaves them as stored.
        strSQL += " Campo = " + IIf(Campo = Nothing, "NULL", "'" & Replace(Campo, "'", "''") & "'") + ","
        strSQL += " Objeto = " + IIf(Objeto = Nothing, "NULL", "'" & Replace(Objeto, "'", "''") & "'") + ","
        strSQL += " Fuente = " + IIf(Fuente = Nothing, "NULL", "'" & Replace(Fuente, "'", "''") & "'") + ","
        strSQL += " Tamaño = " + IIf(Tamano = 0, "NULL", "'" & Tamano.ToString & "'") + ","
        strSQL += " Xi = " + IIf(Xi = 0, "NULL", "'" & Xi.ToString & "'") + ","
        strSQL += " Xf = " + IIf(Xf = 0, "NULL", "'" & Xf.ToString & "'") + ","
        strSQL += " Yi = " + IIf(Yi = 0, "NULL", "'" & Yi.ToString & "'") + ","
        strSQL += " Yf = " + IIf(Yf = 0, "NULL", "'" & Yf.ToString & "'") + ","
        strSQL += " Valor = " + IIf(Valor = Nothing, "NULL", "'" & Replace(Valor, "'", "''") & "'") + ","
        strSQL += " IDTipoCodigo = " + IIf(IDTipoCodigo = Nothing, "NULL", "'" & Replace(IDTipoCodigo, "'", "''") & "'") + ","
        strSQL += " DetalleNum = " + IIf(DetalleNum = 0, "NULL", DetalleNum.ToString) + ","
        strSQL += " Salto = " + IIf(Salto = Nothing, "NULL", "'" & Replace(Salto, "'", "''") & "'")
        ' The WHERE clause uses the current key properties, so these must identify the row before
        ' Modifica is called.
        strSQL += " WHERE IDPDF = " & IDPDF.ToString
        strSQL += " AND IDDetallePDF = " & IDDetallePDF.ToString

        If _EsTransaccion Then
            dbTrans.EjecutaDB(strSQL, Comando)
        Else
            dbTrans.EjecutaDB(strSQL)
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        ' Returns every detail row of the current IDPDF in a table named DetallePDF. Rows are
        ' ordered by key unless a valid sort is requested.
        strSQL = "SELECT IDPDF,IDDetallePDF,Campo,Objeto,Fuente,Tamaño,Xi,Xf,Yi,Yf,Valor,IDTipoCodigo,DetalleNum,IDBodega,IDCompania,Salto"
        strSQL += " FROM DetallePDF"
        strSQL += " WHERE IDPDF = " & IDPDF.ToString

        strSQL += _OrdenaSQL("IDPDF,IDDetallePDF")

        If _EsTransaccion Then
            _Selecciona = dbTrans.SeleccionaDB(strSQL, "DetallePDF", Comando)
        Else
            _Selecciona = dbTrans.SeleccionaDB(strSQL, "DetallePDF")
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Function _SeleccionaLlave() As DataSet

        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        ' Reads one detail row by its full key; SeleccionaProceso relies on this result to load
        ' the properties.
        strSQL = "SELECT IDPDF,IDDetallePDF,Campo,Objeto,Fuente,Tamaño,Xi,Xf,Yi,Yf,Valor,IDTipoCodigo,DetalleNum,IDBodega,IDCompania,Salto"
        strSQL += " FROM DetallePDF"
        strSQL += " WHERE IDPDF = " & IDPDF.ToString
        strSQL += " AND IDDetallePDF = " & IDDetallePDF.ToString

        If _EsTransaccion Then
            _SeleccionaLlave = dbTrans.SeleccionaDB(strSQL, "DetallePDF", Comando)
        Else
            _SeleccionaLlave = dbTrans.SeleccionaDB(strSQL, "DetallePDF")
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Function _SeleccionaBusca() As DataSet

        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        strSQL = "SELECT IDPDF,IDDetallePDF,Campo,Objeto,Fuente,Tamaño,Xi,Xf,Yi,Yf,Valor,IDTipoCodigo,DetalleNum,IDBodega,IDCompania,Salto"
        strSQL += " FROM DetallePDF"
        ' The search always stays inside the current IDPDF, and the Select Case below adds at most
        ' one more filter.
        strSQL += " WHERE IDPDF = " & IDPDF.ToString

        'Selecciona por cualquier campo de la entidad
        Select Case CampoBusca
            Case "IDPDF"
                ' Val reads the leading number of ValorBusca, so "12abc" gives 12 and "abc" gives
                ' 0. Because the IDPDF filter above still applies, a different number yields no
                ' rows.
                strSQL = strSQL & " AND IDPDF = " & Val(ValorBusca).ToString
            Case "IDDetallePDF"
                strSQL = strSQL & " AND IDDetallePDF = " & Val(ValorBusca).ToString
            Case "Campo"
                ' Text searches are prefix matches: ValorBusca "Tot" gives Campo LIKE 'Tot%'.
                ' Quotes are doubled, but a % or _ inside ValorBusca still acts as a LIKE
                ' wildcard.
                strSQL = strSQL & " AND Campo LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Objeto"
                strSQL = strSQL & " AND Objeto LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
            Case "Valor"
                strSQL = strSQL & " AND Valor LIKE '" & Replace(ValorBusca, "'", "''") & "%'"
        End Select

        ' A CampoBusca that matches none of the cases adds no filter, which leaves the full list
        ' for the IDPDF.
        strSQL += _OrdenaSQL("IDPDF,IDDetallePDF")

        If _EsTransaccion Then
            _SeleccionaBusca = dbTrans.SeleccionaDB(strSQL, "DetallePDF", Comando)
        Else
            _SeleccionaBusca = dbTrans.SeleccionaDB(strSQL, "DetallePDF")
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Sub _SeleccionaProceso()

        Dim dtsDetallePDF As DataSet
        Dim dtbDetallePDF As DataTable = Nothing

        ' Loads the properties from the row with the current IDPDF and IDDetallePDF. On a query
        ' error no property is changed, and _Err stays as the query left it.
        dtsDetallePDF = _SeleccionaLlave()

        If _Err = False Then
            dtbDetallePDF = dtsDetallePDF.Tables(0)
            If dtbDetallePDF.Rows.Count > 0 Then

                ' Only the first row is read. Null columns come back through IIf as Nothing, which
                ' sets integer properties to 0 and string properties to Nothing. These are the
                ' same values that _Agrega and _Modifica write back as NULL.
                IDPDF = dtbDetallePDF.Rows(0).Item("IDPDF")
                IDDetallePDF = dtbDetallePDF.Rows(0).Item("IDDetallePDF")
                Campo = IIf(dtbDetallePDF.Rows(0).IsNull("Campo"), Nothing, dtbDetallePDF.Rows(0).Item("Campo"))
                Objeto = IIf(dtbDetallePDF.Rows(0).IsNull("Objeto"), Nothing, dtbDetallePDF.Rows(0).Item("Objeto"))
                Fuente = IIf(dtbDetallePDF.Rows(0).IsNull("Fuente"), Nothing, dtbDetallePDF.Rows(0).Item("Fuente"))
                Tamano = IIf(dtbDetallePDF.Rows(0).IsNull("Tamaño"), Nothing, dtbDetallePDF.Rows(0).Item("Tamaño"))
                Xi = IIf(dtbDetallePDF.Rows(0).IsNull("Xi"), Nothing, dtbDetallePDF.Rows(0).Item("Xi"))
                Xf = IIf(dtbDetallePDF.Rows(0).IsNull("Xf"), Nothing, dtbDetallePDF.Rows(0).Item("Xf"))
                Yi = IIf(dtbDetallePDF.Rows(0).IsNull("Yi"), Nothing, dtbDetallePDF.Rows(0).Item("Yi"))
                Yf = IIf(dtbDetallePDF.Rows(0).IsNull("Yf"), Nothing, dtbDetallePDF.Rows(0).Item("Yf"))
                Valor = IIf(dtbDetallePDF.Rows(0).IsNull("Valor"), Nothing, dtbDetallePDF.Rows(0).Item("Valor"))
                IDTipoCodigo = IIf(dtbDetallePDF.Rows(0).IsNull("IDTipoCodigo"), Nothing, dtbDetallePDF.Rows(0).Item("IDTipoCodigo"))
                DetalleNum = IIf(dtbDetallePDF.Rows(0).IsNull("DetalleNum"), Nothing, dtbDetallePDF.Rows(0).Item("DetalleNum"))
                IDBodega = IIf(dtbDetallePDF.Rows(0).IsNull("IDBodega"), Nothing, dtbDetallePDF.Rows(0).Item("IDBodega"))
                IDCompania = IIf(dtbDetallePDF.Rows(0).IsNull("IDCompania"), Nothing, dtbDetallePDF.Rows(0).Item("IDCompania"))
                Salto = IIf(dtbDetallePDF.Rows(0).IsNull("Salto"), Nothing, dtbDetallePDF.Rows(0).Item("Salto"))

            Else
                ' A key with no row is reported as an error, and the message includes both key
                ' values.
                _Err = True
                _ErrorStr = "Falta información en la entidad DetallePDF para el IDPDF " & IDPDF.ToString & " y IDDetallePDF " & IDDetallePDF.ToString
            End If
        End If

        ' The data set and its table are disposed whether or not the row was found.
        If Not dtsDetallePDF Is Nothing Then
            dtsDetallePDF.Dispose()
            dtsDetallePDF = Nothing
        End If

        If Not dtbDetallePDF Is Nothing Then
            dtbDetallePDF.Dispose()
            dtbDetallePDF = Nothing
        End If


    End Sub

    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim dbTrans As Object
        Dim strSQL As String

        dbTrans = TipoDB("strConnSQL")

        strSQL = "SELECT IDPDF,IDDetallePDF,Campo,Objeto,Fuente,Tamaño,Xi,Xf,Yi,Yf,Valor,IDTipoCodigo,DetalleNum,IDBodega,IDCompania,Salto"
        strSQL += " FROM DetallePDF"
        ' The 1 = 1 condition lets each optional filter below begin with AND, whichever of them
        ' apply. With none of them set, every row of the table is returned.
        strSQL += " WHERE 1 = 1"

        ' A zero IDPDF or IDDetallePDF, or a Nothing or empty Campo, is treated as unset and
        ' skipped. Campo must match exactly here, unlike the LIKE prefix match in SeleccionaBusca.
        If Not IDPDF = Nothing Then
            strSQL += " AND IDPDF = " & IDPDF.ToString
        End If

        If Not IDDetallePDF = Nothing Then
            strSQL += " AND IDDetallePDF = " & IDDetallePDF.ToString
        End If

        If Not Campo = Nothing Then
            strSQL += " AND Campo = '" & Replace(Campo, "'", "''") & "'"
        End If

        strSQL += _OrdenaSQL("IDPDF, IDDetallePDF ")

        If _EsTransaccion Then
            _SeleccionaBuscaGeneral = dbTrans.SeleccionaDB(strSQL, "DetallePDF", Comando)
        Else
            _SeleccionaBuscaGeneral = dbTrans.SeleccionaDB(strSQL, "DetallePDF")
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Function _Maximo() As Long

        Dim dbTrans As Object
        Dim strSQL As String
        dbTrans = TipoDB("strConnSQL")

        ' Gives the highest IDDetallePDF under the current IDPDF; at the time the query runs, any
        ' number above it is not yet used for that IDPDF.
        strSQL = "Select Max(IDDetallePDF) From DetallePDF"
        strSQL += " WHERE IDPDF = " & IDPDF.ToString
        ' Inside a transaction the query goes through Comando. Val turns a non-numeric result
        ' into 0.
        If _EsTransaccion Then
            _Maximo = Val(dbTrans.CampoDB(strSQL, Comando))
        Else
            _Maximo = Val(dbTrans.CampoDB(strSQL))
        End If

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Function _MaximoDetalleNum() As Long

        Dim dbTrans As Object
        Dim strSQL As String
        dbTrans = TipoDB("strConnSQL")

        ' Gives the highest DetalleNum under the current IDPDF, turned into a number by Val as in
        ' _Maximo.
        strSQL = "Select Max(DetalleNum) From DetallePDF"
        strSQL += " WHERE IDPDF = " & IDPDF.ToString
        _MaximoDetalleNum = Val(dbTrans.CampoDB(strSQL))

        _Err = dbTrans.Err
        _ErrorStr = dbTrans.ErrorStr

    End Function

    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        'Esta funcion se usa a nivel interno de las funciones de la clase
        '(aplica a las funciones que sacan listados horizontales), que se puede usar
        'para establecer equivalencias entre el numero que se selecciona en el combo
        'versus lo que se selecciona por SQL
        _ComboSeleccion = Nothing

        ' Example: 2 gives "Objeto"; a number outside 0 to 3 matches no case and returns Nothing.
        Select Case Seleccion
            Case TipoBusqueda.IDPDF
                _ComboSeleccion = "IDPDF"
            Case TipoBusqueda.Campo
                _ComboSeleccion = "Campo"
            Case TipoBusqueda.Objeto
                _ComboSeleccion = "Objeto"
            Case TipoBusqueda.Valor
                _ComboSeleccion = "Valor"
        End Select

    End Function

    ''' <summary>
    ''' The public members below only forward to the private members of the same name, so their
    ''' behaviour and error state are those described there.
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

        Selecciona = _Selecciona()

    End Function

    Public Function SeleccionaLlave() As DataSet

        SeleccionaLlave = _SeleccionaLlave()

    End Function

    Public Function SeleccionaBusca() As DataSet

        SeleccionaBusca = _SeleccionaBusca()

    End Function

    ''' <summary>
    ''' After this call, check _Err: it is True both on a query error and when no row has the key.
    ''' </summary>
    Public Sub SeleccionaProceso()

        _SeleccionaProceso()

    End Sub

    Public Function SeleccionaBuscaGeneral() As DataSet

        SeleccionaBuscaGeneral = _SeleccionaBuscaGeneral()

    End Function

    Public Function Maximo() As Long

        ' Uses the current IDPDF, which must be set before the call.
        Maximo = _Maximo()

    End Function

    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        ' Items are listed in TipoBusqueda order. Adding a search column means changing this list,
        ' the enum and the Select Case of _ComboSeleccion together.
        _ComboBusqueda("IDPDF,Campo,Objeto,Valor", ddlBusqueda)
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        ' The names returned match the CampoBusca cases handled in _SeleccionaBusca.
        ComboSeleccion = _ComboSeleccion(Seleccion)

    End Function

End Class
