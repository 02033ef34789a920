''' <summary>
''' Stores and queries, for each warehouse, company and reception type, how one field of an entity
''' behaves: whether it is visible, editable, modifiable or mandatory, and its default value. Each
''' public method forwards to a private one that builds SQL text from the current property values
''' and runs it through the object returned by TipoDB("strConnSQL"). Every call copies that object's
''' Err and ErrorStr into _Err and _ErrorStr, so callers check Err after each operation. Once
''' Comando has been assigned, every statement runs with it, so the work can join an outside
''' transaction. SeleccionaProceso fills the properties from one keyed row, and readValorDefault
''' uses it to look up a single default value.
''' </summary>
Public Class ConfiguracionDocumentoCita_Class
    Inherits EntidadGenerica_Class

    ''' <summary>
    ''' Command passed to EjecutaDB and SeleccionaDB when _EsTransaccion is True; its type is left
    ''' open as Object.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Switched on by the Comando setter and never switched back off in this class, so every later
    ''' call on the same instance uses Comando.
    ''' </summary>
    Private _EsTransaccion As Boolean = False
    Private _IDBodega As Long
    Private _IDCompania As String
    Private _IDTipoRecepcion As Integer
    Private _Entidad As String
    Private _Campo As String
    Private _Visible As String
    Private _Editable As String
    Private _Modificable As String
    Private _ValorDefault As String
    Private _Obligatorio As String
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoRecepcion As String

    ''' <summary>
    ''' Member order matches the indexes in _ComboSeleccion and the list given to ComboBusqueda, so
    ''' Visible is 6 in all three.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoRecepcion
        TipoRecepcion
        Entidad
        Campo
        Visible
        Editable
        Modificable
        ValorDefault
        Obligatorio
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

    Public Property IDTipoRecepcion() As Integer
        Get
            Return _IDTipoRecepcion
        End Get
        Set(ByVal Value As Integer)
            _IDTipoRecepcion = Value
        End Set
    End Property

    Public Property Entidad() As String
        Get
            Return _Entidad
        End Get
        Set(ByVal Value As String)
            _Entidad = Value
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

    Public Property Visible() As String
        Get
            Return _Visible
        End Get
        Set(ByVal Value As String)
            _Visible = Value
        End Set
    End Property

    Public Property Modificable() As String
        Get
            Return _Modificable
        End Get
        Set(ByVal Value As String)
            _Modificable = Value
        End Set
    End Property

    Public Property Editable() As String
        Get
            Return _Editable
        End Get
        Set(ByVal Value As String)
            _Editable = Value
        End Set
    End Property

    Public Property ValorDefault() As String
        Get
            Return _ValorDefault
        End Get
        Set(ByVal Value As String)
            _ValorDefault = Value
        End Set
    End Property

    Public Property Obligatorio() As String
        Get
            Return _Obligatorio
        End Get
        Set(ByVal Value As String)
            _Obligatorio = Value
        End Set
    End Property

    ''' <summary>
    ''' The three name properties are read-only and are filled only by SeleccionaProceso from the
    ''' joined Bodega, Compania and TipoRecepcion rows.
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

    Public ReadOnly Property NombreTipoRecepcion() As String
        Get
            Return _NombreTipoRecepcion
        End Get
    End Property

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal, for example O'Brien
    ''' becomes O''Brien.
    ''' </summary>
    Private Shared Function EscapaTexto(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Checks a caller-supplied ORDER BY before it is pasted into SQL. campo must be one or more
    ''' comma-separated identifiers, each optionally qualified once, so "CDC.Campo, Entidad" passes
    ''' but "Campo DESC" or "Campo;x" fails. tipo must be ASC or DESC in any case once trimmed.
    ''' </summary>
    Private Shared Function OrdenValido(ByVal campo As String, ByVal tipo As String) As Boolean
        Dim strIdentificador As String = "[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?"
        Dim strTipo As String = tipo.Trim()

        ' Anchored with ^ and $ and allowing only whitespace around the commas, so nothing can
        ' follow the last identifier.
        If Not System.Text.RegularExpressions.Regex.IsMatch(campo, "^\s*" + strIdentificador + "(\s*,\s*" + strIdentificador + ")*\s*$") Then
            Return False
        End If
        Return String.Equals(strTipo, "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTipo, "DESC", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub _Agrega()
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Numeric keys are written without quotes and text columns inside quotes, each text value
        ' passed through EscapaTexto.
        strSQL = "INSERT INTO ConfiguracionDocumentoCita (IDBodega,IDCompania,IDTipoRecepcion,"
        strSQL += " Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio)"
        strSQL += " VALUES ("
        strSQL += IDBodega.ToString + ","
        strSQL += IDCompania.ToString + ","
        strSQL += IDTipoRecepcion.ToString + ",'"
        strSQL += EscapaTexto(Entidad) + "','"
        strSQL += EscapaTexto(Campo) + "','"
        strSQL += EscapaTexto(Visible) + "','"
        strSQL += EscapaTexto(Editable) + "','"
        strSQL += EscapaTexto(Modificable) + "',"
        ' In VB a String compared with Nothing also matches "", so an empty ValorDefault is stored
        ' as NULL rather than ''.
        strSQL += IIf(ValorDefault = Nothing, "NULL", "'" + EscapaTexto(ValorDefault) + "'") + ",'"
        strSQL += EscapaTexto(Obligatorio) + "')"
        ' Same branch in every data method: with a Comando the statement runs on it, otherwise the
        ' connection object runs it on its own.
        If _EsTransaccion Then
            objConexion.EjecutaDB(strSQL, Comando)
        Else
            objConexion.EjecutaDB(strSQL)
        End If
        ' Copies the outcome of the statement into the instance, where the public Err and ErrorStr
        ' expose it.
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
    End Sub

    Private Sub _Elimina()
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' The row key is the five columns IDBodega, IDCompania, IDTipoRecepcion, Entidad and
        ' Campo, and each must be set before calling.
        strSQL = "DELETE FROM ConfiguracionDocumentoCita"
        strSQL += " WHERE IDBodega = " + IDBodega.ToString
        strSQL += " AND IDCompania = " + IDCompania.ToString
        strSQL += " AND IDTipoRecepcion = " + IDTipoRecepcion.ToString
        strSQL += " AND Entidad = '" + EscapaTexto(Entidad) + "'"
        strSQL += " AND Campo = '" + EscapaTexto(Campo) + "'"
        If _EsTransaccion Then
            objConexion.EjecutaDB(strSQL, Comando)
        Else
            objConexion.EjecutaDB(strSQL)
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
    End Sub

    Private Sub _Modifica()
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim strSQL As String

        ' Changes only the four flags and the default; the five key columns act solely as the
        ' WHERE filter and cannot be changed here.
        strSQL = "UPDATE ConfiguracionDocumentoCita SET "
        strSQL += " Visible = '" + EscapaTexto(Visible) + "',"
        strSQL += " Editable = '" + EscapaTexto(Editable) + "',"
        strSQL += " Modificable = '" + EscapaTexto(Modificable) + "',"
        strSQL += " ValorDefault = " + IIf(ValorDefault = Nothing, "NULL", "'" + EscapaTexto(ValorDefault) + "'") + ","
        strSQL += " Obligatorio = '" + EscapaTexto(Obligatorio) + "'"
        strSQL += " WHERE IDBodega = " + IDBodega.ToString
        strSQL += " AND IDCompania = " + IDCompania.ToString
        strSQL += " AND IDTipoRecepcion = " + IDTipoRecepcion.ToString
        strSQL += " AND Entidad = '" + EscapaTexto(Entidad) + "'"
        strSQL += " AND Campo = '" + EscapaTexto(Campo) + "'"
        If _EsTransaccion Then
            objConexion.EjecutaDB(strSQL, Comando)
        Else
            objConexion.EjecutaDB(strSQL)
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
    End Sub

    Private Function _Selecciona() As DataSet
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        ' The inner joins drop any configuration row whose warehouse and company pair is not in
        ' BodegaCompania, or whose reception type has no TipoRecepcion row.
        strSQL = "SELECT CDC.IDBodega, B.Nombre AS NombreBodega, CDC.IDCompania, C.Nombre AS NombreCompania, CDC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CDC.Entidad, CDC.Campo, CDC.Visible, CDC.Editable, CDC.Modificable, CDC.ValorDefault, CDC.Obligatorio"
        strSQL += " FROM ConfiguracionDocumentoCita AS CDC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CDC.IDBodega = BC.IDBodega AND CDC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CDC.IDTipoRecepcion = TR.IDTipoRecepcion"
        ' The constant condition lets each later filter start with AND whether or not an earlier
        ' one was added.
        strSQL += " WHERE 1 = 1"
        ' A company of 0 means no company filter, so every company's rows come back.
        If IDCompania <> 0 Then
            strSQL += " AND CDC.IDCompania = " + IDCompania.ToString
        End If
        ' With `Or` and `OrElse` read left to right, OrdenValido runs only when both sort values
        ' are non-empty; an empty or rejected sort falls back to key order.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL += " ORDER BY CDC.IDBodega,CDC.IDCompania,CDC.IDTipoRecepcion,Entidad,Campo"
        Else
            ' TipoOrdena is appended untrimmed, which is harmless because SQL ignores the extra
            ' spaces.
            strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita", Comando)
        Else
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita")
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
        Return ds
    End Function

    Private Function _SeleccionaLlave() As DataSet
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "SELECT  CDC.IDBodega, B.Nombre AS NombreBodega, CDC.IDCompania, C.Nombre AS NombreCompania, CDC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CDC.Entidad, CDC.Campo, CDC.Visible, CDC.Editable, CDC.Modificable, CDC.ValorDefault, CDC.Obligatorio"
        strSQL += " FROM ConfiguracionDocumentoCita AS CDC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CDC.IDBodega = BC.IDBodega AND CDC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CDC.IDTipoRecepcion = TR.IDTipoRecepcion"
        ' Filters on the full five-column key, so it returns at most the one matching
        ' configuration row.
        strSQL += " WHERE CDC.IDBodega = " + IDBodega.ToString
        strSQL += " AND CDC.IDCompania = " + IDCompania.ToString
        strSQL += " AND CDC.IDTipoRecepcion = " + IDTipoRecepcion.ToString
        strSQL += " AND Entidad = '" + EscapaTexto(Entidad) + "'"
        strSQL += " AND Campo = '" + EscapaTexto(Campo) + "'"
        If _EsTransaccion Then
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita", Comando)
        Else
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita")
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
        Return ds
    End Function

    Private Function _SeleccionaBusca() As DataSet
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "SELECT  CDC.IDBodega, B.Nombre AS NombreBodega, CDC.IDCompania, C.Nombre AS NombreCompania, CDC.IDTipoRecepcion, TR.Nombre AS NombreTipoRecepcion, "
        strSQL += " CDC.Entidad, CDC.Campo, CDC.Visible, CDC.Editable, CDC.Modificable, CDC.ValorDefault, CDC.Obligatorio"
        strSQL += " FROM ConfiguracionDocumentoCita AS CDC INNER JOIN"
        strSQL += " BodegaCompania AS BC ON CDC.IDBodega = BC.IDBodega AND CDC.IDCompania = BC.IDCompania INNER JOIN"
        strSQL += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        strSQL += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        strSQL += " TipoRecepcion AS TR ON CDC.IDTipoRecepcion = TR.IDTipoRecepcion"
        strSQL += " WHERE 1 = 1"
        If IDCompania <> 0 Then
            strSQL += " AND CDC.IDCompania = " + IDCompania.ToString
        End If
        ' CampoBusca picks the single column filtered by ValorBusca, and an unrecognised or empty
        ' CampoBusca adds no filter. The ID cases pass through Val and CLng, so "12abc" gives 12
        ' and "abc" gives 0. The text cases are prefix matches, so "Pla" finds PlacaTractor.
        Select Case CampoBusca
            Case "IDBodega" : strSQL = strSQL + " AND CDC.IDBodega = " + CLng(Val(ValorBusca)).ToString
            Case "Bodega" : strSQL = strSQL + " AND B.Nombre LIKE '" + EscapaTexto(ValorBusca) + "%'"
            ' This case and the Compania case are accepted here even though ComboBusqueda does not
            ' offer them.
            Case "IDCompania" : strSQL = strSQL + " AND CDC.IDCompania = " + CLng(Val(ValorBusca)).ToString
            Case "Compania" : strSQL = strSQL + " AND C.Nombre LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "IDTipoRecepcion" : strSQL = strSQL + " AND CDC.IDTipoRecepcion = " + CLng(Val(ValorBusca)).ToString
            Case "TipoRecepcion" : strSQL = strSQL + " AND TR.Nombre LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Entidad" : strSQL = strSQL + " AND Entidad LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Campo" : strSQL = strSQL + " AND Campo LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Visible" : strSQL = strSQL + " AND Visible LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Editable" : strSQL = strSQL + " AND Editable LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Modificable" : strSQL = strSQL + " AND Modificable LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "ValorDefault" : strSQL = strSQL + " AND ValorDefault LIKE '" + EscapaTexto(ValorBusca) + "%'"
            Case "Obligatorio" : strSQL = strSQL + " AND Obligatorio LIKE '" + EscapaTexto(ValorBusca) + "%'"
        End Select
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL += " ORDER BY CDC.IDBodega,CDC.IDCompania,CDC.IDTipoRecepcion,Entidad,Campo"
        Else
            strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita", Comando)
        Else
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita")
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Loads the row matching the current key into the properties, including the three read-only
    ''' names.
    ''' </summary>
    Private Sub _SeleccionaProceso()
        Dim ds As DataSet = _SeleccionaLlave()
        Dim dt As DataTable

        ' When the query itself failed, the error from SeleccionaDB stays in _Err and no
        ' properties change.
        If Not _Err Then
            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then
                IDBodega = dt.Rows(0)("IDBodega")
                _NombreBodega = dt.Rows(0)("NombreBodega")
                IDCompania = dt.Rows(0)("IDCompania")
                _NombreCompania = dt.Rows(0)("NombreCompania")
                IDTipoRecepcion = dt.Rows(0)("IDTipoRecepcion")
                _NombreTipoRecepcion = dt.Rows(0)("NombreTipoRecepcion")
                Entidad = dt.Rows(0)("Entidad")
                Campo = dt.Rows(0)("Campo")
                Visible = dt.Rows(0)("Visible")
                Editable = dt.Rows(0)("Editable")
                Modificable = dt.Rows(0)("Modificable")
                ' A NULL default becomes Nothing, matching how _Agrega and _Modifica write Nothing
                ' back as NULL.
                ValorDefault = IIf(dt.Rows(0).IsNull("ValorDefault"), Nothing, dt.Rows(0)("ValorDefault"))
                Obligatorio = dt.Rows(0)("Obligatorio")
            Else
                ' A missing row counts as an error, and the message lists the warehouse, company
                ' and reception-type IDs it searched for.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionDocumentoCita para el IDBodega,IDCompania,IDTipoRecepcion "
                _ErrorStr += IDBodega.ToString + "," + IDCompania.ToString + "," + IDTipoRecepcion.ToString
            End If
        End If
        If ds IsNot Nothing Then
            ds.Dispose()
            ds = Nothing
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Queries the table alone, without the name joins, so the result has no Nombre columns. Each
    ''' criterion left at 0 or empty is skipped: with only IDBodega = 3 set, every configuration of
    ''' warehouse 3 comes back.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet
        Dim objConexion As Object = TipoDB("strConnSQL")
        Dim ds As DataSet
        Dim strSQL As String

        strSQL = "SELECT IDBodega,IDCompania,IDTipoRecepcion,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"
        strSQL += " FROM ConfiguracionDocumentoCita"
        strSQL += " WHERE 1 = 1"
        If IDBodega <> 0 Then
            strSQL += " AND IDBodega = " + IDBodega.ToString
        End If
        If IDCompania <> 0 Then
            strSQL += " AND IDCompania = " + IDCompania.ToString
        End If
        If IDTipoRecepcion <> 0 Then
            strSQL += " AND IDTipoRecepcion = " + IDTipoRecepcion.ToString
        End If
        If Entidad <> Nothing Then
            strSQL += " AND Entidad = '" + EscapaTexto(Entidad) + "'"
        End If
        If Campo <> Nothing Then
            strSQL += " AND Campo = '" + EscapaTexto(Campo) + "'"
        End If
        If CampoOrdena = Nothing Or TipoOrdena = Nothing OrElse Not OrdenValido(CampoOrdena, TipoOrdena) Then
            strSQL += " ORDER BY IDBodega,IDCompania,IDTipoRecepcion,Entidad,Campo"
        Else
            strSQL += " ORDER BY " + CampoOrdena + " " + TipoOrdena
        End If
        If _EsTransaccion Then
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita", Comando)
        Else
            ds = objConexion.SeleccionaDB(strSQL, "ConfiguracionDocumentoCita")
        End If
        _Err = objConexion.Err
        _ErrorStr = objConexion.ErrorStr
        Return ds
    End Function

    ''' <summary>
    ''' Turns a list position back into the search column name, in the same order as ComboBusqueda.
    ''' An index outside 0 to 10 leaves strCombo unassigned and returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String
        Dim strCombo As String

        Select Case Seleccion
            Case 0 : strCombo = "IDBodega"
            Case 1 : strCombo = "Bodega"
            Case 2 : strCombo = "IDTipoRecepcion"
            Case 3 : strCombo = "TipoRecepcion"
            Case 4 : strCombo = "Entidad"
            Case 5 : strCombo = "Campo"
            Case 6 : strCombo = "Visible"
            Case 7 : strCombo = "Editable"
            Case 8 : strCombo = "Modificable"
            Case 9 : strCombo = "ValorDefault"
            Case 10 : strCombo = "Obligatorio"
        End Select
        Return strCombo
    End Function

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

    Public Function SeleccionaBuscaGeneral() As DataSet
        Return _SeleccionaBuscaGeneral()
    End Function

    Public Sub SeleccionaProceso()
        _SeleccionaProceso()
    End Sub

    ''' <summary>
    ''' Fills the search list with the column names understood by _SeleccionaBusca; keep this order
    ''' in step with _ComboSeleccion.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)
        _ComboBusqueda("IDBodega,Bodega,IDTipoRecepcion,TipoRecepcion,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio", ddlBusqueda)
    End Sub

    ''' <summary>
    ''' Cita is the only entity offered, and ComboCampo lists its fields.
    ''' </summary>
    Public Sub ComboEntidad(ByRef ddlEntidad As Object)
        _ComboBusqueda("Cita", ddlEntidad)
    End Sub

    ''' <summary>
    ''' Reads the chosen entity from the first list. Only Cita fills the field list, and any other
    ''' value leaves ddlCampo untouched.
    ''' </summary>
    Public Sub ComboCampo(ByVal ddlEntidad As System.Web.UI.WebControls.DropDownList, ByRef ddlCampo As Object)
        Dim strEntidad As String = ddlEntidad.SelectedValue

        If strEntidad = "Cita" Then
            _ComboBusqueda("IDTipoTransporte,IDUnidadTransporte,IDOrigen,IDDestino,NombreOperador,PlacaTractor,PlacaRemolque1,PlacaRemolque2,NoEcoTractor,NoEcoRemolque1,NoEcoRemolque2,Observacion,Nota1,Nota2", ddlCampo)
        End If
    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String
        Return _ComboSeleccion(Seleccion)
    End Function

    ''' <summary>
    ''' Looks up the default for one field on a new instance, with no Comando, so it runs outside
    ''' any transaction. It returns Nothing when the row is missing, the query fails or the stored
    ''' default is NULL, and the caller cannot tell these cases apart.
    ''' </summary>
    Public Shared Function readValorDefault(ByVal _IDBodega As Long, ByVal _IDCompania As Long, ByVal _TipoRecepcion As Integer, ByVal _Entidad As String, ByVal _Campo As String) As String
        Dim objConfig As New ConfiguracionDocumentoCita_Class
        Dim strValorDefault As String

        objConfig.IDBodega = _IDBodega
        objConfig.IDCompania = _IDCompania
        objConfig.IDTipoRecepcion = _TipoRecepcion
        objConfig.Entidad = _Entidad
        objConfig.Campo = _Campo
        ' SeleccionaProceso sets Err on a missing row, so the check that follows covers both a
        ' failed query and a missing configuration.
        objConfig.SeleccionaProceso()
        If Not objConfig.Err Then
            strValorDefault = objConfig.ValorDefault
        Else
            strValorDefault = Nothing
        End If
        Return strValorDefault
    End Function

End Class
