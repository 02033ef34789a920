' Reads and writes rows of the ConfiguracionDocumentoSalida table. Each row is keyed by warehouse,
' company, exit type, entity and field, and holds per-field flags and a default value. Callers
' fill the key and value properties, then call Agrega, Modifica, Elimina or one of the Selecciona
' methods. Each of these builds a SQL string, runs it through the object returned by TipoDB and
' copies that object's Err and ErrorStr back. Setting Comando routes every later call through that
' command, and the Combo methods fill drop-down lists used to pick search fields, entities and
' fields.
Imports System.Web.HttpServerUtility
Imports System.Web.UI.WebControls


Public Class ConfiguracionDocumentoSalida_Class
    Inherits EntidadGenerica_Class
    ''' <summary>
    ''' Command handed to EjecutaDB and SeleccionaDB while _EsTransaccion is True, so these
    ''' statements run on the caller's command instead of on their own.
    ''' </summary>
    Private _Comando As Object
    ''' <summary>
    ''' Becomes True the first time Comando is assigned, and nothing in this class sets it back to
    ''' False.
    ''' </summary>
    Private _EsTransaccion As Boolean = False

    Dim _IDBodega As Long
    ''' <summary>
    ''' Held as text; the Long property below converts the value on each get and set.
    ''' </summary>
    Private _IDCompania As String
    Private _IDTipoSalida As Integer
    Private _Entidad As String
    Private _Campo As String
    Private _Visible As String
    Private _Editable As String
    Private _Modificable As String
    Private _ValorDefault As String
    Private _Obligatorio As String

    ''' <summary>
    ''' The three name fields are filled only by _SeleccionaProceso from the joined Bodega, Compania
    ''' and TipoSalida rows, which is why their properties are read-only.
    ''' </summary>
    Private _NombreBodega As String
    Private _NombreCompania As String
    Private _NombreTipoSalida As String

    Public Property Comando() As Object
        Get
            Comando = _Comando
        End Get
        Set(ByVal value As Object)
            ' Assigning any value, even Nothing, turns on transaction mode for every later
            ' database call on this instance.
            _Comando = value
            _EsTransaccion = True
        End Set
    End Property

    Public Property IDBodega() As Long
        Get
            IDBodega = _IDBodega
        End Get
        Set(ByVal value As Long)
            _IDBodega = value
        End Set
    End Property

    Public Property IDCompania() As Long
        Get
            Return _IDCompania
        End Get
        Set(ByVal value As Long)
            _IDCompania = value
        End Set
    End Property

    Public Property IDTipoSalida() As Integer
        Get
            IDTipoSalida = _IDTipoSalida
        End Get
        Set(ByVal value As Integer)
            _IDTipoSalida = value
        End Set
    End Property

    Public Property Entidad() As String
        Get
            Entidad = _Entidad
        End Get
        Set(ByVal value As String)
            _Entidad = value
        End Set
    End Property

    Public Property Campo() As String
        Get
            Campo = _Campo
        End Get
        Set(ByVal value As String)
            _Campo = value
        End Set
    End Property

    Public Property Visible() As String
        Get
            Visible = _Visible
        End Get
        Set(ByVal value As String)
            _Visible = value
        End Set
    End Property

    Public Property Modificable() As String
        Get
            Modificable = _Modificable
        End Get
        Set(ByVal value As String)
            _Modificable = value
        End Set
    End Property

    Public Property Editable() As String
        Get
            Editable = _Editable
        End Get
        Set(ByVal value As String)
            _Editable = value
        End Set
    End Property

    Public Property ValorDefault() As String
        Get
            ValorDefault = _ValorDefault
        End Get
        Set(ByVal value As String)
            _ValorDefault = value
        End Set
    End Property

    Public Property Obligatorio() As String
        Get
            Obligatorio = _Obligatorio
        End Get
        Set(ByVal value As String)
            _Obligatorio = value
        End Set
    End Property

    Public ReadOnly Property NombreBodega() As String
        Get
            NombreBodega = _NombreBodega
        End Get
    End Property

    Public ReadOnly Property NombreCompania() As String
        Get
            NombreCompania = _NombreCompania
        End Get
    End Property

    Public ReadOnly Property NombreTipoSalida() As String
        Get
            NombreTipoSalida = _NombreTipoSalida
        End Get
    End Property

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal, so O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Function _EscapaTexto(ByVal Valor As String) As String

        Return Replace(Valor, "'", "''")

    End Function

    ''' <summary>
    ''' Builds the ORDER BY from CampoOrdena and TipoOrdena. The list is split on commas and then on
    ''' dots, and each part has its surrounding brackets trimmed and any inner ] doubled before it
    ''' is rebracketed. For example, "CS.IDBodega, Campo" with "desc" gives " ORDER BY
    ''' [CS].[IDBodega],[Campo] DESC". Any TipoOrdena other than DESC, in any case, gives ASC.
    ''' </summary>
    Private Function _ClausulaOrden() As String

        Dim Columnas() As String = CampoOrdena.Split(","c)

        For i As Integer = 0 To Columnas.Length - 1
            Dim Partes() As String = Columnas(i).Trim().Split("."c)
            For j As Integer = 0 To Partes.Length - 1
                Partes(j) = "[" + Partes(j).Trim().Trim("["c, "]"c).Replace("]", "]]") + "]"
            Next
            Columnas(i) = String.Join(".", Partes)
        Next

        ' TipoOrdena is trimmed and upper-cased first, so " desc " still sorts descending.
        Return " ORDER BY " + String.Join(",", Columnas) + IIf(UCase(Trim(TipoOrdena)) = "DESC", " DESC", " ASC")

    End Function

    Private Sub _Agrega()

        Dim Sql As String
        Dim Db As Object

        Db = TipoDB("strConnSQL")

        Sql = "INSERT INTO ConfiguracionDocumentoSalida (IDBodega,IDCompania,IDTipoSalida,"
        Sql += " Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio)"
        Sql += " VALUES ("
        Sql += IDBodega.ToString + ","
        Sql += IDCompania.ToString + ","
        Sql += IDTipoSalida.ToString + ",'"
        Sql += _EscapaTexto(Entidad) + "','"
        Sql += _EscapaTexto(Campo) + "','"
        Sql += _EscapaTexto(Visible) + "','"
        Sql += _EscapaTexto(Editable) + "','"
        Sql += _EscapaTexto(Modificable) + "',"
        ' VB compares a String with Nothing as if it were empty, so both Nothing and "" store SQL
        ' NULL instead of an empty string.
        Sql += IIf(ValorDefault = Nothing, "NULL", "'" & _EscapaTexto(ValorDefault) & "'") + ",'"
        Sql += _EscapaTexto(Obligatorio) + "')"


        If _EsTransaccion Then
            ' The database object's Err and ErrorStr are read right after the call, so callers
            ' check this instance's error state instead of catching exceptions.
            Db.EjecutaDB(Sql, Comando)
        Else
            Db.EjecutaDB(Sql)
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

    End Sub

    Private Sub _Elimina()

        Dim Sql As String
        Dim Db As Object

        Db = TipoDB("strConnSQL")

        ' Deletes by the full five-part key. The text parts are compared exactly, not with LIKE.
        Sql = "DELETE FROM ConfiguracionDocumentoSalida"
        Sql += " WHERE IDBodega = " + IDBodega.ToString
        Sql += " AND IDCompania = " + IDCompania.ToString
        Sql += " AND IDTipoSalida = " + IDTipoSalida.ToString
        Sql += " AND Entidad = '" + _EscapaTexto(Entidad) + "'"
        Sql += " AND Campo = '" + _EscapaTexto(Campo) + "'"


        If _EsTransaccion Then
            Db.EjecutaDB(Sql, Comando)
        Else
            Db.EjecutaDB(Sql)
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

    End Sub

    Private Sub _Modifica()


        Dim Sql As String
        Dim Db As Object

        Db = TipoDB("strConnSQL")

        ' Only the flag and default columns are updated. The five key columns form the WHERE, so a
        ' key cannot be changed here; that takes Elimina followed by Agrega.
        Sql = "UPDATE ConfiguracionDocumentoSalida SET "
        Sql += " Visible = '" + _EscapaTexto(Visible) + "',"
        Sql += " Editable = '" + _EscapaTexto(Editable) + "',"
        Sql += " Modificable = '" + _EscapaTexto(Modificable) + "',"
        Sql += " ValorDefault = " + IIf(ValorDefault = Nothing, "NULL", "'" & _EscapaTexto(ValorDefault) & "'") + ","
        Sql += " Obligatorio = '" + _EscapaTexto(Obligatorio) + "'"
        Sql += " WHERE IDBodega = " + IDBodega.ToString
        Sql += " AND IDCompania = " + IDCompania.ToString
        Sql += " AND IDTipoSalida = " + IDTipoSalida.ToString
        Sql += " AND Entidad = '" + _EscapaTexto(Entidad) + "'"
        Sql += " AND Campo = '" + _EscapaTexto(Campo) + "'"

        If _EsTransaccion Then
            Db.EjecutaDB(Sql, Comando)
        Else
            Db.EjecutaDB(Sql)
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

    End Sub

    Private Function _Selecciona() As DataSet

        Dim Sql As String
        Dim Db As Object
        Dim Ds As DataSet

        Db = TipoDB("strConnSQL")

        Sql = "SELECT CS.IDBodega, B.Nombre AS NombreBodega, CS.IDCompania, C.Nombre AS NombreCompania, CS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, CS.Entidad, "
        Sql += " CS.Campo, CS.Visible, CS.Editable, CS.Modificable, CS.ValorDefault, CS.Obligatorio"
        ' The INNER JOINs drop any configuration row whose warehouse-company pair, warehouse,
        ' company or exit type has no matching row, so such rows never appear in these results.
        Sql += " FROM ConfiguracionDocumentoSalida AS CS INNER JOIN"
        Sql += " BodegaCompania AS BC ON CS.IDBodega = BC.IDBodega AND CS.IDCompania = BC.IDCompania INNER JOIN"
        Sql += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoSalida AS TI ON CS.IDTipoSalida = TI.IDTipoSalida"
        Sql += " WHERE 1 = 1"

        ' For a Long, Nothing means 0, so the company filter applies only when IDCompania is
        ' nonzero.
        If IDCompania <> Nothing Then
            Sql += " AND CS.IDCompania = " + IDCompania.ToString
        End If

        ' Both CampoOrdena and TipoOrdena must be non-empty for a custom order to be used;
        ' otherwise the key order is used.
        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Sql += " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSalida,Entidad,Campo"
        Else
            Sql += _ClausulaOrden()
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida", Comando)
        Else
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Fetches the single row matching all five key properties, with the joined names, for
    ''' _SeleccionaProceso or for direct callers.
    ''' </summary>
    Private Function _SeleccionaLlave() As DataSet

        Dim Sql As String
        Dim Db As Object
        Dim Ds As DataSet

        Db = TipoDB("strConnSQL")

        Sql = "SELECT  CS.IDBodega, B.Nombre AS NombreBodega, CS.IDCompania, C.Nombre AS NombreCompania, CS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, CS.Entidad, "
        Sql += " CS.Campo, CS.Visible, CS.Editable, CS.Modificable, CS.ValorDefault, CS.Obligatorio"
        Sql += " FROM ConfiguracionDocumentoSalida AS CS INNER JOIN"
        Sql += " BodegaCompania AS BC ON CS.IDBodega = BC.IDBodega AND CS.IDCompania = BC.IDCompania INNER JOIN"
        Sql += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoSalida AS TI ON CS.IDTipoSalida = TI.IDTipoSalida"
        Sql += " WHERE CS.IDBodega = " + IDBodega.ToString
        Sql += " AND CS.IDCompania = " + IDCompania.ToString
        Sql += " AND CS.IDTipoSalida = " + IDTipoSalida.ToString
        Sql += " AND Entidad = '" + _EscapaTexto(Entidad) + "'"
        Sql += " AND Campo = '" + _EscapaTexto(Campo) + "'"

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida", Comando)
        Else
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Applies the optional company filter, then one filter chosen by CampoBusca. ID fields are
    ''' matched exactly and text fields by prefix, so "Ent" matches values starting with Ent. A
    ''' CampoBusca not listed adds no filter.
    ''' </summary>
    Private Function _SeleccionaBusca() As DataSet

        Dim Sql As String
        Dim Db As Object
        Dim Ds As DataSet

        Db = TipoDB("strConnSQL")

        Sql = "SELECT  CS.IDBodega, B.Nombre AS NombreBodega, CS.IDCompania, C.Nombre AS NombreCompania, CS.IDTipoSalida, TI.Nombre AS NombreTipoSalida, CS.Entidad, "
        Sql += " CS.Campo, CS.Visible, CS.Editable, CS.Modificable, CS.ValorDefault, CS.Obligatorio"
        Sql += " FROM ConfiguracionDocumentoSalida AS CS INNER JOIN"
        Sql += " BodegaCompania AS BC ON CS.IDBodega = BC.IDBodega AND CS.IDCompania = BC.IDCompania INNER JOIN"
        Sql += " Bodega AS B ON BC.IDBodega = B.IDBodega INNER JOIN"
        Sql += " Compania AS C ON BC.IDCompania = C.IDCompania INNER JOIN"
        Sql += " TipoSalida AS TI ON CS.IDTipoSalida = TI.IDTipoSalida"
        Sql += " WHERE 1 = 1"

        If IDCompania <> Nothing Then
            Sql += " AND CS.IDCompania = " + IDCompania.ToString
        End If

        Select Case CampoBusca
            Case "IDBodega"
                ' Val reads only a leading number, so "12abc" searches for 12 and non-numeric text
                ' searches for 0.
                Sql += " AND CS.IDBodega = " + CLng(Val(ValorBusca)).ToString
            Case "Bodega"
                Sql += " AND B.Nombre LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "IDCompania"
                Sql += " AND CS.IDCompania = " + CLng(Val(ValorBusca)).ToString
            Case "Compania"
                Sql += " AND C.Nombre LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "IDTipoSalida"
                Sql += " AND CS.IDTipoSalida = " + CLng(Val(ValorBusca)).ToString
            Case "TipoSalida"
                Sql += " AND TI.Nombre LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Entidad"
                Sql += " AND Entidad LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Campo"
                Sql += " AND Campo LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Visible"
                Sql += " AND Visible LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Editable"
                Sql += " AND Editable LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Modificable"
                Sql += " AND Modificable LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "ValorDefault"
                Sql += " AND ValorDefault LIKE '" + _EscapaTexto(ValorBusca) + "%'"
            Case "Obligatorio"
                Sql += " AND Obligatorio LIKE '" + _EscapaTexto(ValorBusca) + "%'"
        End Select

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Sql += " ORDER BY CS.IDBodega,CS.IDCompania,CS.IDTipoSalida,Entidad,Campo"
        Else
            Sql += _ClausulaOrden()
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida", Comando)
        Else
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Loads the row found by _SeleccionaLlave into this instance's properties, including the
    ''' read-only names. If no row matches, it sets _Err and an error text that names the three
    ''' numeric keys. A database error leaves the properties unchanged.
    ''' </summary>
    Private Sub _SeleccionaProceso()

        Dim Ds As DataSet
        Dim Dt As DataTable

        Ds = _SeleccionaLlave()

        If Not _Err Then
            Dt = Ds.Tables(0)
            If Dt.Rows.Count > 0 Then
                IDBodega = Dt.Rows(0).Item("IDBodega")
                _NombreBodega = Dt.Rows(0).Item("NombreBodega")
                IDCompania = Dt.Rows(0).Item("IDCompania")
                _NombreCompania = Dt.Rows(0).Item("NombreCompania")
                IDTipoSalida = Dt.Rows(0).Item("IDTipoSalida")
                _NombreTipoSalida = Dt.Rows(0).Item("NombreTipoSalida")
                Entidad = Dt.Rows(0).Item("Entidad")
                Campo = Dt.Rows(0).Item("Campo")
                Visible = Dt.Rows(0).Item("Visible")
                Editable = Dt.Rows(0).Item("Editable")
                Modificable = Dt.Rows(0).Item("Modificable")
                ' A database NULL becomes Nothing so that a later Agrega or Modifica writes NULL
                ' again.
                ValorDefault = IIf(Dt.Rows(0).IsNull("ValorDefault"), Nothing, Dt.Rows(0).Item("ValorDefault"))
                Obligatorio = Dt.Rows(0).Item("Obligatorio")
            Else
                ' An empty result is reported through _Err like a database failure, so callers
                ' need only one check.
                _Err = True
                _ErrorStr = "Falta información en la entidad ConfiguracionDocumentoSalida para el IDBodega,IDCompania,IDTipoSalida "
                _ErrorStr += IDBodega.ToString + "," + IDCompania.ToString + "," + IDTipoSalida.ToString
            End If
        End If

        If Ds IsNot Nothing Then
            Ds.Dispose()
            Ds = Nothing
        End If

        If Dt IsNot Nothing Then
            Dt.Dispose()
            Dt = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Queries the bare table without joins and filters on each key property that is set. Zero
    ''' numbers and empty texts are skipped, so with nothing set it returns every row. The default
    ''' order uses unqualified column names because there are no table aliases.
    ''' </summary>
    Private Function _SeleccionaBuscaGeneral() As DataSet

        Dim Sql As String
        Dim Db As Object
        Dim Ds As DataSet

        Db = TipoDB("strConnSQL")

        Sql = "SELECT IDBodega,IDCompania,IDTipoSalida,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"
        Sql += " FROM ConfiguracionDocumentoSalida"
        Sql += " WHERE 1 = 1"

        If IDBodega <> Nothing Then
            Sql += " AND IDBodega = " + IDBodega.ToString
        End If

        If IDCompania <> Nothing Then
            Sql += " AND IDCompania = " + IDCompania.ToString
        End If

        If IDTipoSalida <> Nothing Then
            Sql += " AND IDTipoSalida = " + IDTipoSalida.ToString
        End If

        If Entidad <> Nothing Then
            Sql += " AND Entidad = '" + _EscapaTexto(Entidad) + "'"
        End If

        If Campo <> Nothing Then
            Sql += " AND Campo = '" + _EscapaTexto(Campo) + "'"
        End If

        If CampoOrdena = Nothing Or TipoOrdena = Nothing Then
            Sql += " ORDER BY IDBodega,IDCompania,IDTipoSalida,Entidad,Campo"
        Else
            Sql += _ClausulaOrden()
        End If

        If _EsTransaccion Then
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida", Comando)
        Else
            Ds = Db.SeleccionaDB(Sql, "ConfiguracionDocumentoSalida")
        End If

        _Err = Db.Err
        _ErrorStr = Db.ErrorStr

        Return Ds

    End Function

    ''' <summary>
    ''' Positions 0 to 10 follow the same order as the list string in ComboBusqueda, so a drop-down
    ''' index maps straight to a member here.
    ''' </summary>
    Private Enum TipoBusqueda
        IDBodega
        Bodega
        IDTipoSalida
        TipoSalida
        Entidad
        Campo
        Visible
        Editable
        Modificable
        ValorDefault
        Obligatorio
    End Enum

    ''' <summary>
    ''' Turns a list index into the search field name that _SeleccionaBusca expects in CampoBusca,
    ''' so 2 gives "IDTipoSalida". An index outside 0 to 10 returns Nothing.
    ''' </summary>
    Private Function _ComboSeleccion(ByVal Seleccion As Integer) As String

        Dim Valor As String

        Select Case Seleccion
            Case TipoBusqueda.IDBodega
                Valor = "IDBodega"
            Case TipoBusqueda.Bodega
                Valor = "Bodega"
            Case TipoBusqueda.IDTipoSalida
                Valor = "IDTipoSalida"
            Case TipoBusqueda.TipoSalida
                Valor = "TipoSalida"
            Case TipoBusqueda.Entidad
                Valor = "Entidad"
            Case TipoBusqueda.Campo
                Valor = "Campo"
            Case TipoBusqueda.Visible
                Valor = "Visible"
            Case TipoBusqueda.Editable
                Valor = "Editable"
            Case TipoBusqueda.Modificable
                Valor = "Modificable"
            Case TipoBusqueda.ValorDefault
                Valor = "ValorDefault"
            Case TipoBusqueda.Obligatorio
                Valor = "Obligatorio"
        End Select

        Return Valor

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
    ''' The order of this list must stay aligned with TipoBusqueda for ComboSeleccion to return the
    ''' right name.
    ''' </summary>
    Public Sub ComboBusqueda(ByRef ddlBusqueda As Object)

        Dim Valores As String

        Valores = "IDBodega,Bodega,IDTipoSalida,TipoSalida,Entidad,Campo,Visible,Editable,Modificable,ValorDefault,Obligatorio"

        _ComboBusqueda(Valores, ddlBusqueda)

    End Sub

    Public Sub ComboEntidad(ByRef ddlEntidad As Object)

        Dim Valores As String

        Valores = "DocumentoSalida,DetalleSalida"

        _ComboBusqueda(Valores, ddlEntidad)

    End Sub

    ''' <summary>
    ''' Fills ddlCampo with the fields of the entity selected in ddlEntidad. Any other selection,
    ''' including none, leaves ddlCampo as it was.
    ''' </summary>
    Public Sub ComboCampo(ByVal ddlEntidad As DropDownList, ByRef ddlCampo As Object)

        Select Case ddlEntidad.SelectedValue
            Case "DocumentoSalida"

                Dim Valores As String

                Valores = "IDOrigen,IDProducto,IDPrioridad,DocumentoReferencia,DocumentoAlternativo,FechaDocumento,"
                Valores += "FechaInicio,FechaFin,Cantidad,FechaCaducidad,Observacion,Nota1,Nota2,IDClienteDestino"

                _ComboBusqueda(Valores, ddlCampo)

            Case "DetalleSalida"

                Dim Valores As String

                Valores = "IDTipoContenedor,Lote,IDTipoLote,Armado,IDMotivoCancelacion,Observacion,Nota1,Nota2"

                _ComboBusqueda(Valores, ddlCampo)

        End Select


    End Sub

    Public Function ComboSeleccion(ByVal Seleccion As Integer) As String

        Return _ComboSeleccion(Seleccion)

    End Function

End Class
